Imports GaldeLio.Directory6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.MyriadTasks
Imports GaldeLio.MyriadDatabaseCore6.Notifications
Imports GaldeLio.MyriadDatabaseCore6.UI

''' <summary>
''' Lists the tasks held in the database; a task opened for editing is written back when its
''' editor is confirmed.
''' </summary>
Partial Public Class MyriadTasksWindow
    Inherits Window

    Private ReadOnly _MyriadDatabase As MyriadDatabase
    Private ReadOnly _CurrentUser As MyriadUser
    Private ReadOnly _DirectoryDatabase As DirectoryDatabase

    Public Sub New(database As MyriadDatabase, currentUser As MyriadUser, directoryDatabase As DirectoryDatabase)
        InitializeComponent()
        _MyriadDatabase = database
        _CurrentUser = currentUser
        _DirectoryDatabase = directoryDatabase
    End Sub

    Protected Overrides Sub OnContentRendered(e As EventArgs)
        MyBase.OnContentRendered(e)
        RefreshTasksAsync()
    End Sub

    Private Sub RefreshButton_Click(sender As Object, e As RoutedEventArgs)
        RefreshTasksAsync()
    End Sub

    Private Async Sub RefreshTasksAsync()
        Dim tasks = Await _MyriadDatabase.MyriadTasksStorage.ReadAllMyriadTasksAsync(New MyriadTaskStorage.ReadAllTaskParams)
        TasksGrid.ItemsSource = tasks.Result
        StatusTextBlock.Text = If(tasks.Result IsNot Nothing, tasks.Result.Count.ToString, If(tasks.FailMessage, tasks.ExceptionMessage))
    End Sub

    Private Async Sub EditButton_Click(sender As Object, e As RoutedEventArgs)
        Dim task = TryCast(TasksGrid.SelectedItem, MyriadTaskInfo)
        If task Is Nothing Then Return
        Dim editor As New EditMyriadTaskWindow(task, New List(Of Subscription), _MyriadDatabase, _CurrentUser, _DirectoryDatabase) With {.Owner = Me}
        If editor.ShowDialog() = True Then
            Await _MyriadDatabase.MyriadTasksStorage.WriteMyriadTaskAsync(task)
            RefreshTasksAsync()
        End If
    End Sub

End Class
