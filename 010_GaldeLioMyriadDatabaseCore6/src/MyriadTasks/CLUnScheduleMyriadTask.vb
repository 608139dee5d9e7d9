' Runs an unschedule ("RemoveLog") action for one station over a range of whole UTC hours by
' launching an external command-line tool. DoPrepareWorkAsync runs first: it validates the
' parameters, refuses the work if an auto-schedule task for the same station already exists, and
' snaps the range to whole hours. DoTaskWorkAsync then builds the argument string from the same
' _Params, starts the process and awaits its exit. The Exited handler marks the task Finished, and
' Dispose releases the process.
Imports GaldeLio.Directory6
Imports GaldeLio.Common6

Namespace MyriadTasks

  Public Class CLUnScheduleMyriadTask
    Inherits MyriadTaskBase

    Public Overrides Property Params As MyriadTaskParamsBase
      Get
        Return _Params
      End Get
      Set(value As MyriadTaskParamsBase)
        ' The field is replaced and a change is raised only when the value differs; the cast means
        ' a value of any other params type throws.
        If _Params Is Nothing OrElse Not _Params.Equals(value) Then
          _Params = CType(value, UnScheduleMyriadTask.UnScheduleTaskParams)
          NotifyPropertyChanged("Params")
        End If
      End Set
    End Property

    <Obsolete("Should you be using the overload that takes a database object?")>
    Public Sub New()
      Title = "UnScheduling"
      CanBeCancelled = False
    End Sub

    Public Sub New(creator As MyriadUser, database As MyriadDatabase, directory As DirectoryDatabase)
      MyBase.New(creator, database, directory)
      Title = My.Resources.SchedulingResources.SchedulingText
      CanBeCancelled = False
    End Sub

    Protected Overrides Sub PopulateMetrics(props As Dictionary(Of String, String), metrics As Dictionary(Of String, Double))
      ' The range is resolved before it is read, so the metric uses the final hours; for example,
      ' 00:00:00 to 23:59:59 gives 23.9997 hours, which rounds to 24.
      If _Params?.USParams IsNot Nothing Then
        _Params?.USParams.ResolveDateRange()
        Try
          metrics("numberHours") = Math.Round((_Params.USParams.LastHourUtc - _Params.USParams.FirstHourUtc).TotalHours, 0)
        Catch ex As Exception
        End Try
      End If
    End Sub

    Public Property IsRetryable As Boolean
    ''' <summary>
    ''' WithEvents is what lets the Handles clauses below attach to whichever process is assigned
    ''' here.
    ''' </summary>
    Private WithEvents _Process As Process

    ''' <summary>
    ''' Finished is set whenever the process exits, without looking at its exit code.
    ''' </summary>
    Private Sub _Process_Exited(sender As Object, e As EventArgs) Handles _Process.Exited
      SetStatus(TaskStatusEnum.Finished)
    End Sub

    Private Sub _Process_OutputDataReceived(sender As Object, e As DataReceivedEventArgs) Handles _Process.OutputDataReceived

    End Sub

    Private Sub _Process_ErrorDataReceived(sender As Object, e As DataReceivedEventArgs) Handles _Process.ErrorDataReceived

    End Sub

    Protected Overrides Sub Dispose(disposing As Boolean)
      ' The process is disposed only on the managed path, but the field is cleared on both paths.
      If disposing Then _Process?.Dispose()
      _Process = Nothing
      MyBase.Dispose(disposing)
    End Sub

    Protected Overrides Async Function DoTaskWorkAsync() As Task(Of BooleanResult)
      Try
        Dim commandLine As String = "/Action=RemoveLog"
        Dim unscheduleParams As UnScheduleMyriadTask.UnScheduleTaskParams = _Params
        commandLine = AddStringSection2(commandLine, "/Profile", MyriadDatabase.FileLocations.ProfileName, "=", False, " ")
        commandLine = AddStringSection2(commandLine, "/Database", MyriadDatabase.DatabaseName, "=", False, " ")
        commandLine = AddStringSection2(commandLine, "/StationId", ToInvariantString(unscheduleParams.StationId), "=", False, " ")
        ' The hours become inclusive ISO-style UTC bounds: a first hour of 14 gives "T14:00:00Z"
        ' and a last hour of 16 gives "T16:59:59Z".
        Dim firstDate = unscheduleParams.USParams.FirstHourUtc.ToString("yyyy-MM-dd") & "T" & unscheduleParams.USParams.FirstHourUtc.ToString("HH") & ":00:00Z"
        Dim lastDate = unscheduleParams.USParams.LastHourUtc.ToString("yyyy-MM-dd") & "T" & unscheduleParams.USParams.LastHourUtc.ToString("HH") & ":59:59Z"
        commandLine = AddStringSection2(commandLine, "/StartDate", firstDate, "=", False, " ")
        commandLine = AddStringSection2(commandLine, "/EndDate", lastDate, "=", False, " ")
        ' The reason is passed as the enum's integer value, not its name.
        commandLine = AddStringSection2(commandLine, "/Reason", CStr(CInt(unscheduleParams.USParams.Reason)), "=", False, " ")

        unscheduleParams = Nothing

        Console.WriteLine($"{ModGeneral.ToFixedFormat(Date.Now, DateFormatEnum.dfYYYYMMDDHHMMSS)} Running CommandLine with Params: {commandLine}")

        Dim processResult As ObjectResult(Of Process) = DbCoreShared.CreateProcessForCommandLineTool(commandLine, TaskReference, Title)
        ' Comparing with "" is true for any non-empty message, so any failure or exception from
        ' process creation stops the task before anything is started.
        If processResult?.FailOrExceptionMessage() > "" Then
          Console.WriteLine(processResult?.FailOrExceptionMessage())
          SetStatusWithException(TaskStatusEnum.Faulted, processResult.Exception)
          TaskResult = New ObjectResult(Of AutoSchedule.AutoScheduleResult)(processResult)
          Return New BooleanResult(processResult)
        End If
        SetStatus(TaskStatusEnum.Running)
        SetProgress(0)
        _Process = processResult.Result
        _Process.Start()
        ' The wait observes the task's CancellationToken; once it returns, the result is True
        ' regardless of how the tool ended.
        Await ModGeneral.WaitForExitAsync(_Process, CancellationToken)

        Return BooleanResult.TrueResult
      Catch ex As Exception
        TaskResult = New ObjectResult(Of AutoSchedule.AutoScheduleResult)(ex)
        SetStatusWithException(TaskStatusEnum.Faulted, ex)
        Return New BooleanResult(ex)
      End Try
    End Function
    Private _Params As UnScheduleMyriadTask.UnScheduleTaskParams

    ''' <summary>
    ''' This must run before DoTaskWorkAsync, because _Params is assigned here and the work step
    ''' reads it without checks.
    ''' </summary>
    Protected Overrides Async Function DoPrepareWorkAsync(params As MyriadTaskParamsBase) As Task(Of BooleanResult)
      Try
        _Params = EnsureParamsValid(Of UnScheduleMyriadTask.UnScheduleTaskParams)(params)
        If _Params.USParams Is Nothing Then
          Return New BooleanResult(False) With {.FailMessage = My.Resources.SchedulingResources.NoUnscheduleParamsObjectText}
        Else
          If TaskManager IsNot Nothing Then
            ' If any auto-schedule task has the same station id, this task cancels itself, is
            ' flagged retryable and returns a failure naming the station.
            Dim otherAutoPrepTasks As List(Of CLAutoScheduleMyriadTask) = TaskManager.GetAllTasksOfType(Of CLAutoScheduleMyriadTask)()
            If otherAutoPrepTasks IsNot Nothing AndAlso otherAutoPrepTasks.Count > 0 Then
              For Each otherTask In otherAutoPrepTasks
                Dim sid = CType(otherTask.Params, UnScheduleMyriadTask.UnScheduleTaskParams).StationId
                If sid.Equals(_Params.StationId) Then
                  Await CancelTaskAsync()
                  Me.IsRetryable = True
                  Return New BooleanResult(False, String.Format(My.Resources.SchedulingResources.UnschedulingAlreadyInProgressForStation0Text, _Params.StationId))
                End If
              Next
            End If
          End If
        End If

        Dim pp = _Params.USParams
        pp.ResolveDateRange()
        pp.SilentMode = True
        pp.Progress = Progress
        ' The range is widened to whole hours as UTC: a first time of 14:37 becomes 14:00:00 and a
        ' last time of 16:05 becomes 16:59:59.
        pp.FirstHourUtc = New Date(pp.FirstHourUtc.Year, pp.FirstHourUtc.Month, pp.FirstHourUtc.Day, pp.FirstHourUtc.Hour, 0, 0, DateTimeKind.Utc)
        pp.LastHourUtc = New Date(pp.LastHourUtc.Year, pp.LastHourUtc.Month, pp.LastHourUtc.Day, pp.LastHourUtc.Hour, 59, 59, DateTimeKind.Utc)
        ' The default title and a subtitle in local time are set only when there is no task
        ' reference or no title.
        If TaskReference = 0 OrElse String.IsNullOrWhiteSpace(Title) Then
          Title = "UnScheduling"
          SubTitle = $"{ToShortDateTimeString(pp.FirstHourUtc.ToLocalTime)} to {ToShortDateTimeString(pp.LastHourUtc.ToLocalTime)}"
        End If
        pp = Nothing

        SetStatus(TaskStatusEnum.Prepared)
        ' This keeps the method asynchronous on paths that reach no other Await.
        Await Task.CompletedTask
        Return BooleanResult.TrueResult()
      Catch ex As Exception
        ' Exceptions come back as a failed result and are not rethrown; unlike the work step, no
        ' Faulted status is set here.
        Return New BooleanResult(ex)
      End Try
    End Function

  End Class
End Namespace
