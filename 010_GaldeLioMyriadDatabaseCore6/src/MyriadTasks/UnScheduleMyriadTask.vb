' Runs an un-scheduling pass over a range of whole hours for one station, as a prepared-then-run
' task. DoPrepareWorkAsync validates the parameters and normalises the hour range held in the
' nested TaskUnscheduledParams. It then builds an UnScheduler and hooks its playout log so that
' hours-changed events reach PlayoutLogHoursChangedEventDelegate. DoTaskWorkAsync passes the same
' parameters to that UnScheduler and stores its report as the task result. The range can arrive as
' dates or as strings, and ResolveDateRange turns the strings into UTC hour boundaries.
Imports GaldeLio.Common6
Imports GaldeLio.Directory6
Imports GaldeLio.IlmClient
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6.MyriadTasks
Imports GaldeLio.MyriadDatabaseCore6.Scheduling

Namespace MyriadTasks
Public Class UnScheduleMyriadTask
    Inherits MyriadStationTaskBase

    ''' <summary>
    ''' Set by the Params setter or by DoPrepareWorkAsync; StationId and the metrics both read
    ''' through it.
    ''' </summary>
    Private _Params As UnScheduleTaskParams
    ''' <summary>
    ''' Created in DoPrepareWorkAsync, and DoTaskWorkAsync refuses to run while it is Nothing, so
    ''' preparation must come first.
    ''' </summary>
    Private _UnScheduler As UnScheduler
    ''' <summary>
    ''' Declared WithEvents, so assigning the unscheduler's log wires up
    ''' _PlayoutLog_HoursChangedEvent, and setting it to Nothing unhooks that handler.
    ''' </summary>
    Private WithEvents _PlayoutLog As MyriadLog

