Imports System.ComponentModel
Imports GaldeLio.Directory6
Imports GaldeLio.MyriadDatabaseCore6.MyriadTasks
''' <summary>
''' Settings panel for importing one audio file into a media item.
''' </summary>
Public Class ImportMediaTaskView
    Inherits System.Windows.Controls.UserControl
    Implements INotifyPropertyChanged
    Implements IMyriadTaskView

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
    Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

    Public Property MyriadDatabase As MyriadDatabase Implements IMyriadTaskView.MyriadDatabase
    Public Property CurrentUser As MyriadUser Implements IMyriadTaskView.CurrentUser
    Public Property DirectoryDatabase As DirectoryDatabase Implements IMyriadTaskView.DirectoryDatabase

    Private _TaskParams As ImportMediaMyriadTask.ImportMediaTaskParams
    Public Property TaskParams As MyriadTaskParamsBase Implements IMyriadTaskView.TaskParams
        Get
            Return _TaskParams
        End Get
        Set(value As MyriadTaskParamsBase)
            If _TaskParams Is Nothing OrElse Not _TaskParams.Equals(value) Then
                _TaskParams = DirectCast(value, ImportMediaMyriadTask.ImportMediaTaskParams)
                NotifyPropertyChanged(NameOf(TaskParams))
            End If
        End Set
    End Property

    Public Sub New(taskInfo As MyriadTaskInfo)
        InitializeComponent()
        Try
            ' A new task (or params that can't be read) starts from default params.
            TaskParams = Newtonsoft.Json.JsonConvert.DeserializeObject(Of ImportMediaMyriadTask.ImportMediaTaskParams)(taskInfo?.ParamsString)
        Catch ex As Exception
        End Try
        If _TaskParams Is Nothing Then TaskParams = New ImportMediaMyriadTask.ImportMediaTaskParams()
    End Sub

    Public Async Function InitialiseViewAsync(isNew As Boolean) As Task Implements IMyriadTaskView.InitialiseViewAsync
        Await Task.CompletedTask
    End Function

    Public Sub ValidateTaskParams() Implements IMyriadTaskView.ValidateTaskParams
        If String.IsNullOrWhiteSpace(_TaskParams.Filename) Then Throw New ArgumentException(Global.GaldeLio.MyriadDatabaseCore6.UI.My.Resources.GeneralResources.FilenameCannotBeEmptyText)
    End Sub

    Private Sub BrowseButton_Click(sender As Object, e As Windows.RoutedEventArgs) Handles BrowseButton.Click
        Dim fileDialog As New Microsoft.Win32.OpenFileDialog With {.FileName = _TaskParams.Filename}
        If fileDialog.ShowDialog(Windows.Window.GetWindow(Me)) = True Then _TaskParams.Filename = fileDialog.FileName
    End Sub

End Class
