' Implements a sample task that fakes a preparation phase and a work phase by stepping progress
' with short cancellable delays. Preparation validates and stores the params, and the work phase
' reads them for an optional UTC start time. A manual reset event is reset while either phase runs
' and set in its Finally block, so cancellation waits for the running phase to stop before marking
' the task cancelled.
Imports System.Threading
Imports GaldeLio.Common6

Namespace MyriadTasks

  Public Class ExampleMyriadTask
    Inherits MyriadTaskBase

#Region "Types"

    Public Class ExampleTasksParams
      Inherits MyriadTaskParamsBase


      ''' <summary>
      ''' When this is a future UTC time, the work phase waits until then before its progress loop.
      ''' Null or a past time means no wait.
      ''' </summary>
      Public Property DelayUntilUtc As DateTime?

    End Class

#End Region

#Region "Fields"

    Private _myParams As ExampleTasksParams  'params passed to the task
    ''' <summary>
    ''' Starts signaled so that cancelling before any phase has run does not block.
    ''' </summary>
    Protected _Event As New ManualResetEventSlim(True)
    Private _PrepareTaskIsSynchronous As Boolean = False 'we don't necessarily need a preptask, but in case in the future we pass it some data
#End Region

#Region "Properties"

    Public Overrides Property Params As MyriadTaskParamsBase
      Get
        Return _myParams
      End Get
      Set(value As MyriadTaskParamsBase)
        ' A different params type makes DirectCast throw InvalidCastException.
        If Me._myParams Is Nothing OrElse Not Me._myParams.Equals(value) Then
          _myParams = DirectCast(value, ExampleTasksParams)
          NotifyPropertyChanged("Params")
        End If
      End Set
    End Property

    Public Overrides ReadOnly Property PrepareTaskIsSynchronous As Boolean
      Get
        Return _PrepareTaskIsSynchronous
      End Get
    End Property

#End Region
    Protected Overrides Sub PopulateMetrics(ByVal props As Dictionary(Of String, String), ByVal metrics As Dictionary(Of String, Double))

      'disable default behaviour
    End Sub

    Public Sub New()
      MyBase.New()
      CanBeCancelled = True
      AutoRemoveOnFailed = False
      AutoRemoveOnCompletion = True
      AutoRemoveOnCancelled = True
      Title = My.Resources.TaskResources.ExampleTaskText
      SubTitle = My.Resources.TaskResources.ExampleTaskText
    End Sub

    Private Function EnsureParamsIsValid(Of T As MyriadTaskParamsBase)(ByVal params As MyriadTaskParamsBase) As T
      Return EnsureParamsValid(Of T)(params)
    End Function

    Protected Overrides Async Function DoPrepareWorkAsync(ByVal params As MyriadTaskParamsBase) As Task(Of BooleanResult)
      Await Task.CompletedTask
      Try
        SetStatus(TaskStatusEnum.Preparing)
        _Event.Reset()  'indicates we are running. We should have created the event in the signaled mode
        ' The work phase reads _myParams, so preparation must run before it.
        Me._myParams = Me.EnsureParamsIsValid(Of ExampleTasksParams)(params)
        'simulate some task stuff ...
        For i = 1 To 10
          SetProgress(i)
          Await Task.Delay(TimeSpan.FromMilliseconds(37), CancellationToken)
        Next
        Me.ThrowIfCancelled()
        SetStatus(TaskStatusEnum.Prepared)
        Return New BooleanResult(True)
      Catch tcex As TaskCanceledException
        Return New BooleanResult(False)
      Catch ex As Exception
        ___BRDebug.AppendException2(ex)
        SetStatusWithException(TaskStatusEnum.Faulted, ex)
        Return New BooleanResult(False)
      Finally
        _Event.Set()  'indicates we are finished
      End Try

    End Function

    Protected Overrides Async Function DoTaskWorkAsync() As Task(Of BooleanResult)

      SetStatus(TaskStatusEnum.Running)
      SetProgress(0)

      Try
        _Event.Reset()  'indicates we are running. We should have created the event in the signaled mode

        ' If the time is 5 s ahead, delay is 5 s. If it is null, ?. yields Nothing and If falls
        ' back to zero. A past time gives a negative span, and the check below skips it.
        Dim delay = If(_myParams.DelayUntilUtc?.Subtract(DateTime.UtcNow), TimeSpan.Zero)
        If delay > TimeSpan.Zero Then Await Task.Delay(delay, CancellationToken)

        ' A hundred steps of 25 ms each take about 2.5 s.
        For i = 1 To 100

          SetProgress(i)
          Await Task.Delay(TimeSpan.FromMilliseconds(25), CancellationToken)
        Next

        Me.ThrowIfCancelled()
        TaskResult = New BooleanResult(True)
        SetStatus(TaskStatusEnum.Finished)
        Return New BooleanResult(True)
      Catch tcex As TaskCanceledException
        TaskResult = New BooleanResult(False)
        Return TaskResult
      Catch ex As Exception
        ___BRDebug.AppendException2(ex)
        TaskResult = New BooleanResult(False, ex)
        SetStatusWithException(TaskStatusEnum.Faulted, ex)
        Return New BooleanResult(False)

      Finally
        _Event.Set()  'indicates we are finished
      End Try

    End Function

    Protected Overrides Async Function DoCancellationWorkAsync() As Task(Of Boolean)
      ' Blocks the calling thread until the running phase reaches its Finally block.
      _Event.Wait() 'wait until any creation or running work is completed
      Await Task.CompletedTask
      SetStatus(TaskStatusEnum.Cancelled)
      Return True

    End Function
  End Class

End Namespace