#Region "Delegates"

    ''' <summary>
    ''' Returns a Task so that the relay handler can await the subscriber's work.
    ''' </summary>
    Public Delegate Function PlayoutLogHoursChangedEventAsync(
                sender As ILog, e As ILog.LogHoursChangedEventArgs
            ) As Task

#End Region

#Region "Events"

    ''' <summary>
    ''' Excluded from JSON and data-contract serialization because it holds a live callback rather
    ''' than task data.
    ''' </summary>
    <Newtonsoft.Json.JsonIgnore(),
     System.Runtime.Serialization.IgnoreDataMember()>
    Public Property PlayoutLogHoursChangedEventDelegate _
                As PlayoutLogHoursChangedEventAsync

#End Region

#Region "Properties"

    Public Overrides Property Params As MyriadTaskParamsBase
        Get
            Return _Params
        End Get
        Set(value As MyriadTaskParamsBase)
            ' A value that is not an UnScheduleTaskParams makes DirectCast throw; StationId is
            ' notified as well because it is derived from these parameters.
            If _Params Is Nothing OrElse Not _Params.Equals(value) Then
                _Params = DirectCast(value, UnScheduleTaskParams)
                NotifyPropertyChanged(NameOf(Params))
                NotifyPropertyChanged(NameOf(StationId))
            End If
        End Set
    End Property

    Public Overrides ReadOnly Property StationId As Integer
        Get
            ' Reports -1 while no parameters have been set.
            Return If(_Params?.StationId, -1)
        End Get
    End Property

#End Region

#Region "Classes"

    ''' <summary>
    ''' Adds string forms of the hour range to the base unschedule parameters, so that a caller can
    ''' supply text that ResolveDateRange converts into the base FirstHourUtc and LastHourUtc dates.
    ''' </summary>
    Public Class TaskUnscheduledParams
        Inherits GaldeLio.MyriadDatabaseCore6.Scheduling.UnScheduleParams


#Region "Properties"

        Private _FirstHourUtcString As String
        Private _LastHourUtcString As String

        ''' <summary>
        ''' With IgnoreAndPopulate, a default (Nothing) value is left out on write, and a missing
        ''' value keeps its default on read.
        ''' </summary>
        <Newtonsoft.Json.JsonProperty(
            DefaultValueHandling:=Newtonsoft.Json.DefaultValueHandling.IgnoreAndPopulate)>
        Public Property FirstHourUtcString As String
            Get
                Return _FirstHourUtcString
            End Get
            Set(value As String)
                If _FirstHourUtcString Is Nothing OrElse Not _FirstHourUtcString.Equals(value) Then
                    _FirstHourUtcString = value
                    NotifyPropertyChanged(NameOf(FirstHourUtcString))
                End If
            End Set
        End Property

        <Newtonsoft.Json.JsonProperty(
            DefaultValueHandling:=Newtonsoft.Json.DefaultValueHandling.IgnoreAndPopulate)>
        Public Property LastHourUtcString As String
            Get
                Return _LastHourUtcString
            End Get
            Set(value As String)
                If _LastHourUtcString Is Nothing OrElse Not _LastHourUtcString.Equals(value) Then
                    _LastHourUtcString = value
                    NotifyPropertyChanged(NameOf(LastHourUtcString))
                End If
            End Set
        End Property

#End Region

#Region "Methods"
        ''' <summary>
        ''' Treats a parsed time with no kind as local, drops its minutes and seconds and converts
        ''' it to UTC, so an unspecified 14:37 becomes local 14:00:00 in UTC; a result at or below
        ''' Date.MinValue returns Nothing, which is Date.MinValue.
        ''' </summary>
        Public Function GetFirstHourUtc() As DateTime
            Dim firstHour As DateTime = ParseDate(FirstHourUtcString)
            If firstHour <= Date.MinValue Then Return Nothing
            If firstHour.Kind = DateTimeKind.Unspecified Then
                firstHour = DateTime.SpecifyKind(firstHour,
                                                 DateTimeKind.Local)
            End If
            firstHour = firstHour.Date.AddHours(firstHour.Hour)
            Return firstHour.ToUniversalTime
        End Function

        Public Function GetLastHourUtc() As DateTime
            Dim lastHour As DateTime = ParseDate(LastHourUtcString)
            If lastHour <= Date.MinValue Then Return Nothing
            If lastHour.Kind = DateTimeKind.Unspecified Then
                lastHour = DateTime.SpecifyKind(lastHour,
                                                DateTimeKind.Local)
            End If
            ' Moves to the last second of the hour: 14:37 becomes 14:00, adding one hour gives
            ' 15:00, and taking off one second leaves 14:59:59.
            lastHour = lastHour.Date.AddHours(lastHour.Hour + 1).AddSeconds(-1)
            Return lastHour.ToUniversalTime
        End Function

        ''' <summary>
        ''' True only when both strings are filled in and both parse to a date after Date.MinValue.
        ''' </summary>
        Public Function HasValidDateRange() As Boolean
            If String.IsNullOrWhiteSpace(FirstHourUtcString) OrElse
               String.IsNullOrWhiteSpace(LastHourUtcString) Then Return False
            Return GetFirstHourUtc() > Date.MinValue AndAlso
                   GetLastHourUtc() > Date.MinValue
        End Function

        Public Sub ResolveDateRange()
            If String.IsNullOrWhiteSpace(FirstHourUtcString) AndAlso
               String.IsNullOrWhiteSpace(LastHourUtcString) Then Exit Sub
            ' If either end already holds a date, the strings are ignored entirely and nothing is
            ' defaulted.
            If FirstHourUtc > Date.MinValue = True Or
               LastHourUtc > Date.MinValue = True Then Exit Sub
            ' Any non-empty string is parsed; an end that comes back as Date.MinValue falls
            ' through to the defaults below.
            If FirstHourUtcString > "" Then FirstHourUtc = GetFirstHourUtc()
            If LastHourUtcString > "" Then LastHourUtc = GetLastHourUtc()
            ' An end that is still unset defaults to the current UTC hour, with the start at
            ' hh:00:00 and the end at hh:59:59; at 09:12 UTC with only a first string, the last
            ' hour becomes 09:59:59 UTC today.
            If FirstHourUtc <= Date.MinValue Then _
                FirstHourUtc = New Date(
                                    Date.UtcNow.Year,
                                    Date.UtcNow.Month,
                                    Date.UtcNow.Day,
                                    Date.UtcNow.Hour,
                                    0, 0, DateTimeKind.Utc)
            If LastHourUtc <= Date.MinValue Then _
                LastHourUtc = New Date(
                                    Date.UtcNow.Year,
                                    Date.UtcNow.Month,
                                    Date.UtcNow.Day,
                                    Date.UtcNow.Hour,
                                    59, 59, DateTimeKind.Utc)
        End Sub
#End Region

#Region "Constructors"

        Public Sub New()
        End Sub
        Public Sub New(firstHourUtc As Date,
                       lastHourUtc As Date,
                       reason As ScheduleReasonEnum)
            ' Passes Nothing for the first and last base arguments; only the hour range and the
            ' reason are supplied here.
            MyBase.New(Nothing,
                       firstHourUtc,
                       lastHourUtc,
                       reason,
                       Nothing)
        End Sub

#End Region

    End Class

    ''' <summary>
    ''' Task parameters that carry the target station and the un-scheduling options.
    ''' </summary>
    Public Class UnScheduleTaskParams
        Inherits MyriadTaskParamsBase

