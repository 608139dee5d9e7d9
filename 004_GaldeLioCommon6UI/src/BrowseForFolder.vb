Imports System.Windows
Imports System.Windows.Interop

''' <summary>
''' Lets the user choose a folder, over the given window.
''' </summary>
Public NotInheritable Class BrowseForFolder

    Private Sub New()
    End Sub

    ''' <summary>
    ''' Shows the folder browser, starting at initialPath when one is given.
    ''' </summary>
    ''' <returns>The chosen folder's path, or "" when the user cancels.</returns>
    Public Shared Function ShowDialog(owner As Window, title As String, initialPath As String) As String
        Using dialog As New System.Windows.Forms.FolderBrowserDialog()
            dialog.Description = title
            dialog.ShowNewFolderButton = True
            If Not String.IsNullOrWhiteSpace(initialPath) Then dialog.SelectedPath = initialPath
            Dim result As System.Windows.Forms.DialogResult
            If owner Is Nothing Then
                result = dialog.ShowDialog()
            Else
                result = dialog.ShowDialog(New OwnerWindow(New WindowInteropHelper(owner).Handle))
            End If
            Return If(result = System.Windows.Forms.DialogResult.OK, dialog.SelectedPath, "")
        End Using
    End Function

    ''' <summary>
    ''' A WPF window's handle, as the folder browser takes its owner.
    ''' </summary>
    Private Class OwnerWindow
        Implements System.Windows.Forms.IWin32Window

        Private ReadOnly _Handle As IntPtr

        Public Sub New(handle As IntPtr)
            _Handle = handle
        End Sub

        Public ReadOnly Property Handle As IntPtr Implements System.Windows.Forms.IWin32Window.Handle
            Get
                Return _Handle
            End Get
        End Property
    End Class

End Class
