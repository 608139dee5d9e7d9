' Runs an automatic scheduling pass for one station as a cancellable task, in two phases driven by
' the task base class. DoPrepareWorkAsync validates the parameters, resolves the hour range from
' Date values or from text, snaps it to whole UTC hours, then builds the AutoSchedule and keeps
' its playout log. DoTaskWorkAsync must come after it, because it needs that AutoSchedule; it runs
' the schedule with the task's cancellation token and stores the outcome as the task result. While
' the log is held, its events are passed on to optional async delegate properties. Dispose
' releases the schedule, the log and those delegates.
Imports System.Runtime.Serialization

Imports GaldeLio.Common6
Imports GaldeLio.Common6.___BRDebug
Imports GaldeLio.Directory6
Imports GaldeLio.MyriadCore6
Imports Newtonsoft.Json

Namespace MyriadTasks

Public Class AutoScheduleMyriadTask
   Inherits MyriadStationTaskBase

   Private _Params            As AutoScheduleTaskParams
   Private _AutoSchedule      As AutoSchedule
   ''' <summary>
   ''' Because the field is declared WithEvents, assigning a log hooks the three Handles methods
   ''' below, and setting it to Nothing unhooks them.
   ''' </summary>
   Private WithEvents _PlayoutLog      As MyriadLog

   ''' <summary>
   ''' The setter notifies for both Params and StationId because StationId is read from the stored
   ''' parameters. While no parameters are stored, any assignment is taken and notified.
   ''' </summary>
   Public Overrides Property Params As MyriadTaskParamsBase
      Get
         Return _Params
      End Get
      Set(value As MyriadTaskParamsBase)
         If _Params Is Nothing OrElse Not _Params.Equals(value) Then
            _Params = value
            NotifyPropertyChanged(NameOf([Params]))
            NotifyPropertyChanged(NameOf(StationId))
         End If
      End Set
   End Property

   ''' <summary>
   ''' Returns -1 until parameters have been assigned.
   ''' </summary>
   Public Overrides ReadOnly Property StationId As Integer
      Get
         If _Params IsNot Nothing Then
            Return _Params.StationId
         Else
            Return -1
         End If
      End Get
   End Property

   Public Class AutoScheduleTaskParams
      Inherits MyriadTaskParamsBase

      Public Sub New()
      End Sub

      Private _StationId As Integer
      Public Property StationId As Integer
         Get
            Return _StationId
         End Get
         Set(value As Integer)
            If Not _StationId.Equals(value) Then
               _StationId = value
               NotifyPropertyChanged(NameOf(StationId))
            End If
         End Set
      End Property

      Private _PresetName As String = Nothing
      Public Property PresetName As String
         Get
            Return _PresetName
         End Get
         Set(value As String)
            ' While the current value is Nothing, every assignment is stored and notified, even a
            ' repeated Nothing.
            If _PresetName Is Nothing OrElse Not _PresetName.Equals(value) Then
               _PresetName = value
               NotifyPropertyChanged(NameOf(PresetName))
            End If
         End Set
      End Property

      Private _ASParams As TaskAutoScheduleParams
      Public Property ASParams As TaskAutoScheduleParams
         Get
            Return _ASParams
         End Get
         Set(value As TaskAutoScheduleParams)
            If _ASParams Is Nothing OrElse Not _ASParams.Equals(value) Then
               _ASParams = value
               NotifyPropertyChanged(NameOf(ASParams))
            End If
         End Set
      End Property

   End Class

   ''' <summary>
   ''' Adds text forms of the first and last hour to the base scheduling parameters, so a range can
   ''' be supplied as strings and turned into UTC Dates later by ResolveDateRange.
   ''' </summary>
   Public Class TaskAutoScheduleParams
      Inherits AutoSchedule.AutoScheduleParams

      Public Sub New()
      End Sub

      Public Sub New(firstHourUtc As Date, lastHourUtc As Date, reason As ScheduleReasonEnum)
         MyBase.New(Nothing, firstHourUtc, lastHourUtc, reason, Nothing, Nothing)
      End Sub

      Private _FirstHourUtcString As String
      ''' <summary>
      ''' IgnoreAndPopulate leaves the string out of the JSON while it is null, and fills in the
      ''' default when the key is missing on read.
      ''' </summary>
      <JsonProperty(DefaultValueHandling:=DefaultValueHandling.IgnoreAndPopulate)>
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

      Private _LastHourUtcString As String
      <JsonProperty(DefaultValueHandling:=DefaultValueHandling.IgnoreAndPopulate)>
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

      ''' <summary>
      ''' Text with no zone is read as local time and cut back to the start of its hour before
      ''' conversion. For example, 14:37:12 local becomes 14:00:00 local and then the matching UTC
      ''' instant. Text that fails to parse gives Date.MinValue.
      ''' </summary>
      Public Function GetFirstHourUtc() As Date
         Dim firstHour As Date = ModGeneral.ParseDate(FirstHourUtcString)
         If firstHour <= Date.MinValue Then Return Date.MinValue

         If firstHour.Kind = DateTimeKind.Unspecified Then
            firstHour = Date.SpecifyKind(firstHour, DateTimeKind.Local)
         End If

         firstHour = firstHour.Date.AddHours(firstHour.Hour)
         Return firstHour.ToUniversalTime
      End Function

      Public Function GetLastHourUtc() As Date
         Dim lastHour As Date = ModGeneral.ParseDate(LastHourUtcString)
         If lastHour <= Date.MinValue Then Return Date.MinValue

         If lastHour.Kind = DateTimeKind.Unspecified Then
            lastHour = Date.SpecifyKind(lastHour, DateTimeKind.Local)
         End If

         ' Moves to the last second of the same hour, so 14:37:12 becomes 14:59:59. At hour 23,
         ' adding 24 hours and taking off one second still gives 23:59:59 of the same day.
         lastHour = lastHour.Date.AddHours(lastHour.Hour + 1).AddSeconds(-1)
         Return lastHour.ToUniversalTime
      End Function

      ''' <summary>
      ''' True only when both strings are present and each one parses to a real date.
      ''' </summary>
      Public Function HasValidDateRange() As Boolean
         If String.IsNullOrWhiteSpace(FirstHourUtcString) OrElse String.IsNullOrWhiteSpace(LastHourUtcString) Then Return False

         Return GetFirstHourUtc() > Date.MinValue AndAlso GetLastHourUtc() > Date.MinValue
      End Function

      ''' <summary>
      ''' Does nothing when both strings are blank, or when either Date property already holds a
      ''' value, so Dates set directly take precedence over the text.
      ''' </summary>
      Public Sub ResolveDateRange()
         If String.IsNullOrWhiteSpace(FirstHourUtcString) AndAlso String.IsNullOrWhiteSpace(LastHourUtcString) Then Return
         If FirstHourUtc > Date.MinValue Or LastHourUtc > Date.MinValue Then Return

         ' The comparison with an empty string is true for any non-empty text, so a string that is
         ' set but cannot be parsed leaves the Date at MinValue. The defaults below then fill it
         ' in.
         If FirstHourUtcString > "" Then FirstHourUtc = GetFirstHourUtc()
         If LastHourUtcString > "" Then LastHourUtc = GetLastHourUtc()

         Dim nowUtc As Date = Date.UtcNow
         ' A side that is still unset falls back to the current UTC hour. For example, if only the
         ' first string is given, the range ends at the current hour's :59:59.
         If FirstHourUtc <= Date.MinValue Then FirstHourUtc = New Date(nowUtc.Year, nowUtc.Month, nowUtc.Day, nowUtc.Hour, 0, 0, DateTimeKind.Utc)
         If LastHourUtc <= Date.MinValue Then LastHourUtc = New Date(nowUtc.Year, nowUtc.Month, nowUtc.Day, nowUtc.Hour, 59, 59, DateTimeKind.Utc)
      End Sub

   End Class

#Region "Events"

   Public Delegate Function PlayoutLogItemChangedEventAsync(sender As ILog, e As ILog.LogItemChangedEventArgs) As Task
   <Newtonsoft.Json.JsonIgnore()> <Runtime.Serialization.IgnoreDataMember()>
   Public Property PlayoutLogItemChangedEventDelegate As PlayoutLogItemChangedEventAsync

   ''' <summary>
   ''' The event raiser does not wait for the delegate to finish. Exceptions thrown by this delegate
   ''' are caught and discarded here.
   ''' </summary>
   Private Async Sub _PlayoutLog_ItemChangedEvent(sender As ILog, e As ILog.LogItemChangedEventArgs) Handles _PlayoutLog.ItemChangedEvent
      If PlayoutLogItemChangedEventDelegate IsNot Nothing Then
         Try
            Await PlayoutLogItemChangedEventDelegate(sender, e)
         Catch ex As Exception

         End Try
      End If
   End Sub

   Public Delegate Function PlayoutLogHoursChangedEventAsync(sender As ILog, e As ILog.LogHoursChangedEventArgs) As Task
   <Newtonsoft.Json.JsonIgnore()> <Runtime.Serialization.IgnoreDataMember()>
   Public Property PlayoutLogHoursChangedEventDelegate As PlayoutLogHoursChangedEventAsync

   Private Async Sub _PlayoutLog_HoursChangedEvent(sender As ILog, e As ILog.LogHoursChangedEventArgs) Handles _PlayoutLog.HoursChangedEvent
      If PlayoutLogHoursChangedEventDelegate IsNot Nothing Then
         Await PlayoutLogHoursChangedEventDelegate(sender, e)
      End If
   End Sub

   Public Delegate Function PlayoutLogHourStartTimesUpdatedAsync(sender As MyriadLog, e As MyriadLog.HourStartTimesUpdatedEventArgs) As Task
   <Newtonsoft.Json.JsonIgnore()> <Runtime.Serialization.IgnoreDataMember()>
   Public Property PlayoutLogHourStartTimesUpdatedDelegate As PlayoutLogHourStartTimesUpdatedAsync

   Private Async Sub _PlayoutLog_HourStartTimesUpdated(sender As MyriadLog, e As MyriadLog.HourStartTimesUpdatedEventArgs) Handles _PlayoutLog.HourStartTimesUpdated
      If PlayoutLogHourStartTimesUpdatedDelegate IsNot Nothing Then
         Await PlayoutLogHourStartTimesUpdatedDelegate(sender, e)
      End If
   End Sub

#End Region

   ''' <summary>
   ''' An instance made this way has no database, so DoPrepareWorkAsync returns its missing-database
   ''' failure.
   ''' </summary>
   <Obsolete("Should you be using the overload that takes a database object?", False)>
   Public Sub New()
      Title = "Scheduling"
      CanBeCancelled = True
   End Sub

   Public Sub New(creator As MyriadUser, database As MyriadDatabase, directory As DirectoryDatabase)
      MyBase.New(creator, database, directory)
      Title = My.Resources.SchedulingResources.SchedulingText
      CanBeCancelled = True
   End Sub

   ''' <summary>
   ''' Reports the length of the range rounded to whole hours. A range from 14:00:00 to 16:59:59 is
   ''' about 2.9997 hours, which rounds to 3.
   ''' </summary>
   Protected Overrides Sub PopulateMetrics(props As Dictionary(Of String, String), metrics As Dictionary(Of String, Double))
      If _Params?.ASParams IsNot Nothing Then
         Try
            metrics("numberHours") = Math.Round((_Params.ASParams.LastHourUtc - _Params.ASParams.FirstHourUtc).TotalHours, 0)
         Catch ex As Exception

         End Try
      End If
   End Sub

#Region "IDisposable Support"
   ''' <summary>
   ''' Clearing _PlayoutLog detaches the WithEvents handlers. Clearing the delegates stops the task
   ''' from holding on to its subscribers.
   ''' </summary>
   Protected Overrides Sub Dispose(disposing As Boolean)
      _AutoSchedule = Nothing
      _PlayoutLog = Nothing

      PlayoutLogItemChangedEventDelegate = Nothing
      PlayoutLogHoursChangedEventDelegate = Nothing
      PlayoutLogHourStartTimesUpdatedDelegate = Nothing
      MyBase.Dispose(disposing)
   End Sub
#End Region

   Protected Overrides Async Function DoPrepareWorkAsync(params As MyriadTaskParamsBase) As Task(Of BooleanResult)
      ___BRDebug.EnterMethod2(DebugMode.MethodTracking, "", "DoPrepareWorkAsync", "D:\Developer\Repos\MyriadPlayout6\MyriadDatabaseCore6\MyriadTasks\Tasks\AutoScheduleMyriadTask.vb", 245)

      Try
         _Params = EnsureParamsValid(Of AutoScheduleTaskParams)(params)

         If _Params.ASParams Is Nothing Then Return New BooleanResult(False) With {.FailMessage = My.Resources.TaskResources.NoAutoscheduleParamsObjectText}

         If Me.MyriadDatabase Is Nothing Then Return New BooleanResult(False) With {.FailMessage = My.Resources.DatabaseResources.NoMyriaddatabaseObjectText}

         With _Params.ASParams
            ' Scheduling runs without interactive prompts and reports progress through this task's
            ' own progress object.
            .SilentMode = True
            .Progress = Me.Progress

            ' The range is resolved first so that values taken from the strings are also snapped
            ' to whole hours below.
            .ResolveDateRange()

            ' Widens whatever range was given to full UTC hours. For example, 14:20 to 16:05
            ' becomes 14:00:00 to 16:59:59.
            .FirstHourUtc = New Date(.FirstHourUtc.Year, .FirstHourUtc.Month, .FirstHourUtc.Day, .FirstHourUtc.Hour, 0, 0, DateTimeKind.Utc)
            .LastHourUtc = New Date(.LastHourUtc.Year, .LastHourUtc.Month, .LastHourUtc.Day, .LastHourUtc.Hour, 59, 59, DateTimeKind.Utc)

            ' The subtitle shows the range in local time. It is only set when the task has no
            ' reference yet or no title.
            If Me.TaskReference = 0 OrElse String.IsNullOrWhiteSpace(Me.Title) Then
               Me.Title = My.Resources.SchedulingResources.SchedulingText
               Me.SubTitle = $"{ModGeneral.ToShortDateTimeString(.FirstHourUtc.ToLocalTime)} to {ModGeneral.ToShortDateTimeString(.LastHourUtc.ToLocalTime)}"
            End If

         End With

         ' Assigning the log here attaches the event handlers before any scheduling runs.
         _AutoSchedule = New AutoSchedule(Me.MyriadDatabase, _Params.StationId, Nothing)
         _PlayoutLog = _AutoSchedule.PlayoutLog

         ' Replaces the earlier title with one that names the station. When StationInfo is
         ' missing, the name is blank instead of failing.
         Me.Title = String.Format(My.Resources.SchedulingResources.Scheduling0Text, _PlayoutLog.StationInfo?.StationName)

         Me.SetStatus(TaskStatusEnum.Prepared)
         ' There is no real asynchronous work here; this await only satisfies the Async signature.
         Await Task.CompletedTask

         Return BooleanResult.TrueResult
      Catch ex As Exception
         ' Any failure, including a params type rejected by EnsureParamsValid, comes back as a
         ' failed result and leaves the status unchanged.
         Return New BooleanResult(ex)
      Finally
         ___BRDebug.ExitMethod2(DebugMode.MethodTracking, "", "DoPrepareWorkAsync", "D:\Developer\Repos\MyriadPlayout6\MyriadDatabaseCore6\MyriadTasks\Tasks\AutoScheduleMyriadTask.vb", 294)
      End Try

   End Function

   Protected Overrides Async Function DoTaskWorkAsync() As Task(Of BooleanResult)
      ___BRDebug.EnterMethod2(DebugMode.MethodTracking, "", "DoTaskWorkAsync", "D:\Developer\Repos\MyriadPlayout6\MyriadDatabaseCore6\MyriadTasks\Tasks\AutoScheduleMyriadTask.vb", 299)

      Try

         If Me.MyriadDatabase Is Nothing Then Return New BooleanResult(False) With {.FailMessage = My.Resources.DatabaseResources.NoMyriaddatabaseObjectText}
         ' Fails when preparation has not run or did not succeed.
         If _AutoSchedule Is Nothing Then Return New BooleanResult(False, My.Resources.TaskResources.AutoscheduleNotPreparedText)

         Me.SetStatus(TaskStatusEnum.Running)

         ' The task's cancellation token is passed through, so cancelling the task can stop the
         ' scheduling run.
         Dim schedResult = Await _AutoSchedule.AutoScheduleAsync(_Params.ASParams, Me.CancellationToken)

         ' Both branches store the full scheduling result, so a caller can inspect it even after a
         ' failure. The failure reason is also copied into the returned result.
         If schedResult.SchedulingResult Then
            Me.TaskResult = New ObjectResult(Of AutoSchedule.AutoScheduleResult)(schedResult)
            Me.SetStatus(TaskStatusEnum.Finished)
            Return BooleanResult.TrueResult
         Else
            Me.TaskResult = New ObjectResult(Of AutoSchedule.AutoScheduleResult)(schedResult)
            Me.SetStatus(TaskStatusEnum.Faulted)
            Return New BooleanResult(False, schedResult.FailureReason)
         End If
      Catch ex As Exception
         ' An exception is stored both as the task result and with the Faulted status.
         Me.TaskResult = New ObjectResult(Of AutoSchedule.AutoScheduleResult)(ex)
         Me.SetStatusWithException(TaskStatusEnum.Faulted, ex)
         Return New BooleanResult(ex)
      Finally
         ___BRDebug.ExitMethod2(DebugMode.MethodTracking, "", "DoTaskWorkAsync", "D:\Developer\Repos\MyriadPlayout6\MyriadDatabaseCore6\MyriadTasks\Tasks\AutoScheduleMyriadTask.vb", 335)
      End Try

   End Function

End Class
End Namespace
