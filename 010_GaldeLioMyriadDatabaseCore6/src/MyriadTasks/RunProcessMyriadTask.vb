' Launches an external program, script or document through the shell, optionally waits for it to
' exit, and records the exit code as the task result. DoPrepareWorkAsync validates the incoming
' parameters, stores them and marks the task Prepared. DoTaskWorkAsync then reads those stored
' params, so preparation must run first. Errors in either step come back as failed BooleanResults
' instead of being thrown.
Imports System.Threading
Imports GaldeLio.Common6
Imports GaldeLio.MyriadPublicData.Core
Imports GaldeLio.Common6.UI

Namespace MyriadTasks
    Public Class RunProcessMyriadTask
        Inherits MyriadTaskBase

#Region "Params"
        Public Class RunProcessMyriadTaskParams
            Inherits MyriadTaskParamsBase

            Private _Path As String
            Public Property Path As String
                Get
                    Return _Path
                End Get
                Set(ByVal Value As String)
                    If _Path Is Nothing OrElse _Path.Equals(Value) = False Then
                        _Path = Value
                        NotifyPropertyChanged(NameOf(Path))
                    End If
                End Set
            End Property

            Private _Arguments As String
            Public Property Arguments As String
                Get
                    Return _Arguments
                End Get
                Set(ByVal Value As String)
                    If _Arguments Is Nothing OrElse _Arguments.Equals(Value) = False Then
                        _Arguments = Value
                        NotifyPropertyChanged(NameOf(Arguments))
                    End If
                End Set
            End Property

            Private _WaitForCompletion As Boolean
            Public Property WaitForCompletion As Boolean
                Get
                    Return _WaitForCompletion
                End Get
                Set
                    If _WaitForCompletion.Equals(Value) = False Then
                        _WaitForCompletion = Value
                        NotifyPropertyChanged(NameOf(WaitForCompletion))
                    End If
                End Set
            End Property

        End Class

#End Region

#Region " Constructors "

        Public Sub New(creator As MyriadUser, database As MyriadDatabase, directory As Directory6.DirectoryDatabase)
            MyBase.New(creator, database, directory)
            Me.Title = My.Resources.TaskResources.RunScriptOrProgramTaskNameText
            ' The task is marked non-cancellable, yet the wait on the process in DoTaskWorkAsync
            ' still observes CancellationToken.
            Me.CanBeCancelled = False
        End Sub

#End Region

#Region "Task Implementation"

        Private _params As RunProcessMyriadTaskParams
        Public Overrides Property Params As MyriadTaskParamsBase
            Get
                Return _params
            End Get
            Set
                If _params Is Nothing OrElse _params.Equals(Value) = False Then
                    ' DirectCast throws InvalidCastException if params of another task type are
                    ' assigned, so the field only ever holds this task's params type.
                    _params = DirectCast(Value, RunProcessMyriadTaskParams)
                    NotifyPropertyChanged(NameOf(Params))
                End If
            End Set
        End Property

#End Region

#Region "Actions"

        Protected Overrides Async Function DoPrepareWorkAsync(taskParams As MyriadTaskParamsBase) As Task(Of Common6.BooleanResult)
            Try
                ' Whatever EnsureParamsValid returns replaces the stored params. If it throws, the
                ' catch turns the exception into a failed result and the status never reaches
                ' Prepared.
                Me._params = EnsureParamsValid(Of RunProcessMyriadTaskParams)(taskParams)

                Me.SetStatus(TaskStatusEnum.Prepared)

                ' Nothing here is asynchronous; this await only satisfies the Async signature.
                Await Task.CompletedTask

                Return BooleanResult.TrueResult
            Catch ex As Exception
                Return New BooleanResult(ex)
            End Try
        End Function

        Protected Overrides Async Function DoTaskWorkAsync() As Task(Of BooleanResult)
            Try
                Me.SetStatus(TaskStatusEnum.Running)

                Me.SetProgress(0)

                ' Shell execute is turned on explicitly, so Path may be a script or document
                ' opened by its associated program. A Nothing Arguments value is passed as "".
                ' Disposing only releases the Process handle; it does not stop the process.
                Using runningProcess As Process = Process.Start(New ProcessStartInfo(_params.Path, If(_params.Arguments, "")) With {.UseShellExecute = True})
                    ' When waiting, a cancelled token makes WaitForExitAsync throw, and the catch
                    ' records the task as Faulted; the started process itself keeps running.
                    If Me._params.WaitForCompletion Then
                        Await runningProcess.WaitForExitAsync(Me.CancellationToken)

                        Me.TaskResult = New IntegerResult(runningProcess.ExitCode)
                    Else
                        ' Without waiting, the result is always 0, whatever exit code the process
                        ' later has.
                        Me.TaskResult = New IntegerResult(0)
                    End If
                End Using

                ' Reached only after the start, and any wait, succeeded and the Process handle has
                ' been disposed.
                Me.SetStatus(TaskStatusEnum.Finished)

                Return BooleanResult.TrueResult
            Catch ex As Exception
                ' TaskResult, the status and the return value all carry the same exception, so
                ' both callers and status watchers see the failure.
                Me.TaskResult = New BooleanResult(ex)
                Me.SetStatusWithException(TaskStatusEnum.Faulted, ex)
                Return New BooleanResult(ex)
            End Try
        End Function

#End Region

    End Class
End Namespace
