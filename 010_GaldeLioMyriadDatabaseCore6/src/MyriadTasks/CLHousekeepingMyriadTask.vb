' Runs housekeeping by launching an external command-line tool, passing it the database's profile
' and database name, and waiting for that process to exit. DoPrepareWorkAsync stores the
' parameters and refuses to go on when the task manager already holds a task of this type.
' DoTaskWorkAsync builds the command, creates and starts the process, and reports Running,
' Finished or Faulted through the base status methods. The process field is shared by
' DoTaskWorkAsync, the Exited handler and Dispose.
Imports System.Threading
Imports GaldeLio.Common6
Imports GaldeLio.Directory6

Namespace MyriadTasks
  Public Class CLHousekeepingMyriadTask
    Inherits MyriadTaskBase

    Private _Params As EmptyMyriadTaskParams

    Public Overrides Property Params As MyriadTaskParamsBase
      Get
        Return _Params
      End Get
      Set(value As MyriadTaskParamsBase)
        ' The property only changes, and only raises a change notification, when no params are
        ' stored yet or the new value is not equal to the stored one.
        If _Params Is Nothing OrElse _Params.Equals(value) = False Then
          _Params = value
          NotifyPropertyChanged(NameOf(Params))
        End If
      End Set
    End Property

    <Obsolete("Should you be using the overload that takes a database object?")> Public Sub New()
      MyBase.New

      Title = "Housekeeping"
      CanBeCancelled = False
    End Sub

    Public Sub New(creator As MyriadUser, database As MyriadDatabase, directory As DirectoryDatabase)
      MyBase.New(creator, database, directory)

      Title = My.Resources.TaskResources.HousekeepingTaskNameText

      CanBeCancelled = False
    End Sub

    Public Property IsRetryable As Boolean

        Private WithEvents _Process As System.Diagnostics.Process

        ''' <summary>
        ''' Marks the task Finished when the tool exits, whatever its exit code.
        ''' </summary>
        Private Sub _Process_Exited(sender As Object, e As EventArgs) Handles _Process.Exited
            SetStatus(TaskStatusEnum.Finished)
        End Sub

        Private Sub _Process_OutputDataReceived(sender As Object, e As System.Diagnostics.DataReceivedEventArgs) Handles _Process.OutputDataReceived

        End Sub

        Private Sub _Process_ErrorDataReceived(sender As Object, e As System.Diagnostics.DataReceivedEventArgs) Handles _Process.ErrorDataReceived

        End Sub

        ''' <summary>
        ''' Clearing the WithEvents field first also detaches its event handlers, so a late Exited
        ''' event cannot change status during disposal. The process itself is disposed only on the
        ''' explicit disposing path.
        ''' </summary>
        Protected Overrides Sub Dispose(disposing As Boolean)
            Dim process = _Process
            _Process = Nothing
            If disposing Then process?.Dispose()
            MyBase.Dispose(disposing)
        End Sub

        Protected Overrides Async Function DoTaskWorkAsync() As Task(Of BooleanResult)
            Try
                'call out to a console version of the tool to do this.
                Dim invokeCommand = "/Action=RunHousekeeping"

                ' Each switch is appended to the running command string, so the result holds the
                ' action, then profile, then database.
                invokeCommand = AddStringSection2(invokeCommand, "/Profile", MyriadDatabase.FileLocations.ProfileName)
                invokeCommand = AddStringSection2(invokeCommand, "/Database", MyriadDatabase.DatabaseName)

                Console.WriteLine(String.Format(My.Resources.TaskResources.ValueRunningCommandlineWithParamsColon1Text, ToFixedFormat(DateTime.Now, DateFormatEnum.dfYYYYMMDDHHMMSS), invokeCommand))

                Dim executeResult = DbCoreShared.CreateProcessForCommandLineTool(invokeCommand, TaskReference, Title)

                ' A non-empty failure or exception message stops the task before anything starts,
                ' faulting it with the captured exception.
                If executeResult?.FailOrExceptionMessage > "" Then
                    Console.WriteLine(executeResult?.FailOrExceptionMessage)
                    SetStatusWithException(TaskStatusEnum.Faulted, executeResult.Exception)
                    Return New BooleanResult(False, executeResult.Exception)
                End If

                SetStatus(TaskStatusEnum.Running)
                SetProgress(0)

                _Process = executeResult.Result

                Try
                    _Process.Start()
                    ' If the cancellation token fires before the tool exits, the wait throws, and
                    ' the catch below faults the task.
                    Await _Process.WaitForExitAsync(CancellationToken)

                    Return BooleanResult.TrueResult()

                Catch ex As Exception
                    ' The failure result is kept in TaskResult and that same object is returned,
                    ' so callers and the stored result agree.
                    TaskResult = New BooleanResult(False, ex)

                    SetStatusWithException(TaskStatusEnum.Faulted, ex)

                    Return TaskResult
                End Try

            Catch ex As Exception
                TaskResult = New BooleanResult(ex)

                SetStatusWithException(TaskStatusEnum.Faulted, ex)

                Return New BooleanResult(ex)
            End Try
        End Function

        Protected Overrides Async Function DoPrepareWorkAsync(params As MyriadTaskParamsBase) As Task(Of BooleanResult)
            Try
                ' The incoming params are checked and converted to the empty params type before
                ' anything else.
                _Params = EnsureParamsValid(Of EmptyMyriadTaskParams)(params)

                'if any other task of tis kind is present, we will cancel them. This task is unique. It can only be run once at a time.
                ' NOTE: Possibly this should be the case for any task that runs on the main database, but in reality - the only long-term task running on this database with enough clout to interfere with the others is the housekeeping task.

                If TaskManager IsNot Nothing Then
                    Dim foundTasks = TaskManager.GetAllTasksOfType(Of CLHousekeepingMyriadTask)()

                    If foundTasks IsNot Nothing AndAlso foundTasks.Count > 0 Then
                        ' When another housekeeping task exists, this task cancels itself and is
                        ' flagged retryable, and preparation returns a failure with the
                        ' in-progress message.
                        Dim cancelRes = Await CancelTaskAsync()
                        IsRetryable = True
                        Return New BooleanResult(False, Global.GaldeLio.MyriadDatabaseCore6.My.Resources.GeneralResources.HousekeepingAlreadyInProgressText)
                    End If
                End If

                SetStatus(TaskStatusEnum.Prepared)

                ' Gives the async method an await when no awaited call runs on this path.
                Await Task.CompletedTask

                Return BooleanResult.TrueResult()

            Catch ex As Exception
                Return New BooleanResult(ex)
            End Try
        End Function

    End Class

End Namespace
