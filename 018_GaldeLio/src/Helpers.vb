' Exposes a shared command that passes a non-blank URL to Process.Start and ignores any failure to
' open it.
Imports Prism.Commands

Public Class Helpers
  Public Shared Property OpenUrlCommand As DelegateCommand(Of String) = New DelegateCommand(Of String)(AddressOf ExecuteOpenUrl)

  Public Shared Sub ExecuteOpenUrl(url As String)
    If String.IsNullOrWhiteSpace(url) Then Return
    Try
      Process.Start(url)
    Catch ex As Exception
      'Do nothing
    End Try
  End Sub
End Class
