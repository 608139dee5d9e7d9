' Task that refreshes one station's log over a range of hours through a LogRefresher.
' DoPrepareWorkAsync checks the RefreshLogTaskParams, snaps the range to whole hours, sets the
' titles and builds the refresher. DoTaskWorkAsync then runs the refresher, so preparation must
' come first or the work step fails as not prepared. The status moves from Prepared to Running and
' then to Finished or Faulted, and TaskResult holds the outcome.
Imports GaldeLio.Common6
Imports System.Threading
Imports GaldeLio.Common
Imports GaldeLio.Directory6
Imports GaldeLio.MyriadDatabaseCore6.Scheduling

Namespace MyriadTasks
Public Class RefreshLogMyriadTask
    Inherits MyriadStationTaskBase

    Public Class RefreshLogTaskParams
        Inherits MyriadTaskParamsBase

        Private _StationId As Integer

        Public Property StationId As Integer
            Get
                Return _StationId
            End Get
            Set(value As Integer)
                ' Raises StationId only when the value actually changes.
                If _StationId.Equals(value) = False Then
                    _StationId = value
                    NotifyPropertyChanged("StationId")
                End If
            End Set
        End Property

        Private _RefreshParams As LogRefreshParams

        Public Property RefreshParams As LogRefreshParams
            Get
                Return _RefreshParams
            End Get
            Set(value As LogRefreshParams)
                ' This setter raises no change notification.
                _RefreshParams = value
            End Set
        End Property

    End Class

    Private _Params As RefreshLogTaskParams
    Public Overrides Property Params As MyriadTaskParamsBase
        Get
            Return _Params
        End Get
        Set(value As MyriadTaskParamsBase)
            ' Setting a value equal to the current one does nothing. Any value that is not a
            ' RefreshLogTaskParams makes DirectCast throw.
            If _Params Is Nothing OrElse _Params.Equals(value) = False Then
                _Params = DirectCast(value, RefreshLogTaskParams)
                NotifyPropertyChanged("Params")
                ' StationId is derived from the params, so it is announced as changed as well.
                NotifyPropertyChanged("StationId")
            End If
        End Set
    End Property

    Public Overrides ReadOnly Property StationId As Integer
        Get
            If _Params IsNot Nothing Then
                Return _Params.StationId
            Else
                ' Returns -1 when no params have been set.
                Return -1
            End If
        End Get
    End Property

    Private _Refresher As LogRefresher

    <Obsolete("Should you be using the overload that takes a database object?", False)>
    Sub New()
        ' This title stays unless preparation replaces it, which happens only when TaskReference
        ' is 0 or the title is blank.
        Title = "Un-scheduling"

        'Ensure this task is NOT cancel-able because bad things can happen if it is taken out halfway
        CanBeCancelled = False

    End Sub

    Public Sub New(creator As MyriadUser, database As MyriadDatabase, directory As DirectoryDatabase)
        MyBase.New(creator, database, directory)

        Title = My.Resources.DatabaseResources.UnSchedulingText

        'Ensure this task is NOT cancel-able because bad things can happen if it is taken out halfway
        CanBeCancelled = False

    End Sub 'New

    Protected Overrides Sub PopulateMetrics(props As Dictionary(Of String, String), metrics As Dictionary(Of String, Double))
        If _Params Is Nothing OrElse _Params.RefreshParams Is Nothing Then Return

        ' Resolves the range first so the subtraction uses resolved dates.
        _Params.RefreshParams.ResolveDateRange()

        Try
            ' For example, 10:00:00 to 12:59:59 gives about 2.9997 hours, which rounds to 3. Any
            ' failure leaves the metric unset.
            metrics("numberHours") = Math.Round((_Params.RefreshParams.LastHourUtc - _Params.RefreshParams.FirstHourUtc).TotalHours, 0)
        Catch
        End Try

    End Sub

    Protected Overrides Sub Dispose(disposing As Boolean)
        ' After disposal, DoTaskWorkAsync reports the task as not prepared.
        _Refresher = Nothing
        MyBase.Dispose(disposing)
    End Sub

    Protected Overrides Async Function DoPrepareWorkAsync(params As MyriadTaskParamsBase) As Task(Of BooleanResult)

        Const debugLevel As DebugMode = DebugMode.Normal

        ___BRDebug.EnterMethod2(debugLevel, "", "DoPrepareWorkAsync", "D:\Developer\Repos\MyriadPlayout6\MyriadDatabaseCore6\MyriadTasks\Tasks\RefreshLogMyriadTask.vb", 99)

        Try
            _Params = EnsureParamsValid(Of RefreshLogTaskParams)(params)

            If _Params.RefreshParams Is Nothing Then
                Return New BooleanResult(False) With {.FailMessage = My.Resources.TaskResources.NoRefreshparamsObjectText}
            End If

            If MyriadDatabase Is Nothing Then
                Return New BooleanResult(False) With {.FailMessage = My.Resources.DatabaseResources.NoMyriaddatabaseObjectText}
            End If

            With _Params.RefreshParams
                .ResolveDateRange()

                ' Passes the first progress action, or Nothing, to the refresh. If Progress is not
                ' a ProgressClass, the catch below turns the error into a failed result.
                .Progress = DirectCast(Progress, ProgressClass).Actions.FirstOrDefault

                'force to hour boundary
                .FirstHourUtc = New Date(.FirstHourUtc.Year, .FirstHourUtc.Month, .FirstHourUtc.Day, .FirstHourUtc.Hour, 0, 0, DateTimeKind.Utc)
                ' Together with the line above, this widens the range to whole hours: 09:37 to
                ' 14:05 becomes 09:00:00 to 14:59:59. Both dates are marked Utc without converting
                ' their values.
                .LastHourUtc = New Date(.LastHourUtc.Year, .LastHourUtc.Month, .LastHourUtc.Day, .LastHourUtc.Hour, 59, 59, DateTimeKind.Utc)

                If TaskReference = 0 OrElse String.IsNullOrWhiteSpace(Title) Then
                    Title = My.Resources.TaskResources.RefreshingLogText
                    ' The subtitle shows the snapped range in local time.
                    SubTitle = String.Format(My.Resources.TaskResources.ValueToValueText, ToShortDateTimeString(.FirstHourUtc.ToLocalTime), ToShortDateTimeString(.LastHourUtc.ToLocalTime))
                End If

            End With

            ' The refresher is bound to this database, station and user. Its presence is what
            ' marks the task as prepared.
            _Refresher = New LogRefresher(MyriadDatabase, _Params.StationId, MyriadUser)

            SetStatus(TaskStatusEnum.Prepared)

            ' Nothing else is awaited here, so the method finishes synchronously.
            Await Task.CompletedTask

            Return BooleanResult.TrueResult

        Catch ex As Exception
            ' Exceptions become a failed result and are not rethrown. Unlike the work step, this
            ' does not set Faulted.
            Return New BooleanResult(ex)
        Finally
            ___BRDebug.ExitMethod2(debugLevel, "", "DoPrepareWorkAsync", "D:\Developer\Repos\MyriadPlayout6\MyriadDatabaseCore6\MyriadTasks\Tasks\RefreshLogMyriadTask.vb", 143)
        End Try

    End Function

    Protected Overrides Async Function DoTaskWorkAsync() As Task(Of BooleanResult)

        Const debugLevel As DebugMode = DebugMode.Normal

        ___BRDebug.EnterMethod2(debugLevel, "", "DoTaskWorkAsync", "D:\Developer\Repos\MyriadPlayout6\MyriadDatabaseCore6\MyriadTasks\Tasks\RefreshLogMyriadTask.vb", 149)

        Try

            If MyriadDatabase Is Nothing Then
                Return New BooleanResult(False) With {.FailMessage = My.Resources.DatabaseResources.NoMyriaddatabaseObjectText}
            End If

            If _Refresher Is Nothing Then
                Return New BooleanResult(False, My.Resources.TaskResources.RefreshlogNotPreparedText)
            End If

            SetStatus(TaskStatusEnum.Running)

            ' Uses the range as it was snapped during preparation and passes the task's
            ' cancellation token through.
            Dim result = Await _Refresher.RefreshLogAsync(_Params.RefreshParams, CancellationToken)

            If result.Result Then
                ' Both branches store the refresher's result in TaskResult before changing the
                ' status.
                TaskResult = result
                SetStatus(TaskStatusEnum.Finished)
                Return DirectCast(TaskResult, BooleanResult)
            Else
                TaskResult = result
                SetStatus(TaskStatusEnum.Faulted)
                Return result
            End If

        Catch ex As Exception
            TaskResult = New BooleanResult(ex)
            ' The exception is kept in TaskResult and also attached to the Faulted status.
            SetStatusWithException(TaskStatusEnum.Faulted, ex)
            Return DirectCast(TaskResult, BooleanResult)
        Finally
            ___BRDebug.ExitMethod2(debugLevel, "", "DoTaskWorkAsync", "D:\Developer\Repos\MyriadPlayout6\MyriadDatabaseCore6\MyriadTasks\Tasks\RefreshLogMyriadTask.vb", 187)
        End Try

    End Function

End Class

End Namespace