#Region "Properties"

        Private _StationId As Integer

        Public Property StationId() As Integer
            Get
                Return _StationId
            End Get
            Set(ByVal value As Integer)
                If _StationId.Equals(value) = False Then
                    _StationId = value
                    NotifyPropertyChanged(NameOf(StationId))
                End If
            End Set
        End Property

        Private _USParams As TaskUnscheduledParams
        Public Property USParams() As TaskUnscheduledParams
            Get
                Return _USParams
            End Get
            Set(ByVal value As TaskUnscheduledParams)
                _USParams = value
            End Set
        End Property

#End Region

#Region "Constructors"

        Public Sub New()
        End Sub

#End Region

    End Class

#End Region

    ''' <summary>
    ''' Relays the playout log's hours-changed event to the optional async delegate and awaits it;
    ''' when no delegate is set, nothing happens.
    ''' </summary>
    Private Async Sub _PlayoutLog_HoursChangedEvent(
              sender As ILog,
              e As ILog.LogHoursChangedEventArgs
        ) Handles _PlayoutLog.HoursChangedEvent

        Dim hoursChangedTask As Task = PlayoutLogHoursChangedEventDelegate?.Invoke(sender, e)
        If hoursChangedTask IsNot Nothing Then Await hoursChangedTask
    End Sub

#Region "Metrics"
    Protected Overrides Sub PopulateMetrics(
              props As Dictionary(Of String, String),
              metrics As Dictionary(Of String, Double))

        If _Params Is Nothing = True OrElse
           _Params.USParams Is Nothing = True Then Exit Sub
        ' Resolves the range here as well, so the hour count uses the same string parsing and
        ' defaults even if preparation has not run.
        _Params?.USParams?.ResolveDateRange()
        Try
            ' From 10:00:00 to 12:59:59 is 2.9997 hours, which rounds to 3; Math.Round uses
            ' banker's rounding at .5, and any exception leaves the metric unset.
            metrics.Item("numberHours") = _
                Math.Round((_Params.USParams.LastHourUtc -
                            _Params.USParams.FirstHourUtc).TotalHours, 0)
        Catch ex As Exception
        End Try
    End Sub

#End Region

