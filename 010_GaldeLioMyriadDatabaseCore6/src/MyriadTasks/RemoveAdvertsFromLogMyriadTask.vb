' Removes adverts from one station's shared playout log over a range of hours.
' UnScheduleTaskParams carries the station id, the removal options and a reason.
' DoPrepareWorkAsync validates them, widens the range to whole hours, copies the user and reason
' into the removal options, and fetches the station's shared log into _SharedLog. DoTaskWorkAsync
' then runs the removal on that log and keeps its outcome as the task result, so preparation must
' succeed first. PopulateMetrics reports the span in hours.
Imports GaldeLio.Common6
Imports GaldeLio.MyriadCore6

Namespace MyriadTasks
Public Class RemoveAdvertsFromLogMyriadTask
    Inherits MyriadStationTaskBase

    Public Overrides Property Params As MyriadTaskParamsBase
        Get
            Return _Params
        End Get
        Set(value As MyriadTaskParamsBase)
            ' DirectCast throws when the value is not an UnScheduleTaskParams. StationId is
            ' notified too because it is read from these params.
            If _Params Is Nothing OrElse Not _Params.Equals(value) Then
                _Params = DirectCast(value, UnScheduleTaskParams)
                NotifyPropertyChanged(NameOf(Params))
                NotifyPropertyChanged(NameOf(StationId))
            End If
        End Set
    End Property
    Private _Params As UnScheduleTaskParams

    ''' <summary>
    ''' Returns -1 while no params have been set.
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

    <Obsolete("Should you be using the overload that takes a database object?")>
    Public Sub New()
        Title = "Removing Adverts"
        CanBeCancelled = False
    End Sub

    Sub New(creator As MyriadUser, database As MyriadDatabase, directory As Directory6.DirectoryDatabase)
        MyBase.New(creator, database, directory)

        Title = My.Resources.DatabaseResources.RemovingAdvertsText
        CanBeCancelled = False
    End Sub

    Protected Overrides Sub PopulateMetrics(props As Dictionary(Of String, String), metrics As Dictionary(Of String, Double))
        ' The range is resolved here as well as in preparation, since metrics may be gathered
        ' before preparation runs.
        If _Params IsNot Nothing AndAlso _Params.RemoveParams IsNot Nothing Then
            _Params?.RemoveParams.ResolveDateRange()
            Try
                ' For example, 08:00:00 to 10:59:59 is about 2.9997 hours, which rounds to 3. Any
                ' error is swallowed, so the metric is left out.
                metrics("numberHours") = Math.Round((_Params.RemoveParams.LastHourUtc - _Params.RemoveParams.FirstHourUtc).TotalHours, 0)
            Catch ex As Exception

            End Try
        End If
    End Sub

    Class UnScheduleTaskParams
        Inherits MyriadTaskParamsBase

        Public Property StationId As Integer
            Get
                Return _StationId
            End Get
            Set(value As Integer)
                ' Raises the change notification only when the value actually differs.
                If Not _StationId.Equals(value) Then
                    _StationId = value
                    NotifyPropertyChanged(NameOf(StationId))
                End If
            End Set
        End Property
        Private _StationId As Integer

        Public Property RemoveParams As MyriadLog.RemoveAdvertsParams
        Public Property Reason As MyriadCore6.ScheduleReasonEnum
    End Class

    ''' <summary>
    ''' Set by DoPrepareWorkAsync and read by DoTaskWorkAsync; it stays Nothing until preparation
    ''' finds the station.
    ''' </summary>
    Private _SharedLog As MyriadLog
    Protected Overrides Async Function DoPrepareWorkAsync(params As MyriadTaskParamsBase) As Task(Of BooleanResult)
        Try
            _Params = EnsureParamsValid(Of UnScheduleTaskParams)(params)
            If _Params.RemoveParams Is Nothing Then
                Return New BooleanResult(False) With {.FailMessage = My.Resources.TaskResources.NoRemoveParamsObjectText}
            End If

            If Me.MyriadDatabase Is Nothing Then
                Return New BooleanResult(False) With {.FailMessage = My.Resources.DatabaseResources.NoMyriaddatabaseObjectText}
            End If

            With _Params
                With .RemoveParams
                    ' Resolved before the truncation below, so the hour rounding applies to the
                    ' final range.
                    .ResolveDateRange()
                    .CurrentUser = MyriadUser
                    .Reason = _Params.Reason
                    ' Both ends are snapped to whole hours and marked as UTC. A first hour of
                    ' 08:37 becomes 08:00:00 and a last hour of 10:12 becomes 10:59:59, so the end
                    ' hour is fully included.
                    .FirstHourUtc = New Date(.FirstHourUtc.Year, .FirstHourUtc.Month, .FirstHourUtc.Day, .FirstHourUtc.Hour, 0, 0, DateTimeKind.Utc)
                    .LastHourUtc = New Date(.LastHourUtc.Year, .LastHourUtc.Month, .LastHourUtc.Day, .LastHourUtc.Hour, 59, 59, DateTimeKind.Utc)

                    ' The title and local-time subtitle are only filled in when the task has no
                    ' reference or no title yet.
                    If TaskReference = 0 OrElse String.IsNullOrWhiteSpace(Title) Then
                        Title = My.Resources.DatabaseResources.RemovingAdvertsText
                        SubTitle = String.Format(My.Resources.TaskResources.ValueToValueText, .FirstHourUtc.ToLocalTime.ToShortDateTimeString, .LastHourUtc.ToLocalTime.ToShortDateTimeString)
                    End If
                End With

                _SharedLog = Me.MyriadDatabase.GetSharedPlayoutLog(.StationId, True)
                If _SharedLog Is Nothing Then
                    ' The failure is stored as the task result as well as returned.
                    TaskResult = New BooleanResult(False) With {.FailMessage = My.Resources.TaskResources.StationCouldNotBeFoundInDatabaseText}
                    Return CType(TaskResult, BooleanResult)
                End If
            End With

            SetStatus(TaskStatusEnum.Prepared)

            ' Awaits a completed task because nothing here is truly asynchronous.
            Await Task.CompletedTask

            Return BooleanResult.TrueResult
        Catch ex As Exception
            Return New BooleanResult(ex)
        End Try
    End Function

    Protected Overrides Async Function DoTaskWorkAsync() As Task(Of BooleanResult)
        Try
            If MyriadDatabase Is Nothing Then
                Return New BooleanResult(False) With {.FailMessage = My.Resources.DatabaseResources.NoMyriaddatabaseObjectText}
            End If

            ' _SharedLog is Nothing when preparation has not run or did not find the station.
            If _SharedLog Is Nothing Then
                Return New BooleanResult(False, My.Resources.TaskResources.RemoveadvertsNotPreparedText)
            End If

            SetStatus(TaskStatusEnum.Running)
            ' Progress goes to the first progress action, or Nothing if there is none.
            Dim lResult = Await _SharedLog.RemoveAdvertsAsync(_Params.RemoveParams, Me.Progress.Actions.FirstOrDefault, True)
            If lResult.Success Then
                TaskResult = New ObjectResult(Of MyriadLog.RemoveAdvertsResult)(lResult)
                SetStatus(TaskStatusEnum.Finished)
                Return BooleanResult.TrueResult
            Else
                ' The removal result is stored on failure too, so callers can inspect what went
                ' wrong.
                TaskResult = New ObjectResult(Of MyriadLog.RemoveAdvertsResult)(lResult)
                SetStatus(TaskStatusEnum.Faulted)
                Return New BooleanResult(False)
            End If
        Catch ex As Exception
            ' The exception is wrapped in the same result type, so callers always find an
            ' ObjectResult here.
            TaskResult = New ObjectResult(Of MyriadLog.RemoveAdvertsResult)(ex)
            SetStatusWithException(TaskStatusEnum.Faulted, ex)
            Return New BooleanResult(ex)
        End Try
    End Function
End Class
End Namespace
