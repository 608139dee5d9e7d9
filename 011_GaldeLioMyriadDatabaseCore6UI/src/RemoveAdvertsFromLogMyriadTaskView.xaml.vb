' A settings view for the advert-removal log task, built on INotifyPropertyChanged so bindings see
' changes to its properties. The constructor turns the task's JSON parameter string into
' UnScheduleTaskParams, or makes fresh parameters if that fails. ValidateTaskParams copies the
' start and end expressions from the two controls into those parameters and rejects a reversed
' range. InitialiseViewAsync reads stations from MyriadDatabase, so that property must be set
' before it is called.
Imports System.ComponentModel
Imports GaldeLio.MyriadDatabaseCore6.MyriadTasks

Public Class RemoveAdvertsFromLogMyriadTaskView
    Implements IMyriadTaskView
    Implements INotifyPropertyChanged

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
    ''' <summary>
    ''' Callers pass NameOf of the property, so the name a binding sees matches the property.
    ''' </summary>
    Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

    Private _AllStationInfos As List(Of StationInfo)
    Private _MyriadDatabase As MyriadDatabase
    Private _CurrentUser As MyriadUser
    Private _DirectoryDatabase As Directory6.DirectoryDatabase

    Private _taskParams As RemoveAdvertsFromLogMyriadTask.UnScheduleTaskParams


    Public Sub New(taskInfo As MyriadTaskInfo)

        InitializeComponent()
        ' If the JSON is malformed, the catch supplies default parameters; if deserialization
        ' yields Nothing, the check below does the same.
        Try
            TaskParams = Newtonsoft.Json.JsonConvert.DeserializeObject(Of RemoveAdvertsFromLogMyriadTask.UnScheduleTaskParams)(taskInfo?.ParamsString)
        Catch ex As Exception
            TaskParams = New RemoveAdvertsFromLogMyriadTask.UnScheduleTaskParams
        End Try

        If _taskParams Is Nothing Then TaskParams = New RemoveAdvertsFromLogMyriadTask.UnScheduleTaskParams

        ' The parameters may arrive without RemoveParams, so it is created here and
        ' ValidateTaskParams can write into it without a null check.
        If _taskParams.RemoveParams Is Nothing Then _taskParams.RemoveParams = New MyriadLog.RemoveAdvertsParams()

    End Sub
    Public Property AllStationInfos As List(Of StationInfo)
        Get
            Return _AllStationInfos
        End Get
        Set
            ' When the field is Nothing, the setter assigns and notifies even if Value is also
            ' Nothing.
            If _AllStationInfos Is Nothing OrElse Not _AllStationInfos.Equals(Value) Then
                _AllStationInfos = Value
                NotifyPropertyChanged(NameOf(AllStationInfos))
            End If
        End Set
    End Property

    Public Property MyriadDatabase As MyriadDatabase Implements IMyriadTaskView.MyriadDatabase
        Get
            Return _MyriadDatabase
        End Get
        Set(value As MyriadDatabase)
            ' This setter raises no PropertyChanged, unlike the other settable properties.
            _MyriadDatabase = value
        End Set
    End Property

    Public Property CurrentUser As MyriadUser Implements IMyriadTaskView.CurrentUser
        Get
            Return _CurrentUser
        End Get
        Set
            If _CurrentUser Is Nothing OrElse Not _CurrentUser.Equals(Value) Then
                _CurrentUser = Value
                NotifyPropertyChanged(NameOf(CurrentUser))
            End If
        End Set
    End Property

    Public Property DirectoryDatabase As Directory6.DirectoryDatabase Implements IMyriadTaskView.DirectoryDatabase
        Get
            Return _DirectoryDatabase
        End Get
        Set
            If _DirectoryDatabase Is Nothing OrElse Not _DirectoryDatabase.Equals(Value) Then
                _DirectoryDatabase = Value
                NotifyPropertyChanged(NameOf(DirectoryDatabase))
            End If
        End Set
    End Property
    Public Property TaskParams As MyriadTaskParamsBase Implements IMyriadTaskView.TaskParams
        Get
            Return _taskParams
        End Get
        Set
            If _taskParams Is Nothing OrElse Not _taskParams.Equals(Value) Then
                ' CType throws InvalidCastException if Value is any other MyriadTaskParamsBase
                ' subtype.
                _taskParams = CType(Value, RemoveAdvertsFromLogMyriadTask.UnScheduleTaskParams)
                NotifyPropertyChanged(NameOf(TaskParams))
            End If
        End Set
    End Property

    Public Sub ValidateTaskParams() Implements IMyriadTaskView.ValidateTaskParams

        With _taskParams
            ' The expression strings are stored before parsing, so the parameters keep them even
            ' if parsing or the range check throws.
            .RemoveParams.FirstHourUtcString = DOCStartUtc.Expression
            .RemoveParams.LastHourUtcString = DOCEndUtc.Expression

            Dim startUtc As DateTime = ParseDate(DOCStartUtc.Expression)
            Dim endUtc As DateTime = ParseDate(DOCEndUtc.Expression)

            ' Only a start later than the end is rejected, so equal times pass; a start of 10:00
            ' and an end of 09:00 makes CompareTo return a positive value and throw.
            If startUtc.CompareTo(endUtc) > 0 Then
                Throw New ArgumentException(Localisation.My.Resources.GeneralResources.StartTimeCannotBeAfterEndTimeText)
            End If

            _taskParams.Reason = MyriadCore6.ScheduleReasonEnum.SpecialRequest

        End With
    End Sub



    Public Async Function InitialiseViewAsync(isNew As Boolean) As Task Implements IMyriadTaskView.InitialiseViewAsync
        ' This await completes at once, so the method runs synchronously.
        Await Task.CompletedTask
        ' Only stations flagged IsEnabled are offered.
        AllStationInfos = MyriadDatabase.Stations.Values.Where(Function(s) s.IsEnabled).ToList

    End Function

End Class
