' Provides the editor for an unschedule task's parameters, held in an UnScheduleTaskParams object.
' The constructor restores these parameters from the task's JSON and makes sure both the params
' object and its USParams exist. MyriadDatabase must be assigned before InitialiseViewAsync, which
' loads the enabled stations into AllStationInfos. ValidateTaskParams copies the start and end
' expressions from the two DOC controls into USParams and rejects a start later than the end.
' Notifying setters announce changes through PropertyChanged so bindings can refresh.
Imports System.ComponentModel
Imports GaldeLio.Common6.UI
Imports GaldeLio.Directory6
Imports GaldeLio.MyriadDatabaseCore6.MyriadTasks
Imports GaldeLio.MyriadDatabaseCore6.MyriadTasks.UnScheduleMyriadTask
Public Class CLUnScheduleMyriadTaskView
    Inherits System.Windows.Controls.UserControl
    Implements INotifyPropertyChanged
    Implements IMyriadTaskView
#Region "Implemet INotifyProperyChanged"
    Public Event PropertyChanged As PropertyChangedEventHandler _
Implements INotifyPropertyChanged.PropertyChanged
    ''' <summary>
    ''' Each notifying setter below passes its own property name here.
    ''' </summary>
    Protected Friend Sub NotifyPropertyChanged(ByVal propName As [String])
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub
#End Region
#Region "AllStationInfos"
    Private _AllStationInfos As List(Of StationInfo)
    Public Property AllStationInfos As List(Of StationInfo)
        Get
            Return Me._AllStationInfos
        End Get
        Set(value As List(Of StationInfo))
            ' List(Of T) compares by reference, so a newly built list always notifies, even with
            ' identical contents, while the same instance does not.
            If Me._AllStationInfos Is Nothing OrElse Not Me._AllStationInfos.Equals(value) Then
                Me._AllStationInfos = value
                NotifyPropertyChanged("AllStationInfos")
            End If
        End Set
    End Property
#End Region
#Region "MyriadDatabase"
    Private _MyriadDatabase As MyriadDatabase
    Public Property MyriadDatabase As MyriadDatabase Implements IMyriadTaskView.MyriadDatabase
        Get
            Return Me._MyriadDatabase
        End Get
        Set(value As MyriadDatabase)
            ' Unlike the other setters, this one raises no change notification.
            Me._MyriadDatabase = value
        End Set
    End Property
#End Region
#Region "CurrentUser"
    Private _CurrentUser As MyriadUser
    Public Property CurrentUser As MyriadUser Implements IMyriadTaskView.CurrentUser
        Get
            Return Me._CurrentUser
        End Get
        Set(value As MyriadUser)
            If Me._CurrentUser Is Nothing OrElse Not Me._CurrentUser.Equals(value) Then
                Me._CurrentUser = value
                NotifyPropertyChanged("CurrentUser")
            End If
        End Set
    End Property
#End Region
#Region "DirectoryDatabase"
    Private _DirectoryDatabase As DirectoryDatabase
    Public Property DirectoryDatabase As DirectoryDatabase Implements IMyriadTaskView.DirectoryDatabase
        Get
            Return Me._DirectoryDatabase
        End Get
        Set(value As DirectoryDatabase)
            If Me._DirectoryDatabase Is Nothing OrElse Not Me._DirectoryDatabase.Equals(value) Then
                Me._DirectoryDatabase = value
                NotifyPropertyChanged("DirectoryDatabase")
            End If
        End Set
    End Property
#End Region
#Region "TaskParams"
    Private _taskParams As UnScheduleMyriadTask.UnScheduleTaskParams
    Public Property TaskParams As MyriadTaskParamsBase Implements IMyriadTaskView.TaskParams
        Get
            Return Me._taskParams
        End Get
        Set(value As MyriadTaskParamsBase)
            ' DirectCast throws InvalidCastException for any other MyriadTaskParamsBase subtype,
            ' while Nothing is stored as is.
            If Me._taskParams Is Nothing OrElse Not Me._taskParams.Equals(value) Then
                Me._taskParams = DirectCast(value, UnScheduleMyriadTask.UnScheduleTaskParams)
                NotifyPropertyChanged("TaskParams")
            End If
        End Set
    End Property
#End Region
#Region "Constructor"
    Public Sub New(taskInfo As MyriadTaskInfo)
        InitializeComponent()
        ' Any exception from deserialization, such as malformed JSON or a null string when
        ' taskInfo is Nothing, is swallowed, and the checks after the block supply defaults.
        Try
            Me.TaskParams = Newtonsoft.Json.JsonConvert.DeserializeObject(Of UnScheduleMyriadTask.UnScheduleTaskParams)(taskInfo?.ParamsString)
        Catch ex As Exception
        End Try
        ' JSON that parses but leaves out USParams is covered by the second line, so
        ' ValidateTaskParams can write to USParams without null checks.
        If Me._taskParams Is Nothing Then Me.TaskParams = New UnScheduleMyriadTask.UnScheduleTaskParams()
        If Me._taskParams.USParams Is Nothing Then Me._taskParams.USParams = New UnScheduleMyriadTask.TaskUnscheduledParams()
    End Sub
#End Region
#Region "InitialiseViewAsync"
    Public Async Function InitialiseViewAsync(isNew As Boolean) As Task Implements IMyriadTaskView.InitialiseViewAsync
        ' No real asynchronous work happens here, so the method runs synchronously and returns a
        ' completed Task.
        Await Task.CompletedTask
        ' This throws if MyriadDatabase has not been assigned yet. Only stations whose IsEnabled
        ' is true are offered.
        Dim stationInfos As List(Of StationInfo) = Me.MyriadDatabase.Stations.Values.Where(Function(s) s.IsEnabled).ToList()
        Me.AllStationInfos = stationInfos
    End Function
#End Region
#Region "ValidateTaskParams"
    Public Sub ValidateTaskParams() Implements IMyriadTaskView.ValidateTaskParams
        With Me._taskParams
            ' The expressions are stored before the date check, so USParams keeps the entered text
            ' even when validation then throws.
            .USParams.FirstHourUtcString = Me.DOCStartUtc.Expression
            .USParams.LastHourUtcString = Me.DOCEndUtc.Expression
            Dim dtStartUtc As Date = ParseDate(Me.DOCStartUtc.Expression)
            Dim dtEndUtc As Date = ParseDate(Me.DOCEndUtc.Expression)
            ' Only a start strictly later than the end is rejected, so an equal start and end,
            ' such as 10:00 to 10:00, passes.
            If dtStartUtc.CompareTo(dtEndUtc) > 0 Then
                Throw New ArgumentException(Global.GaldeLio.MyriadDatabaseCore6.UI.My.Resources.GeneralResources.StartTimeCannotBeAfterEndTimeText)
            End If
        End With
    End Sub
#End Region
End Class
