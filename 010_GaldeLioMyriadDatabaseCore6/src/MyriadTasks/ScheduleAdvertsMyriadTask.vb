' A station task that, for one station and a span of whole hours, either schedules adverts or
' imports advert logs into the shared playout log. DoPrepareWorkAsync validates the params, snaps
' the date range to hour boundaries, loads the station's shared log and picks the work mode from
' the station settings, building an AdvertScheduler only for scheduling. DoTaskWorkAsync then runs
' the chosen mode, keeping the detailed outcome in TaskResult and setting the task status.
' Preparation must run first, because the mode, scheduler and shared log are set only there.
Imports GaldeLio.Common6

Namespace MyriadTasks

  Public Class ScheduleAdvertsMyriadTask
    Inherits MyriadStationTaskBase

#Region "Params"
    Public Class ScheduleAdvertsTaskParams
      Inherits MyriadTaskParamsWithDatesBase
      Private _StationId As Integer
      Private _CreateLogFiles As Boolean = True
      Private _MergeIntoScheduledLog As Boolean = True
      Private _Reason As MyriadCore6.ScheduleReasonEnum

      Public Sub New()
        MyBase.New()
      End Sub

      Property StationId As Integer
        Get
          Return _StationId
        End Get
        Set(value As Integer)
          If Not _StationId.Equals(value) Then
            _StationId = value
            NotifyPropertyChanged()
          End If
        End Set
      End Property

      Property CreateLogFiles As Boolean
        Get
          Return _CreateLogFiles
        End Get
        Set(value As Boolean)
          If Not _CreateLogFiles.Equals(value) Then
            _CreateLogFiles = value
            NotifyPropertyChanged()
          End If
        End Set
      End Property

      Public Property MergeIntoScheduledLog As Boolean
        Get
          Return _MergeIntoScheduledLog
        End Get
        Set(value As Boolean)
          If Not _MergeIntoScheduledLog.Equals(value) Then
            _MergeIntoScheduledLog = value
            NotifyPropertyChanged()
          End If
        End Set
      End Property

      ''' <summary>
      ''' In schedule mode this reason is passed to AdvertScheduleParams; the import path always
      ''' uses AdvertLogImport instead.
      ''' </summary>
      Public Property Reason As MyriadCore6.ScheduleReasonEnum
        Get
          Return Me._Reason
        End Get
        Set(value As MyriadCore6.ScheduleReasonEnum)
          Me._Reason = value
        End Set
      End Property

    End Class