#Region "Methods"
    ''' <summary>
    ''' Setting the WithEvents field to Nothing detaches the hours-changed handler before the base
    ''' class disposes.
    ''' </summary>
    Protected Overrides Sub Dispose(disposing As Boolean)
        _UnScheduler = Nothing
        _PlayoutLog = Nothing
        PlayoutLogHoursChangedEventDelegate = Nothing
        MyBase.Dispose(disposing)
    End Sub

    Protected Overrides Async Function DoPrepareWorkAsync(
              taskParams As GaldeLio.MyriadDatabaseCore6.MyriadTasks.MyriadTaskParamsBase
        ) As Task(Of BooleanResult)
        Try
            ' Replaces any parameters set earlier through Params with the validated, typed ones.
            _Params = EnsureParamsValid(Of UnScheduleTaskParams)(taskParams)
            If _Params.USParams Is Nothing Then _
                Return New BooleanResult(False) With {
                    .FailMessage = My.Resources.TaskResources.NoAutoscheduleParamsObjectText}
            If MyriadDatabase Is Nothing Then _
                Return New BooleanResult(False) With {
                    .FailMessage = My.Resources.DatabaseResources.NoMyriaddatabaseObjectText}
            With _Params.USParams
                ' Resolved before the snapping below, so string input and the current-hour
                ' defaults are applied first.
                .ResolveDateRange()
                .SilentMode = True
                .Progress = Me.Progress
                ' Rebuilds each end from its own year, month, day and hour and labels it UTC
                ' without any time-zone conversion, so 14:20 on both ends yields 14:00:00 to
                ' 14:59:59.
                .FirstHourUtc = New Date(_Params.USParams.FirstHourUtc.Year,
                                         _Params.USParams.FirstHourUtc.Month,
                                         _Params.USParams.FirstHourUtc.Day,
                                         _Params.USParams.FirstHourUtc.Hour,
                                         0, 0, DateTimeKind.Utc)
                .LastHourUtc = New Date(_Params.USParams.LastHourUtc.Year,
                                         _Params.USParams.LastHourUtc.Month,
                                         _Params.USParams.LastHourUtc.Day,
                                         _Params.USParams.LastHourUtc.Hour,
                                         59, 59, DateTimeKind.Utc)
                ' A title is kept only when a task reference exists and the title is not blank;
                ' otherwise both the title and a subtitle showing the local start and end times
                ' are generated.
                If TaskReference = Nothing OrElse
                   String.IsNullOrWhiteSpace(Title) Then
                    Title = My.Resources.DatabaseResources.UnSchedulingText
                    SubTitle = String.Format(My.Resources.TaskResources.ValueToValueText,
                                             ToShortDateTimeString(.FirstHourUtc.ToLocalTime),
                                             ToShortDateTimeString(.LastHourUtc.ToLocalTime))
                End If
            End With

            _UnScheduler = New UnScheduler(MyriadDatabase,
                                            _Params.StationId,
                                            MyriadUser)
            ' Holding the log in the WithEvents field is what connects its hours-changed event to
            ' the relay handler.
            _PlayoutLog = _UnScheduler.PlayoutLog
            SetStatus(TaskStatusEnum.Prepared)
            ' Keeps the method asynchronous; nothing real is awaited.
            Await Task.CompletedTask()
            Return BooleanResult.TrueResult
        Catch ex As Exception
            ' Exceptions during preparation become a failed result instead of propagating, and the
            ' status never reaches Prepared.
            Return New BooleanResult(ex)
        End Try
    End Function

    Protected Overrides Async Function DoTaskWorkAsync() As Task(Of BooleanResult)
        Try
            If MyriadDatabase Is Nothing Then _
                Return New BooleanResult(False) With {
                    .FailMessage = My.Resources.DatabaseResources.NoMyriaddatabaseObjectText}
            ' Reached when preparation did not run or failed before the unscheduler was created.
            If _UnScheduler Is Nothing Then _
                Return New BooleanResult(False, My.Resources.TaskResources.AutoscheduleNotPreparedText)
            SetStatus(TaskStatusEnum.Running)
            Dim schReport As UnScheduleResult =
                Await _UnScheduler.UnScheduleAsync(_Params.USParams)
            ' Both outcomes store the report in TaskResult so that callers can inspect it; only
            ' the status and the return value differ.
            If schReport.UnSchedulingResult Then
                TaskResult = New ObjectResult(Of UnScheduleResult)(schReport)
                SetStatus(TaskStatusEnum.Finished)
                Return BooleanResult.TrueResult
            Else
                TaskResult = New ObjectResult(Of UnScheduleResult)(schReport)
                SetStatus(TaskStatusEnum.Faulted)
                Return New BooleanResult(False, schReport.FailureReason)
            End If
        Catch ex As Exception
            ' On an exception, TaskResult carries the exception instead of a report.
            TaskResult = New ObjectResult(Of UnScheduleResult)(ex)
            SetStatusWithException(TaskStatusEnum.Faulted, ex)
            Return New BooleanResult(ex)
        End Try
    End Function
#End Region

#Region "Constructors"

    ''' <summary>
    ''' Uses a fixed English title instead of the resource text that the other constructor uses, and
    ''' passes nothing to the base constructor.
    ''' </summary>
    <Obsolete("Should you be using the overload that takes a database object?")>
    Public Sub New()
        Me.Title = "Un-scheduling"
        Me.CanBeCancelled = False
    End Sub
    Public Sub New(creator As MyriadUser,
                   database As MyriadDatabase,
                   directory As DirectoryDatabase)
        MyBase.New(creator,
                   database,
                   directory)
        Me.Title = My.Resources.DatabaseResources.UnSchedulingText
        ' Marks the task as not cancellable, the same as the parameterless constructor.
        Me.CanBeCancelled = False
    End Sub

#End Region

End Class
End Namespace
