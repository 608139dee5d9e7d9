Imports System.Threading
Imports GaldeLio.Directory6
Imports GaldeLio.Common6

Namespace MyriadTasks

  ''' <summary>
  ''' Schedules a station's log through the command line utility, with the same params as
  ''' AutoScheduleMyriadTask.
  ''' </summary>
  Public Class CLAutoScheduleMyriadTask
    Inherits MyriadTaskBase

    Private _Params As AutoScheduleMyriadTask.AutoScheduleTaskParams

    Public Overrides Property Params As MyriadTaskParamsBase
      Get
        Return _Params
      End Get
      Set(value As MyriadTaskParamsBase)
        If _Params Is Nothing OrElse Not _Params.Equals(value) Then
          _Params = CType(value, AutoScheduleMyriadTask.AutoScheduleTaskParams)
          NotifyPropertyChanged(NameOf(Params))
        End If
      End Set
    End Property

    <Obsolete("Should you be using the overload that takes a database object?")>
    Public Sub New()
      Title = "Scheduling"
      CanBeCancelled = False
    End Sub

    Public Sub New(creator As MyriadUser, database As MyriadDatabase, directory As DirectoryDatabase)
      MyBase.New(creator, database, directory)
      Title = My.Resources.SchedulingResources.SchedulingText
      CanBeCancelled = False
    End Sub

    Protected Overrides Sub PopulateMetrics(props As Dictionary(Of String, String), metrics As Dictionary(Of String, Double))
      If _Params?.ASParams IsNot Nothing Then
        Try
          metrics("numberHours") = Math.Round((_Params.ASParams.LastHourUtc - _Params.ASParams.FirstHourUtc).TotalHours, 0)
        Catch ex As Exception
        End Try
      End If
    End Sub

    Private WithEvents _Process As Process

    ''' <summary>
    ''' Completion is reported from the process exit event, not from DoTaskWorkAsync.
    ''' </summary>
    Private Sub _Process_Exited(sender As Object, e As EventArgs) Handles _Process.Exited
      SetStatus(TaskStatusEnum.Finished)
    End Sub

    Protected Overrides Sub Dispose(disposing As Boolean)
      If disposing Then _Process?.Dispose()
      _Process = Nothing
      MyBase.Dispose(disposing)
    End Sub

    Protected Overrides Async Function DoTaskWorkAsync() As Task(Of BooleanResult)
      Try
        Dim commandLine As String = "/Action=CreateLog"
        Dim asParams = _Params.ASParams
        commandLine = AddStringSection2(commandLine, "/Profile", MyriadDatabase.FileLocations.ProfileName, "=", False, " ")
        commandLine = AddStringSection2(commandLine, "/Database", MyriadDatabase.DatabaseName, "=", False, " ")
        commandLine = AddStringSection2(commandLine, "/StationId", ToInvariantString(_Params.StationId), "=", False, " ")
        ' The range covers whole hours: the first hour from :00:00, the last hour to :59:59.
        commandLine = AddStringSection2(commandLine, "/StartDate", asParams.FirstHourUtc.ToString("yyyy-MM-dd") & "T" & asParams.FirstHourUtc.ToString("HH") & ":00:00Z", "=", False, " ")
        commandLine = AddStringSection2(commandLine, "/EndDate", asParams.LastHourUtc.ToString("yyyy-MM-dd") & "T" & asParams.LastHourUtc.ToString("HH") & ":59:59Z", "=", False, " ")
        commandLine = AddStringSection2(commandLine, "/Reason", CStr(CInt(asParams.Reason)), "=", False, " ")
        If _Params.PresetName > "" Then commandLine = AddStringSection2(commandLine, "/Preset", _Params.PresetName, "=", False, " ")

        Console.WriteLine($"{ModGeneral.ToFixedFormat(Date.Now, DateFormatEnum.dfYYYYMMDDHHMMSS)} Running CommandLine with Params: {commandLine}")

        Dim processResult As ObjectResult(Of Process) = DbCoreShared.CreateProcessForCommandLineTool(commandLine, TaskReference, Title)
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
        Await ModGeneral.WaitForExitAsync(_Process, CancellationToken)

        Return BooleanResult.TrueResult
      Catch ex As Exception
        TaskResult = New ObjectResult(Of AutoSchedule.AutoScheduleResult)(ex)
        SetStatusWithException(TaskStatusEnum.Faulted, ex)
        Return New BooleanResult(ex)
      End Try
    End Function

    Protected Overrides Async Function DoPrepareWorkAsync(params As MyriadTaskParamsBase) As Task(Of BooleanResult)
      Try
        _Params = EnsureParamsValid(Of AutoScheduleMyriadTask.AutoScheduleTaskParams)(params)
        If _Params.ASParams Is Nothing Then Return New BooleanResult(False) With {.FailMessage = My.Resources.TaskResources.NoAutoscheduleParamsObjectText}

        With _Params.ASParams
          .ResolveDateRange()
          .SilentMode = True
          .Progress = Progress
          .FirstHourUtc = New Date(.FirstHourUtc.Year, .FirstHourUtc.Month, .FirstHourUtc.Day, .FirstHourUtc.Hour, 0, 0, DateTimeKind.Utc)
          .LastHourUtc = New Date(.LastHourUtc.Year, .LastHourUtc.Month, .LastHourUtc.Day, .LastHourUtc.Hour, 59, 59, DateTimeKind.Utc)
          If TaskReference = 0 OrElse String.IsNullOrWhiteSpace(Title) Then
            Title = My.Resources.SchedulingResources.SchedulingText
            SubTitle = $"{ToShortDateTimeString(.FirstHourUtc.ToLocalTime)} to {ToShortDateTimeString(.LastHourUtc.ToLocalTime)}"
          End If
        End With

        SetStatus(TaskStatusEnum.Prepared)
        Await Task.CompletedTask
        Return BooleanResult.TrueResult()
      Catch ex As Exception
        Return New BooleanResult(ex)
      End Try
    End Function

  End Class
End Namespace
