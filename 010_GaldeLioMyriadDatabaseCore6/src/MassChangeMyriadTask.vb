' Runs a bulk media change as a cancellable task. Preparation stores and checks the parameters and
' database, creates a progress tracker and marks the task Prepared. The work step then runs the
' change against the database and stores the changed-item count as the task result. Work depends
' on the params and Progress that preparation sets, so preparation must come first. The status
' moves Prepared, Running, then Finished or Faulted.
Imports GaldeLio.Common6
Imports GaldeLio.MyriadDatabaseCore6.Media.MassChange
Imports GaldeLio.MyriadDatabaseCore6.MyriadTasks.MyriadTaskBase
Imports GaldeLio.MyriadMediaEngineCore6

Public Class MassChangeMyriadTask
    Inherits MyriadTasks.MyriadTaskBase

    ''' <summary>
    ''' Uses a fixed English title instead of the resource text used by the other constructor.
    ''' </summary>
    <Obsolete("Should you be using the overload that takes a database object?")>
    Public Sub New()

        Me.Title = "Mass Change Media"
        Me.CanBeCancelled = True

    End Sub


    Public Sub New(creator As MyriadUser, database As MyriadDatabase, directory As Directory6.DirectoryDatabase)

        MyBase.New(creator, database, directory)

        Me.Title = My.Resources.DatabaseResources.MassChangeMediaText

        Me.CanBeCancelled = True

    End Sub

    Private _params As MassChangeTaskParams

    Public Overrides Property Params As MyriadTasks.MyriadTaskParamsBase
        Get

            Return Me._params

        End Get
        Set(value As MyriadTasks.MyriadTaskParamsBase)
            ' Replaces the params and raises the change notice only when the value differs. CType
            ' throws if the value is another params type.
            If Me._params Is Nothing OrElse Not Me._params.Equals(value) Then

                Me._params = CType(value, MassChangeTaskParams)

                Me.NotifyPropertyChanged("Params")

            End If

        End Set
    End Property

    Protected Overrides Sub PopulateMetrics(props As Dictionary(Of String, String), metrics As Dictionary(Of String, Double))
        ' Skips the metric when nothing is prepared. For example, 250 media ids give numberItems =
        ' 250.
        If Me._params?.MassChangeParams IsNot Nothing Then
            metrics("numberItems") = Me._params.MassChangeParams.MediaIds.Count
        End If
    End Sub

    Public Class MassChangeTaskParams
        Inherits MyriadTasks.MyriadTaskParamsBase

        Public StationId As Integer

        Public MassChangeParams As Media.MassChange.MassChangeMediaParams

    End Class

    Protected Overrides Async Function DoTaskWorkAsync() As Task(Of BooleanResult)

        Dim returnValue As BooleanResult

        ___BRDebug.EnterMethod2(DebugMode.Verbose, "", "DoTaskWorkAsync", "D:\Developer\Repos\MyriadPlayout6\MyriadDatabaseCore6\MyriadTasks\Tasks\MassChangeMyriadTask.vb", 55)

        Me.SetStatus(TaskStatusEnum.Running)

        Try

            ' The station id comes from the inner change params, not from the task's StationId
            ' field. The integer result is the count stored as TaskResult.
            Dim result = Await Me.MyriadDatabase.Media.MassChangeMediaAsync(Me._params.MassChangeParams.AttributesStationId, Me._params.MassChangeParams, True, Me.Progress, Me.CancellationToken)

            Me.TaskResult = New IntegerResult(result)

            returnValue = BooleanResult.TrueResult()

            Me.SetStatus(TaskStatusEnum.Finished)

        Catch ex As Exception

            ' On failure the task records a zero count with the exception and returns False
            ' instead of rethrowing, so callers must check the result.
            Me.TaskResult = New IntegerResult(0, ex)

            Me.SetStatusWithException(TaskStatusEnum.Faulted, ex)

            returnValue = New BooleanResult(False, ex)

        Finally

            ___BRDebug.ExitMethod2(DebugMode.Verbose, "", "DoTaskWorkAsync", "D:\Developer\Repos\MyriadPlayout6\MyriadDatabaseCore6\MyriadTasks\Tasks\MassChangeMyriadTask.vb", 75)

        End Try

        Return returnValue

    End Function

    Protected Overrides Async Function DoPrepareWorkAsync(taskParams As MyriadTasks.MyriadTaskParamsBase) As Task(Of BooleanResult)

        ___BRDebug.EnterMethod2(DebugMode.Verbose, "", "DoPrepareWorkAsync", "D:\Developer\Repos\MyriadPlayout6\MyriadDatabaseCore6\MyriadTasks\Tasks\MassChangeMyriadTask.vb", 84)

        ' Keeps the method async although it does no real awaiting.
        Await Task.CompletedTask

        Try

            Me._params = Me.EnsureParamsValid(Of MassChangeTaskParams)(taskParams)

            ' These checks return a failure without changing status. Faulted is only set when an
            ' exception is caught.
            If Me._params.MassChangeParams Is Nothing Then
                Return New BooleanResult(False) With {
                    .FailMessage = My.Resources.TaskResources.NoMasschangeParamsObjectText
                }
            End If

            If Me.MyriadDatabase Is Nothing Then
                Return New BooleanResult(False) With {
                    .FailMessage = My.Resources.DatabaseResources.NoMyriaddatabaseObjectText
                }
            End If


            ' Each preparation gets a fresh tracker, which the work step passes to the database
            ' call.
            Me.Progress = New MyriadMediaEngineCore6.ProgressClassTracker
            Me.SetStatus(TaskStatusEnum.Prepared)

            Return BooleanResult.TrueResult()

        Catch ex As Exception

            Me.SetStatus(TaskStatusEnum.Faulted)
            Return New BooleanResult(ex)

        Finally

            ___BRDebug.ExitMethod2(DebugMode.Verbose, "", "DoPrepareWorkAsync", "D:\Developer\Repos\MyriadPlayout6\MyriadDatabaseCore6\MyriadTasks\Tasks\MassChangeMyriadTask.vb", 110)

        End Try

    End Function

End Class
