Namespace Stations.Settings.Connections
    ''' <summary>
    ''' Edits the sign-in of a remote database. A PasswordBox does not bind, so its owner sets and
    ''' reads the password here.
    ''' </summary>
    Public Class RemoteServerDetailsView

        Public Sub SetPassword(password As String)
            PasswordInput.Password = password
        End Sub

        Public Function GetPassword() As String
            Return PasswordInput.Password
        End Function

    End Class
End Namespace
