Imports System.ComponentModel
Imports GaldeLio.Directory6
Imports GaldeLio.MyriadDatabaseCore6.MyriadTasks
''' <summary>
''' Settings panel for the command line scheduling job: the station and the first and last hours to schedule.
''' </summary>
Public Class CLAutoScheduleMyriadTaskView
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

    Private _TaskParams As AutoScheduleMyriadTask.AutoScheduleTaskParams
    Public Property TaskParams As MyriadTaskParamsBase Implements IMyriadTaskView.TaskParams
        Get
            Return _TaskParams
        End Get
        Set(value As MyriadTaskParamsBase)
            If _TaskParams Is Nothing OrElse Not _TaskParams.Equals(value) Then
                _TaskParams = DirectCast(value, AutoScheduleMyriadTask.AutoScheduleTaskParams)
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
            TaskParams = Newtonsoft.Json.JsonConvert.DeserializeObject(Of AutoScheduleMyriadTask.AutoScheduleTaskParams)(taskInfo?.ParamsString)
        Catch ex As Exception
        End Try
        If _TaskParams Is Nothing Then TaskParams = New AutoScheduleMyriadTask.AutoScheduleTaskParams()
        ' ValidateTaskParams writes into ASParams, so it must exist before validation runs.
        If _TaskParams.ASParams Is Nothing Then _TaskParams.ASParams = New AutoScheduleMyriadTask.TaskAutoScheduleParams()
    End Sub

    Public Async Function InitialiseViewAsync(isNew As Boolean) As Task Implements IMyriadTaskView.InitialiseViewAsync
        Await Task.CompletedTask
        AllStationInfos = MyriadDatabase.Stations.Values.Where(Function(s) s.IsEnabled).ToList()
    End Function

    Public Sub ValidateTaskParams() Implements IMyriadTaskView.ValidateTaskParams
        With _TaskParams
            .ASParams.FirstHourUtcString = DOCStartUtc.Expression
            .ASParams.LastHourUtcString = DOCEndUtc.Expression
            If ParseDate(DOCStartUtc.Expression).CompareTo(ParseDate(DOCEndUtc.Expression)) > 0 Then
                Throw New ArgumentException(Global.GaldeLio.MyriadDatabaseCore6.UI.My.Resources.GeneralResources.StartTimeCannotBeAfterEndTimeText)
            End If
        End With
    End Sub

End Class
