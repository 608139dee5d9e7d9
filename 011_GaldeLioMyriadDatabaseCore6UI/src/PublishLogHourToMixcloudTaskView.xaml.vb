Imports System.ComponentModel
Imports GaldeLio.Directory6
Imports GaldeLio.MyriadDatabaseCore6.MyriadTasks
''' <summary>
''' Settings panel for publishing log hours to Mixcloud: the station, the hours, the upload details and the Mixcloud login.
''' </summary>
Public Class PublishLogHourToMixcloudTaskView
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

    Private _TaskParams As PublishLogHourToMixcloudMyriadTask.PublishLogHourToMixcloudTaskParams
    Public Property TaskParams As MyriadTaskParamsBase Implements IMyriadTaskView.TaskParams
        Get
            Return _TaskParams
        End Get
        Set(value As MyriadTaskParamsBase)
            If _TaskParams Is Nothing OrElse Not _TaskParams.Equals(value) Then
                _TaskParams = DirectCast(value, PublishLogHourToMixcloudMyriadTask.PublishLogHourToMixcloudTaskParams)
                NotifyPropertyChanged(NameOf(TaskParams))
            End If
        End Set
    End Property

    Private _AllStationInfos As List(Of StationInfo)
    Public Property AllStationInfos As List(Of StationInfo)
        Get
            Return _AllStationInfos
        End Get
        Set(value As List(Of StationInfo))
            _AllStationInfos = value
            NotifyPropertyChanged(NameOf(AllStationInfos))
        End Set
    End Property

    Public Sub New(taskInfo As MyriadTaskInfo)
        InitializeComponent()
        Try
            ' A new task (or params that can't be read) starts from default params.
            TaskParams = Newtonsoft.Json.JsonConvert.DeserializeObject(Of PublishLogHourToMixcloudMyriadTask.PublishLogHourToMixcloudTaskParams)(taskInfo?.ParamsString)
        Catch ex As Exception
        End Try
        If _TaskParams Is Nothing Then TaskParams = New PublishLogHourToMixcloudMyriadTask.PublishLogHourToMixcloudTaskParams()
        ' The task fills in the audio file; the name and description are edited here.
        If _TaskParams.PublishItem Is Nothing Then _TaskParams.PublishItem = New Publishing6.Mixcloud.MixcloudUpload()
    End Sub

    Public Async Function InitialiseViewAsync(isNew As Boolean) As Task Implements IMyriadTaskView.InitialiseViewAsync
        Await Task.CompletedTask
        AllStationInfos = MyriadDatabase.Stations.Values.Where(Function(s) s.IsEnabled).ToList()
    End Function

    Public Sub ValidateTaskParams() Implements IMyriadTaskView.ValidateTaskParams
        _TaskParams.LogHourStartUtcString = DOCLogHourStartUtc.Expression
        If String.IsNullOrWhiteSpace(_TaskParams.MixcloudAuthToken) Then Throw New ArgumentException(MyriadDatabaseCore6.My.Resources.DatabaseResources.LoginToMixcloudToContinueText)
    End Sub

    Private Sub LoginButton_Click(sender As Object, e As Windows.RoutedEventArgs) Handles LoginButton.Click
        Dim login = New Publishing6.UI.MixcloudApi().LoginToMixcloud(Windows.Window.GetWindow(Me), Me)
        If login.Result IsNot Nothing AndAlso Not String.IsNullOrWhiteSpace(login.Result.Token) Then
            _TaskParams.MixcloudAuthToken = login.Result.Token
            AccountText.Text = login.Result.Name
        End If
    End Sub

End Class
