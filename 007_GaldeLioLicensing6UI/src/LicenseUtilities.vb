Imports System.Windows

''' <summary>
''' Messages shown by the licence windows.
''' </summary>
Friend NotInheritable Class LicenseUtilities

    Private Sub New()
    End Sub

    ''' <summary>
    ''' Shows an error message box with the given title.
    ''' </summary>
    Public Shared Sub ShowError(title As String, message As String)
        MessageBox.Show(message, title, MessageBoxButton.OK, MessageBoxImage.Error)
    End Sub

End Class
