' Runs a mass change of media items as a cancellable task that reports its progress.
' DoPrepareWorkAsync stores the typed parameters, checks that a database is present, creates a
' progress tracker and marks the task Prepared. DoTaskWorkAsync then reads those stored parameters
' without a null check, so preparation must come first. It hands them, with the tracker and
' cancellation token, to the database's media mass change and stores the changed-item count as the
' task result.
Imports GaldeLio.Common6
Imports GaldeLio.MyriadDatabaseCore6.Media.MassChange
Imports GaldeLio.MyriadDatabaseCore6.MyriadTasks
Imports GaldeLio.Directory6

''' <summary>
''' Mass Changes Media Elements
''' </summary>
Public Class MassChangeTask
    Inherits MyriadTaskBase

    Public Sub New()
        Title = "Mass Change Media"
        CanBeCancelled = True
    End Sub

    Public Sub New(creator As MyriadUser,
                   database As MyriadDatabase,
                   directory As DirectoryDatabase)
        MyBase.New(creator, database, directory)
        Title = "Mass Change Media"
        CanBeCancelled = True
    End Sub

    Private _params As MassChangeTaskParams

    Public Overrides Property Params As MyriadTaskParamsBase
        Get
            Return _params
        End Get
        Set(value As MyriadTaskParamsBase)
            ' Notification fires only when the stored value is absent or differs from the new one.
            If _params Is Nothing OrElse Not _params.Equals(value) Then
                _params = value
                NotifyPropertyChanged("Params")
            End If
        End Set
    End Property

    Public Class MassChangeTaskParams
        Inherits MyriadTaskParamsBase
        Public StationId As Integer
        Public MassChangeParams As MassChangeMediaParams
    End Class

    Private _PrepareTaskIsSynchronous As Boolean = True

    Public Overrides ReadOnly Property PrepareTaskIsSynchronous As Boolean
        Get
            Return _PrepareTaskIsSynchronous
        End Get
    End Property

    Protected Overrides Sub PopulateMetrics(
        props As Dictionary(Of String, String),
        metrics As Dictionary(Of String, Double))
        ' When either parameter object is missing, no item count metric is added.
        If _params?.MassChangeParams IsNot Nothing Then
            metrics("numberItems") = _params.MassChangeParams.MediaIds.Count
        End If
    End Sub

    Protected Overrides Async Function DoTaskWorkAsync() As Task(Of BooleanResult)

        SetStatus(TaskStatusEnum.Running)

        Try
            ' The station passed to the database is the inner AttributesStationId, not the outer
            ' StationId.
            Dim changedItemCount As Integer

            ' the real work
            changedItemCount = Await MyriadDatabase.Media.MassChangeMediaAsync(_params.MassChangeParams.AttributesStationId, _params.MassChangeParams, True, Progress, CancellationToken)

            TaskResult = New IntegerResult(changedItemCount)

            ' Set status - Task is finished
            SetStatus(TaskStatusEnum.Finished)

            Return BooleanResult.TrueResult
        Catch ex As Exception
            ' TaskResult is still set on failure, to zero with the exception, so readers always
            ' find an IntegerResult.
            TaskResult = New IntegerResult(0, ex)
            SetStatusWithException(TaskStatusEnum.Faulted, ex)
            Return New BooleanResult(False, ex)
        End Try
    End Function

    Protected Overrides Async Function DoPrepareWorkAsync(params As MyriadTaskParamsBase) As Task(Of BooleanResult)
        ' All work below runs synchronously, which matches PrepareTaskIsSynchronous returning
        ' True.
        Await Task.CompletedTask

        Try
            ' If conversion throws, the catch marks the task Faulted and returns the exception as
            ' the failure.
            _params = EnsureParamsValid(Of MassChangeTaskParams)(params)
            If _params.MassChangeParams Is Nothing Then Return New BooleanResult(False) With {.FailMessage = "No MassChange Params object"}
            If MyriadDatabase Is Nothing Then Return New BooleanResult(False) With {.FailMessage = "No Myriad database object"}

            ' Each preparation gets a fresh tracker, which the task run passes to the mass change.
            Progress = New MyriadMediaEngineCore6.ProgressClassTracker()

            SetStatus(TaskStatusEnum.Prepared)

            Return BooleanResult.TrueResult
        Catch ex As Exception
            SetStatus(TaskStatusEnum.Faulted)
            Return New BooleanResult(ex)
        End Try
    End Function

End Class
