Imports System.Windows

Partial Public Class Application

    ''' <summary>
    ''' Shows the database's task list, bringing forward the one already open.
    ''' </summary>
    Friend Sub DisplayMyriadTasksWindow(owner As Window)
        Dim tasksWindow = Windows.OfType(Of MyriadTasksWindow).FirstOrDefault
        If tasksWindow Is Nothing Then
            tasksWindow = New MyriadTasksWindow(MyriadDatabase, CurrentUser, DirectoryDatabase) With {.Owner = owner}
            tasksWindow.Show()
        End If
        tasksWindow.Activate()
    End Sub

End Class
