Imports Prism.Commands

''' <summary>
''' Contains various common helpers for UI display code
''' </summary>
Public Class Helpers
    ''' <summary>
    ''' Command for opening a URL in the user's default application (for whatever protocol the URL contains)
    ''' </summary>
    Public Shared Property OpenUrlCommand As New DelegateCommand(Of String)(AddressOf ExecuteOpenUrl)

    ''' <summary>
    ''' Opens the given URL in the user's default application (for whatever protocol the URL contains)
    ''' </summary>
    Public Shared Sub ExecuteOpenUrl(url As String)
        ' Blank or null input is ignored, so a binding with no link does nothing.
        If String.IsNullOrWhiteSpace(url) Then Exit Sub
        ' Launch failures, such as no handler for the protocol, are swallowed so the UI never sees
        ' an exception.
        Try
            Process.Start(url)
        Catch ex As Exception
        End Try
    End Sub
End Class
