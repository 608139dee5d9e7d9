''' <summary>
''' Edits an email server's details. A PasswordBox does not bind, so its owner sets and reads the
''' password here.
''' </summary>
Public Class EmailServerDetailsView

    Public Sub SetPassword(password As String)
        PasswordInput.Password = password
    End Sub

    Public Function GetPassword() As String
        Return PasswordInput.Password
    End Function

End Class
