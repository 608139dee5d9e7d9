' Keeps an in-memory list of tasks under one lock, lets callers add, look up, cancel and remove
' them, and raises events when tasks are added, removed or report progress. A one-minute timer
' calls Sweepup, which disposes tasks that are idle or done once they are older than the cleanup
' window. The timer runs on a WPF Dispatcher when one is given, and on a thread-pool timer
' otherwise. Reads and changes to the list happen inside the lock, while Dispose and event raising
' happen after it is released. Tasks report status changes back through TaskStatusChanged, which
' logs the result and may remove the task.
Imports System.ComponentModel
Imports System.Threading
Imports GaldeLio.Common6
Imports GaldeLio.MyriadDatabaseCore6.MyriadTasks
Imports GaldeLio.MyriadMediaEngineCore6

Public Class MyriadTaskManager
    Implements IMyriadTaskManager, INotifyPropertyChanged

    ''' <summary>
    ''' Every read and write of this list is done while holding _TasksLockObject, because the timer
    ''' sweep and callers can reach it from different threads.
    ''' </summary>
    Private ReadOnly _Tasks As New List(Of MyriadTaskBase)
    Private ReadOnly _TasksLockObject As New Object
    Private ReadOnly _AppLog As AppLog
    ''' <summary>
    ''' Only the dispatcher constructors set this, so tasks added through the app-log-only
    ''' constructor get a Nothing Dispatcher.
    ''' </summary>
    Private ReadOnly _Dispatcher As System.Windows.Threading.Dispatcher
    Private ReadOnly _DispatcherTimer As System.Windows.Threading.DispatcherTimer
    Private ReadOnly _NonDispatcherTimer As System.Timers.Timer
    ''' <summary>
    ''' Age in hours after a task's creation at which Sweepup may remove it; the three-argument
    ''' constructor can replace the default of 24.
    ''' </summary>
    Private ReadOnly _CleanupFreqHours As Integer = 24

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
    Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub


    Public Event TaskAdded(sender As Object, e As MyriadTaskEventArgs) Implements IMyriadTaskManager.TaskAdded
    Public Event TasksRemoved(sender As Object, e As MyriadTaskEventArgs) Implements IMyriadTaskManager.TasksRemoved
    Public Event TaskProgress(sender As MyriadTaskBase, e As ProgressChangedEventArgs) Implements IMyriadTaskManager.TaskProgress

    Public Sub New(ByVal dispatcher As System.Windows.Threading.Dispatcher, ByVal appLog As AppLog)
        _Dispatcher = dispatcher
        _AppLog = appLog
        ' Ticks are raised on the given dispatcher's thread once a minute.
        _DispatcherTimer = New System.Windows.Threading.DispatcherTimer(Windows.Threading.DispatcherPriority.Normal, _Dispatcher) With {.Interval = TimeSpan.FromMinutes(1)}
        AddHandler _DispatcherTimer.Tick, AddressOf DispatcherTimerTick
        _DispatcherTimer.Start()
    End Sub

    Public Sub New(ByVal appLog As AppLog)
        _AppLog = appLog
        ' AutoReset is False, so the timer fires once and NonDispatcherTimerElapsed re-arms it;
        ' sweeps therefore never overlap.
        _NonDispatcherTimer = New Timers.Timer(TimeSpan.FromMinutes(1).TotalMilliseconds) With {.AutoReset = False}
        AddHandler _NonDispatcherTimer.Elapsed, AddressOf NonDispatcherTimerElapsed
        _NonDispatcherTimer.Start()
    End Sub

    Public Sub New(ByVal dispatcher As System.Windows.Threading.Dispatcher, ByVal appLog As AppLog, cleanupFrequencyHours As Integer)
        Me.New(dispatcher, appLog)
        ' The requested frequency is passed through ToRange with bounds 1 and 24 before being
        ' stored.
        _CleanupFreqHours = ToRange(cleanupFrequencyHours, 1, 24)
    End Sub

    ''' <summary>
    ''' Returns the task with the specified guid, or nothing if not found
    ''' </summary>
    Public Function GetTaskByGuid(taskGuid As Guid) As MyriadTaskBase Implements IMyriadTaskManager.GetTaskByGuid
        SyncLock (_TasksLockObject)
            ' Shared Equals boxes both Guids and compares them by value; if the same Guid was
            ' added twice, the earliest task in the list is returned.
            Return _Tasks.Where(Function(tsk) Equals(tsk.TaskGuid, taskGuid)).FirstOrDefault
        End SyncLock
    End Function

    ''' <summary>
    ''' Returns tasks created by a specific user
    ''' </summary>
    Public Function GetTasksByContactReference(contactReference As Integer) As List(Of MyriadTaskBase) Implements IMyriadTaskManager.GetTasksByContactReference
        SyncLock (_TasksLockObject)
            Return _Tasks.Where(Function(tsk) tsk.CreatorContactReference = contactReference).ToList
        End SyncLock
    End Function

    ''' <summary>
    ''' Get a copy of all the tasks
    ''' </summary>
    Public Function GetAllTasks() As List(Of MyriadTaskBase) Implements IMyriadTaskManager.GetAllTasks
        SyncLock (_TasksLockObject)
            ' Returns a new list, so callers can enumerate it without the lock, but the task
            ' objects in it are still shared with the manager.
            Return _Tasks.ToList
        End SyncLock
    End Function

    ''' <summary>
    ''' Remove all the complete or cancelled tasks
    ''' </summary>
    Public Function RemoveAllFinishedTasks() As Boolean Implements IMyriadTaskManager.RemoveAllFinishedTasks
        ' The Lazy list is only created on the first removal, so IsValueCreated doubles as the
        ' "anything removed" flag and the return value.
        Dim removed As New Lazy(Of List(Of MyriadTaskBase))
        SyncLock (_TasksLockObject)
            ' Walks backwards so removing an item does not shift the items still to be visited.
            For i As Integer = _Tasks.Count - 1 To 0 Step -1
                Dim tsk As MyriadTaskBase = _Tasks(i)
                Select Case tsk.Status
                    Case MyriadTaskBase.TaskStatusEnum.Finished, MyriadTaskBase.TaskStatusEnum.Cancelled, MyriadTaskBase.TaskStatusEnum.Faulted
                        removed.Value.Add(tsk)
                        _Tasks.Remove(tsk)
                End Select
            Next
        End SyncLock
        ' Now tidy up and raise the event
        If removed.IsValueCreated Then
            ' Dispose and the event run after the lock is released, so handlers can call back into
            ' the manager without holding it.
            For Each tsk In removed.Value
                tsk.Dispose()
            Next
            RaiseEvent TasksRemoved(Me, New MyriadTaskEventArgs(removed.Value))
        End If
        Return removed.IsValueCreated
    End Function

    ''' <summary>
    ''' Get all the task of a certain type
    ''' </summary>
    Public Function GetAllTasksOfType(Of T As MyriadTaskBase)() As List(Of T) Implements IMyriadTaskManager.GetAllTasksOfType
        SyncLock (_TasksLockObject)
            Return _Tasks.OfType(Of T).ToList()
        End SyncLock
    End Function

    ''' <summary>
    ''' Task progress has changed
    ''' </summary>
    Public Sub TaskProgressChanged(sender As MyriadTaskBase, e As ProgressChangedEventArgs) Implements IMyriadTaskManager.TaskProgressChanged
        ' Relays a task's progress report to this manager's listeners on whatever thread the task
        ' reported from.
        RaiseEvent TaskProgress(sender, e)
    End Sub

    ''' <summary>
    ''' Statuses treated as busy by GetRunningTasksCount and Shutdown; Cancelling counts as running
    ''' because the task has not yet stopped.
    ''' </summary>
    Private Shared ReadOnly _RunningStatuses As MyriadTaskBase.TaskStatusEnum() = {MyriadTaskBase.TaskStatusEnum.Starting, MyriadTaskBase.TaskStatusEnum.Running, MyriadTaskBase.TaskStatusEnum.Preparing, MyriadTaskBase.TaskStatusEnum.Prepared, MyriadTaskBase.TaskStatusEnum.Cancelling}

    Public Function GetRunningTasksCount() As Integer Implements IMyriadTaskManager.GetRunningTasksCount
        SyncLock _TasksLockObject
            Return (From t In _Tasks Where _RunningStatuses.Contains(t.Status)).Count
        End SyncLock
    End Function

    ''' <summary>
    ''' Shutdown the tasks
    ''' </summary>
    Public Sub Shutdown() Implements IMyriadTaskManager.Shutdown
        Dim runningTasks As Integer = 0
        Dim runningTask As MyriadTaskBase = Nothing
        SyncLock _TasksLockObject
            ' SyncLock is re-entrant on the same thread, so taking the lock again inside
            ' GetRunningTasksCount does not block here.
            runningTasks = GetRunningTasksCount()
            If runningTasks = 0 Then
                ' No tasks running, safe to dispose
                For Each tsk As MyriadTaskBase In _Tasks
                    tsk?.Dispose()
                Next
            ElseIf runningTasks = 1 Then
                ' One task is running
                runningTask = _Tasks.First(Function(t) _RunningStatuses.Contains(t.Status))
            End If
        End SyncLock
        ' The exceptions are thrown outside the lock; with one busy task the message names its
        ' Summary, and with several it gives the count.
        If runningTasks > 1 Then
            ' More than one task is running
            Throw New InvalidOperationException($"Cannot shutdown as there are {runningTasks} tasks currently running.")
        ElseIf runningTasks = 1 Then
            ' One task is running
            Throw New InvalidOperationException($"Cannot shutdown as there is a task running ({runningTask.Summary}).")
        Else
            ' Shutting down. No tasks running
            If _DispatcherTimer IsNot Nothing Then
                ' The timers are unhooked and stopped only when no task is running, so a refused
                ' shutdown leaves the sweep active.
                RemoveHandler _DispatcherTimer.Tick, AddressOf Me.DispatcherTimerTick
                _DispatcherTimer.Stop()
            End If
            If _NonDispatcherTimer IsNot Nothing Then
                RemoveHandler _NonDispatcherTimer.Elapsed, AddressOf Me.NonDispatcherTimerElapsed
                _NonDispatcherTimer.Stop()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Sweepup tasks we have finished with
    ''' </summary>
    Public Sub Sweepup() Implements IMyriadTaskManager.Sweepup
        Dim removed As New List(Of MyriadTaskBase)
        SyncLock _TasksLockObject
            ' Exit Sub inside SyncLock still releases the lock.
            If _Tasks.Count = 0 Then Exit Sub
            For i As Integer = _Tasks.Count - 1 To 0 Step -1
                Dim tsk As MyriadTaskBase = _Tasks(i)
                ' Null entries are dropped without disposing or raising an event.
                If tsk Is Nothing Then
                    _Tasks.RemoveAt(i)
                Else
                    Select Case tsk.Status
                        ' Only these statuses are eligible; running, starting, preparing or
                        ' cancelling tasks are never swept, whatever their age.
                        Case MyriadTaskBase.TaskStatusEnum.Created, MyriadTaskBase.TaskStatusEnum.Prepared, MyriadTaskBase.TaskStatusEnum.Finished, MyriadTaskBase.TaskStatusEnum.Cancelled, MyriadTaskBase.TaskStatusEnum.Faulted
                            ' Completed. Check time
                            If tsk.CreatedDateTimeUtc + TimeSpan.FromHours(_CleanupFreqHours) < DateTime.UtcNow Then
                                ' Remove it
                                ___BRDebug.Append2(DebugMode.Info, $"Removing task ({tsk.SubTitle}, {tsk.Summary}) as it was created more than {_CleanupFreqHours} hours ago")
                                ' Removes by index while iterating backwards, which keeps the
                                ' remaining indices valid.
                                _Tasks.RemoveAt(i)
                                removed.Add(tsk)
                            End If
                    End Select
                End If
            Next
        End SyncLock
        For Each tsk As MyriadTaskBase In removed
            tsk.Dispose()
            ' Unlike RemoveAllFinishedTasks, one TasksRemoved event is raised per swept task.
            RaiseEvent TasksRemoved(Me, New MyriadTaskEventArgs({tsk}))
        Next
    End Sub

    Private Sub DispatcherTimerTick(sender As Object, e As EventArgs)
        ' Stopping before the sweep means the next minute is counted from when the sweep ends, not
        ' from the previous tick.
        _DispatcherTimer.Stop()
        Sweepup()
        _DispatcherTimer.Start()
    End Sub

    Private Sub NonDispatcherTimerElapsed(sender As Object, e As Timers.ElapsedEventArgs)
        _NonDispatcherTimer.Stop()
        Try
            Sweepup()
        Catch ex As Exception
            ' Exceptions are logged rather than rethrown so the Finally block always re-arms the
            ' one-shot timer.
            ___BRDebug.AppendException2(ex)
        Finally
            _NonDispatcherTimer.Start()
        End Try
    End Sub

    ''' <summary>
    ''' Add a new task
    ''' </summary>
    Public Async Function AddNewTaskAsync(myriadTask As MyriadTaskBase) As Task(Of BooleanResult) Implements IMyriadTaskManager.AddNewTaskAsync
        ' Awaiting an already-completed task means the whole method runs synchronously on the
        ' caller's thread.
        Await Task.CompletedTask
        ' A null task raises ArgumentException with the parameter name as its message; no check is
        ' made for a duplicate TaskGuid.
        If myriadTask Is Nothing Then Throw New ArgumentException(NameOf(myriadTask))
        ' Gives the task this manager's dispatcher, which is Nothing when built without one.
        myriadTask.Dispatcher = _Dispatcher
        SyncLock _TasksLockObject
            _Tasks.Add(myriadTask)
        End SyncLock
        RaiseEvent TaskAdded(Me, New MyriadTaskEventArgs({myriadTask}))
        Return New BooleanResult(True)
    End Function

    ''' <summary>
    ''' Cancel a task 
    ''' </summary>
    Public Async Function CancelTaskAsync(taskGuid As Guid) As Task(Of BooleanResult) Implements IMyriadTaskManager.CancelTaskAsync
        Dim tsk As MyriadTaskBase
        SyncLock _TasksLockObject
            ' Lookup and the CanBeCancelled check happen under the lock, but the await must be
            ' outside it because VB does not allow Await inside SyncLock.
            tsk = _Tasks.Where(Function(x) Equals(x.TaskGuid, taskGuid)).FirstOrDefault
            If tsk Is Nothing Then Return New BooleanResult(False, "Task not found.")
            If Not tsk.CanBeCancelled Then Return New BooleanResult(False, "This Task cannot be cancelled.")
        End SyncLock
        ' The task's own cancel result is passed back unchanged; the task is not removed here.
        Return Await tsk.CancelTaskAsync
    End Function

    ''' <summary>
    ''' Remove a Task completely.
    ''' If running, cancel, if completed or faulted, dispose
    ''' </summary>
    Public Async Function RemoveTaskAsync(taskGuid As Guid) As Task(Of BooleanResult) Implements IMyriadTaskManager.RemoveTaskAsync
        Await Task.CompletedTask
        Dim tsk As MyriadTaskBase = Nothing
        Dim br As BooleanResult = Nothing
        SyncLock _TasksLockObject
            tsk = _Tasks.Where(Function(x) Equals(x.TaskGuid, taskGuid)).FirstOrDefault
            If tsk Is Nothing Then
                br = New BooleanResult(False, "Task not found.")
            Else
                Select Case tsk.Status
                    ' Cancelling is accepted for removal here, so a task that is still winding
                    ' down can be taken out of the list and disposed.
                    Case MyriadTaskBase.TaskStatusEnum.Cancelled, MyriadTaskBase.TaskStatusEnum.Finished, MyriadTaskBase.TaskStatusEnum.Faulted, MyriadTaskBase.TaskStatusEnum.Cancelling
                        _Tasks.Remove(tsk)
                        br = New BooleanResult(True)
                    Case Else
                        br = New BooleanResult(False, "Task still running")
                End Select
            End If
        End SyncLock
        If br.Result Then
            Try
                ' Any exception from Dispose is discarded so the removal still completes and
                ' TasksRemoved is still raised.
                tsk.Dispose()
            Catch ex As Exception

            End Try
            RaiseEvent TasksRemoved(Me, New MyriadTaskEventArgs({tsk}))
        End If
        ' Returns the failure reason ("Task not found." or "Task still running") when nothing was
        ' removed.
        Return br
    End Function


    ''' <summary>
    ''' Handle task status changes
    ''' </summary>
    Public Async Sub TaskStatusChanged(sender As MyriadTaskBase, e As MyriadTaskStatusEventArgs) Implements IMyriadTaskManager.TaskStatusChanged
        ' Each end state is written to the app log with the creator's login name, and the task is
        ' removed only if its own matching auto-remove flag is set.
        Select Case e.Status
            Case MyriadTaskBase.TaskStatusEnum.Faulted
                _AppLog?.Add(New AppLogItemStruct(AppLogItemStruct.SourceTypeEnum.AppLog, "", $"'{sender.CreatorLoginName}': FAULTED: {sender.Title} {sender.SubTitle} {sender?.TaskResult}"))
                If sender.AutoRemoveOnFailed Then
                    ' The task is normally still in the list in a removable status here, so
                    ' RemoveTaskAsync disposes it and raises TasksRemoved.
                    Await RemoveTaskAsync(sender.TaskGuid)
                End If
            Case MyriadTaskBase.TaskStatusEnum.Finished
                _AppLog?.Add(New AppLogItemStruct(AppLogItemStruct.SourceTypeEnum.AppLog, "", $"'{sender.CreatorLoginName}': Finished {sender.Title} {sender.SubTitle} - Result: {sender?.TaskResult}"))
                If sender.AutoRemoveOnCompletion Then
                    Await RemoveTaskAsync(sender.TaskGuid)
                End If
            Case MyriadTaskBase.TaskStatusEnum.Cancelled
                _AppLog?.Add(New AppLogItemStruct(AppLogItemStruct.SourceTypeEnum.AppLog, "", $"'{sender.CreatorLoginName}': CANCELLED: {sender.Title} {sender.SubTitle} {sender?.TaskResult}"))
                If sender.AutoRemoveOnCancelled Then
                    Await RemoveTaskAsync(sender.TaskGuid)
                End If
        End Select
    End Sub

End Class