#End Region

    Private _Params As ScheduleAdvertsTaskParams

    Private Enum WorkModeEnum
      ScheduleAdverts
      ImportAdverts
    End Enum

    ''' <summary>
    ''' Defaults to ScheduleAdverts, the first member, until preparation sets it; with no scheduler
    ''' built, work then returns the not-prepared failure.
    ''' </summary>
    Private _WorkMode As WorkModeEnum

    Private _SharedLog As MyriadLog
    Private _AdvertScheduler As Adverts.AdvertScheduler

    Public Overrides Property Params As MyriadTaskParamsBase
      Get
        Return Me._Params
      End Get
      Set(value As MyriadTaskParamsBase)
        ' CType throws if a different params type is assigned, so only ScheduleAdvertsTaskParams
        ' (or Nothing) can be stored.
        If Me._Params Is Nothing OrElse Not Me._Params.Equals(value) Then
          Me._Params = CType(value, ScheduleAdvertsTaskParams)
          NotifyPropertyChanged(NameOf(Params))
          ' StationId is read through _Params, so replacing the params also changes it.
          NotifyPropertyChanged(NameOf(StationId)) 'Parrot the value
        End If
      End Set
    End Property

    Public Overrides ReadOnly Property StationId As Integer
      Get
        If _Params IsNot Nothing Then
          Return _Params.StationId
        Else
          ' -1 stands for "no params yet".
          Return -1
        End If
      End Get
    End Property

    <Obsolete("Should you be using the overload that takes a database object?")>
    Public Sub New()
      MyBase.New()

      Title = "Scheduling Adverts"
      CanBeCancelled = True
    End Sub

    Sub New(creator As MyriadUser, database As MyriadDatabase, directory As Directory6.DirectoryDatabase)
      MyBase.New(creator, database, directory)

      Me.Title = MyriadMediaEngineCore6.My.Resources.ItemTypeResources.SchedulingAdvertsText
      Me.CanBeCancelled = True
    End Sub

    Protected Overrides Sub PopulateMetrics(props As Dictionary(Of String, String), metrics As Dictionary(Of String, Double))
      If _Params IsNot Nothing Then
        Try
          ' After preparation the range runs from hh:00:00 to hh:59:59, so 10:00:00 to 12:59:59
          ' gives 2.9997 hours, rounded to 3, the inclusive hour count; any exception leaves the
          ' metric unset.
          metrics("numberHours") = Math.Round((_Params.LastHourUtc - _Params.FirstHourUtc).TotalHours, 0)
        Catch ex As Exception

        End Try
      End If
    End Sub

    Protected Overrides Async Function DoPrepareWorkAsync(params As MyriadTaskParamsBase) As Task(Of BooleanResult)
      Try
        ' A Nothing result from EnsureParamsValid is handled below as a faulted task.
        Me._Params = EnsureParamsValid(Of ScheduleAdvertsTaskParams)(params)

        If Me._Params Is Nothing Then
          TaskResult = New BooleanResult(False) With {.FailMessage = My.Resources.TaskResources.NoScheduleadvertsParamsObjectText}
          SetStatus(TaskStatusEnum.Faulted)
          Return TaskResult
        End If

        If MyriadDatabase Is Nothing Then
          TaskResult = New BooleanResult(False) With {.FailMessage = My.Resources.DatabaseResources.NoMyriaddatabaseObjectText}
          SetStatus(TaskStatusEnum.Faulted)
          Return TaskResult
        End If

        With Me._Params
          .ResolveDateRange()
          ' Truncates to the start of the hour, e.g. 10:25 becomes 10:00:00, and marks the value
          ' as UTC.
          .FirstHourUtc = New Date(.FirstHourUtc.Year, .FirstHourUtc.Month, .FirstHourUtc.Day, .FirstHourUtc.Hour, 0, 0, DateTimeKind.Utc)
          ' Extends to the end of the hour, e.g. 12:40 becomes 12:59:59, so the last hour is fully
          ' covered.
          .LastHourUtc = New Date(.LastHourUtc.Year, .LastHourUtc.Month, .LastHourUtc.Day, .LastHourUtc.Hour, 59, 59, DateTimeKind.Utc)

          Me._SharedLog = MyriadDatabase.GetSharedPlayoutLog(.StationId, True)

          If Me._SharedLog Is Nothing Then
            TaskResult = New BooleanResult(False) With {.FailMessage = My.Resources.TaskResources.StationCouldNotBeFoundInDatabaseText}
            ' A missing station yields a failed result before any work mode is chosen.
            Return TaskResult
          Else
            Dim advertScheduleParams As New Adverts.AdvertScheduleParams(.FirstHourUtc, .LastHourUtc, .StationId, .Reason)

            ' Title and subtitle are only overwritten when the task has no reference or no title
            ' yet, so existing text is kept.
            If TaskReference = 0 OrElse String.IsNullOrWhiteSpace(Title) Then
              Me.Title = MyriadMediaEngineCore6.My.Resources.ItemTypeResources.SchedulingAdvertsText
              Me.SubTitle = String.Format(My.Resources.TaskResources.ValueToValueText, advertScheduleParams.FirstHourToScheduleLocal.ToShortDateTimeString, advertScheduleParams.LastHourToScheduleLocal.ToShortDateTimeString)
            End If

            'Do the correct thing
            If Me._SharedLog.StationSettings.Scheduling.ScheduleAdverts Then
              ' Scheduling takes priority: if both scheduling and import are enabled, only
              ' scheduling runs.
              Me._WorkMode = WorkModeEnum.ScheduleAdverts
              Me._AdvertScheduler = New Adverts.AdvertScheduler(Me.MyriadDatabase, advertScheduleParams) With {.Progress = Me.Progress}
            ElseIf Me._SharedLog.StationSettings.AdvertLogs.IsImportEnabled Then
              ' No scheduler is created here; import work uses the shared log loaded above.
              Me._WorkMode = WorkModeEnum.ImportAdverts

              If TaskReference = 0 OrElse String.IsNullOrWhiteSpace(Title) Then
                Me.Title = My.Resources.TaskResources.ImportingAdvertsLogsText
              End If
            Else
              TaskResult = New BooleanResult(False) With {.FailMessage = My.Resources.TaskResources.SchedulingAdvertsImportingLogsAreBothDisabledInThisStationText}
              SetStatus(TaskStatusEnum.Faulted)
              Return TaskResult
            End If
          End If
        End With

        SetStatus(TaskStatusEnum.Prepared)

        ' Keeps the method asynchronous though nothing in it awaits real work.
        Await Task.CompletedTask

        Return BooleanResult.TrueResult
      Catch ex As Exception
        ' Exceptions become a failed result; the status is not changed on this path.
        Return New BooleanResult(ex)
      End Try

    End Function

    Protected Overrides Async Function DoTaskWorkAsync() As Task(Of BooleanResult)
      Try
        If Me.MyriadDatabase Is Nothing Then
          Return New BooleanResult(False) With {.FailMessage = My.Resources.DatabaseResources.NoMyriaddatabaseObjectText}
        End If

        ' Case Else covers ImportAdverts.
        Select Case _WorkMode
          Case WorkModeEnum.ScheduleAdverts
            If Me._AdvertScheduler Is Nothing Then
              Return New BooleanResult(False, My.Resources.TaskResources.ScheduleadvertsNotPreparedText)
            End If

            SetStatus(TaskStatusEnum.Running)

            ' The task's cancellation token is passed so a cancel can stop scheduling.
            Dim asResult As BooleanResult = Await Me._AdvertScheduler.ScheduleAdvertsAsync(CancellationToken)

            ' A Nothing result makes this condition Nothing, which If treats as False, so it falls
            ' to the faulted branch.
            If asResult?.Result Then
              TaskResult = asResult
              SetStatus(TaskStatusEnum.Finished)
              Return BooleanResult.TrueResult
            Else
              ' The scheduler's result is wrapped so its failure details stay available in
              ' TaskResult.
              TaskResult = New BooleanResult(asResult)

              SetStatus(TaskStatusEnum.Faulted)
              Return TaskResult
            End If
          Case Else
            If Me._SharedLog Is Nothing Then
              Return New BooleanResult(False, My.Resources.TaskResources.ScheduleadvertsNotPreparedText)
            End If

            SetStatus(TaskStatusEnum.Running)

            ' Merges over the prepared hour range as the task's user, always with the
            ' AdvertLogImport reason whatever _Params.Reason holds.
            Dim m As New MyriadLog.MergeAdvertLogsParams(Me._Params.FirstHourUtc, Me._Params.LastHourUtc, True, Me.MyriadUser, MyriadCore6.ScheduleReasonEnum.AdvertLogImport)
            ' Breaks already in the log are kept rather than replaced by imported ones.
            m.OverWriteExistingBreaks = False

            Dim c As MyriadLog.MergeAdvertLogResult = Await Me._SharedLog.MergeAdvertLogAsync(m, MyriadLog.ImportLogReportingEnum.ProgressActionOnly, Me.Progress)

            ' Both branches store the full merge result in TaskResult; the return value only
            ' reports success or failure.
            If c.Success Then
              TaskResult = New ObjectResult(Of MyriadLog.MergeAdvertLogResult)(c)
              SetStatus(TaskStatusEnum.Finished)
              Return BooleanResult.TrueResult
            Else
              TaskResult = New ObjectResult(Of MyriadLog.MergeAdvertLogResult)(c)

              SetStatus(TaskStatusEnum.Faulted)
              Return BooleanResult.FalseResult
            End If
        End Select

      Catch ex As Exception
        ' The exception is recorded in TaskResult and in the faulted status, as well as returned.
        TaskResult = New BooleanResult(ex)
        SetStatusWithException(TaskStatusEnum.Faulted, ex)
        Return New BooleanResult(ex)
      End Try
    End Function

  End Class
End Namespace
