Imports System.ComponentModel
Imports System.Data.SqlClient
Imports System.IO
Imports System.ServiceModel
Imports GaldeLio.Common6
Imports GaldeLio.Common6.Metrics
Imports GaldeLio.Directory6
Imports GaldeLio.MyriadMediaEngineCore6
Imports Quartz
Imports Quartz.Impl
Imports Quartz.Logging
Imports System.Runtime.Caching
Imports GaldeLio.MyriadDatabaseCore6.AzureMethods

Namespace MyriadTasks

    ''' <summary>Manages a list of 1 or more MyriadTasks that can notify the user of their progress and completion</summary>
    Public Class MyriadTaskManager
        Implements IMyriadTaskManager, INotifyPropertyChanged

        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
        ''' <summary>Notify that a property has been changed in this object</summary>
        ''' <param name="propName">The name of the property in the object (Note: not the underlying variable)</param>
        Protected Friend Sub NotifyPropertyChanged(propName As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
        End Sub

#Region "IMyriadTaskManager Implementations"

        Public Event TaskAdded As IMyriadTaskManager.TaskAddedEventHandler Implements IMyriadTaskManager.TaskAdded
        Public Event TasksRemoved As IMyriadTaskManager.TasksRemovedEventHandler Implements IMyriadTaskManager.TasksRemoved
        Public Event TaskProgress As IMyriadTaskManager.TaskProgressEventHandler Implements IMyriadTaskManager.TaskProgress

        ''' <summary>
        ''' All access guarded by _TasksLockObject goes through this list. Readers get copies.
        ''' </summary>
        Private ReadOnly _Tasks As New List(Of MyriadTaskBase)
        Private ReadOnly _TasksLockObject As New Object()
        Private ReadOnly _AppLog As AppLog
        Private WithEvents _MetricWatcher As New ObjectWatcher(Me, True, True)

        Private ReadOnly _Dispatcher As System.Windows.Threading.Dispatcher
        Private ReadOnly _DispatcherTimer As System.Windows.Threading.DispatcherTimer
        Private ReadOnly _NonDispatcherTimer As System.Timers.Timer
        Private ReadOnly _CleanupFreqHours As Integer = 24

#Disable Warning IDE0052 ' Remove unread private members
        Private _TaskSchedulerStarted As Boolean = False
#Enable Warning IDE0052 ' Remove unread private members

        ''' <summary>
        ''' Create a MyriadTaskManager
        ''' </summary>
        ''' <param name="dispatcher">The dispatcher object for the UI Thread</param>
        ''' <param name="appLog">A global log entry stream for the MyriadServer</param>
        Public Sub New(dispatcher As System.Windows.Threading.Dispatcher, appLog As AppLog)
            MyBase.New()

            _Dispatcher = dispatcher
            _AppLog = appLog

            ' Lets kick off a sweeper
            _DispatcherTimer = New System.Windows.Threading.DispatcherTimer(Windows.Threading.DispatcherPriority.Normal, _Dispatcher)
            _DispatcherTimer.Interval = TimeSpan.FromMinutes(1)
            AddHandler _DispatcherTimer.Tick, AddressOf DispatcherTimerTick
            _DispatcherTimer.Start()
        End Sub

        ''' <summary>
        ''' Create a MyriadTaskManager (that runs on a background Thread)
        ''' </summary>
        ''' <param name="appLog">A global log entry stream for the MyriadServer</param>
        Public Sub New(appLog As AppLog)
            MyBase.New()

            _AppLog = appLog
            ' Lets kick off a sweeper
            _NonDispatcherTimer = New System.Timers.Timer(TimeSpan.FromMinutes(1).TotalMilliseconds)
            ' Elapsed fires once per Start. The handler re-arms the timer after each sweep.
            _NonDispatcherTimer.AutoReset = False
            AddHandler _NonDispatcherTimer.Elapsed, AddressOf NonDispatcherTimerElapsed
            _NonDispatcherTimer.Start()

        End Sub

        ''' <summary>
        ''' Create a MyriadTaskManager
        ''' </summary>
        ''' <param name="dispatcher">The dispatcher object for the UI Thread</param>
        ''' <param name="appLog">A global log entry stream for the MyriadServer</param>
        ''' <param name="cleanupFrequencyHours">How often to check for (and remove) tasks that have expired</param>
        Public Sub New(dispatcher As System.Windows.Threading.Dispatcher, appLog As AppLog, cleanupFrequencyHours As Integer)
            ' This sets up and starts the dispatcher sweeper before the age limit is assigned.
            Me.New(dispatcher, appLog)

            ' Only this overload changes the age limit. The other constructors keep the default of
            ' 24 hours.
            _CleanupFreqHours = cleanupFrequencyHours.ToRange(1, 24)
        End Sub

        ''' <summary>
        ''' Any failure here is swallowed, so a cache problem never blocks the removal of a task.
        ''' </summary>
        Private Shared Sub AddFinalTaskStatusToMemoryCache(theTask As MyriadTaskBase)
            Try
                ' Keep the final status of this task in the Memory Cache for 30mins - just to keep clients up to date
                Dim key As String = String.Format("MyriadTaskResult-{0}", theTask.TaskGuid)
                Dim cacheDuration As TimeSpan = TimeSpan.FromMinutes(30)
                ' Add it to the cache
                Dim theTaskStatus As New MyriadTaskStatus With {.Progress = theTask.Progress, .Status = theTask.Status, .TaskResult = theTask.TaskResult}
                ' Only tasks with a TaskResult are cached. For tasks without one,
                ' GetFinalTaskStatusFromMemoryCache returns Nothing. Each call resets the expiry
                ' to 30 minutes from now, and SweepUp calls this every minute for every listed
                ' task. So an entry expires about 30 minutes after the last sweep or removal that
                ' saw the task.
                If theTask.TaskResult IsNot Nothing Then MemoryCache.Default.[Set](key, theTaskStatus, DateTimeOffset.UtcNow.Add(cacheDuration), Nothing)

            Catch ex As Exception
                ' Do nothing - no biggy
            End Try
        End Sub

        ''' <summary>
        ''' Get a Myriad Task given it's guid
        ''' </summary>
        ''' <param name="taskGuid">The guid of the task to return</param>
        ''' <returns>The task if it can be found, any Nothing otherwise</returns>
        Public Function GetTaskByGuid(taskGuid As Guid) As MyriadTaskBase Implements IMyriadTaskManager.GetTaskByGuid
            SyncLock _TasksLockObject
                ' This returns Nothing when no task has this guid.
                Return (From tsk As MyriadTaskBase In _Tasks
                        Where Guid.Equals(tsk.TaskGuid, taskGuid)).FirstOrDefault()
            End SyncLock
        End Function

        ''' <summary>
        ''' Get a list of the Myriad Tasks that are related to a particular contact
        ''' </summary>
        ''' <param name="contactReference">The contact reference</param>
        ''' <returns>A list of tasks for that contact (which may be empty)</returns>
        Public Function GetTasksByContactReference(contactReference As Integer) As List(Of MyriadTaskBase) Implements IMyriadTaskManager.GetTasksByContactReference
            SyncLock _TasksLockObject
                Return (From tsk As MyriadTaskBase In _Tasks
                        Where tsk.CreatorContactReference = contactReference).ToList()
            End SyncLock
        End Function

        ''' <summary>
        ''' Get a list of all the Myriad Tasks (regardless of type/status)
        ''' </summary>
        ''' <returns>A list of all tasks </returns>
        Public Function GetAllTasks() As List(Of MyriadTaskBase) Implements IMyriadTaskManager.GetAllTasks
            SyncLock _TasksLockObject
                ' This returns a copy, so callers can enumerate it outside the lock while tasks
                ' are added or removed.
                Return _Tasks.ToList()
            End SyncLock
        End Function

        ''' <summary>
        ''' Get the final status of a recently-completed Myriad Task (may have been removed), otherwise Nothing
        ''' </summary>
        ''' <param name="taskGuid">The guid of the task</param>
        ''' <returns>If the task has been completed (and recently finished) the task status and result, or Nothing if this task is unknown or has been removed</returns>
        Public Function GetFinalTaskStatusFromMemoryCache(taskGuid As Guid) As MyriadTaskStatus
            Try
                ' This key format must match the one in AddFinalTaskStatusToMemoryCache.
                Dim key As String = String.Format("MyriadTaskResult-{0}", taskGuid)
                ' A missing key gives Nothing. The Catch also turns an entry of another type under
                ' this key into Nothing.
                Return CType(MemoryCache.Default.Get(key, Nothing), MyriadTaskStatus)

            Catch ex As Exception
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' Removes all finished tasks.  This will try to get the Dispatcher for the UI thread to help it remove the items... 
        ''' if you are running an UI thread, make sure you use the UI dispatcher to prevent race conditions with the items
        ''' in the UI not being informed of the UI change
        ''' </summary>
        ''' <returns>True if items were removed, false if nothing was removed</returns>
        Public Function RemoveAllFinishedTasks() As Boolean Implements IMyriadTaskManager.RemoveAllFinishedTasks
            ' The list is created only when the first task is removed. IsValueCreated therefore
            ' tells whether anything was removed.
            Dim removedTasks As New Lazy(Of List(Of MyriadTaskBase))()
            SyncLock _TasksLockObject
                ' Walking backwards keeps the indexes of entries not yet visited valid while
                ' entries are removed.
                For index As Integer = _Tasks.Count - 1 To 0 Step -1
                    Dim tsk = _Tasks(index)
                    Select Case tsk.Status
                        Case MyriadTaskBase.TaskStatusEnum.Finished, MyriadTaskBase.TaskStatusEnum.Cancelled, MyriadTaskBase.TaskStatusEnum.Faulted
                            AddFinalTaskStatusToMemoryCache(tsk)
                            removedTasks.Value.Add(tsk)
                            _Tasks.Remove(tsk)
                    End Select
                Next index
            End SyncLock
            ' Disposal and the event run outside the lock, so handlers that query the manager from
            ' other threads are not held waiting on _TasksLockObject.
            If removedTasks.IsValueCreated Then

                ' Cleanup resources in the removed tasks
                For Each tsk In removedTasks.Value
                    tsk.Dispose()
                Next tsk

                RaiseEvent TasksRemoved(Me, New MyriadTaskEventArgs(removedTasks.Value))
            End If
            Return removedTasks.IsValueCreated
        End Function

        ''' <summary>
        ''' Get a list of the Myriad Tasks of a given type
        ''' </summary>
        ''' <typeparam name="T">The type of task to look for</typeparam>
        ''' <returns>A list of tasks of this type (may be empty)</returns>
        Public Function GetAllTasksOfType(Of T As MyriadTaskBase)() As List(Of T) Implements IMyriadTaskManager.GetAllTasksOfType
            SyncLock _TasksLockObject
                Return _Tasks.OfType(Of T).ToList()
            End SyncLock
        End Function

        ''' <summary>
        ''' Get a list of Scheduling related Myriad Tasks in this MyriadTaskManager
        ''' </summary>
        ''' <param name="stationId">If supplied then only Scheduling related tasks for the given station</param>
        ''' <returns>A list of tasks of this type (may be empty)</returns>
        Public Function GetExistingSchedulingTasks(stationId As Integer?) As List(Of Guid)
            Dim tasksList = New List(Of MyriadTaskBase)

            ' When stationId is Nothing, tasks for every station are included.
            tasksList.AddRange(GetAllTasksOfType(Of AutoScheduleMyriadTask).Where(Function(task) If(Not stationId.HasValue, True, task.StationId = stationId.Value)))
            tasksList.AddRange(GetAllTasksOfType(Of UnScheduleMyriadTask).Where(Function(task) If(Not stationId.HasValue, True, task.StationId = stationId.Value)))
            tasksList.AddRange(GetAllTasksOfType(Of ScheduleAdvertsMyriadTask).Where(Function(task) If(Not stationId.HasValue, True, task.StationId = stationId.Value)))
            tasksList.AddRange(GetAllTasksOfType(Of RemoveAdvertsFromLogMyriadTask).Where(Function(task) If(Not stationId.HasValue, True, task.StationId = stationId.Value)))
            Return (From t In tasksList Select t.TaskGuid).ToList()
        End Function

        ''' <summary>
        ''' Get a list of Media (Import/Remove/Delete/Export/Process) Myriad Tasks in this MyriadTaskManager
        ''' </summary>
        ''' <param name="mediaId">If supplied then only Media Item related tasks for the indicated mediaId</param>
        ''' <returns>A list of tasks of this type (may be empty)</returns>
        Public Function GetExistingMediaTasks(mediaId As Integer?) As List(Of Guid)
            Dim tasksList = New List(Of MyriadTaskBase)
            Try
                ' Each task type is gathered in its own Try. If casting one task's Params fails,
                ' every task of that type is dropped from the result, but the other types are
                ' still collected. A task with no Params matches any mediaId.
                tasksList.AddRange(GetAllTasksOfType(Of ImportMediaMyriadTask).Where(Function(task) If(mediaId.HasValue, If(task.Params Is Nothing, True, DirectCast(task.Params, ImportMediaMyriadTask.ImportMediaTaskParams).MediaId = mediaId.Value), True)))
            Catch ex As Exception

            End Try
            Try
                tasksList.AddRange(GetAllTasksOfType(Of DeleteMediaItemMyriadTask).Where(Function(task)
                                                                                             If mediaId.HasValue Then
                                                                                                 If task.Params IsNot Nothing Then

                                                                                                     Select Case CType(task.Params, DeleteMediaItemMyriadTask.DeleteMediaItemMyriadTaskParams).DeleteType
                                                                                                         Case DeleteMediaItemMyriadTask.DeleteTypeEnum.Multiple
                                                                                                             Return mediaId.Value.IsInRange(CType(task.Params, DeleteMediaItemMyriadTask.DeleteMediaItemMyriadTaskParams).RangeStartMediaId, CType(task.Params, DeleteMediaItemMyriadTask.DeleteMediaItemMyriadTaskParams).RangeEndMediaId)
                                                                                                         Case Else
                                                                                                             Return mediaId.Value = CType(task.Params, DeleteMediaItemMyriadTask.DeleteMediaItemMyriadTaskParams).MediaId
                                                                                                     End Select

                                                                                                 Else
                                                                                                     Return True
                                                                                                 End If
                                                                                             Else
                                                                                                 Return True
                                                                                             End If
                                                                                         End Function))

            Catch ex As Exception

            End Try
            Try
                tasksList.AddRange(GetAllTasksOfType(Of ExportMediaItemMyriadTask).Where(Function(task) If(mediaId.HasValue, If(task.Params Is Nothing, True, DirectCast(task.Params, ExportMediaItemMyriadTask.ExportMediaItemTaskParams).MediaId = mediaId.Value), True)))
            Catch ex As Exception

            End Try
            Try
                tasksList.AddRange(GetAllTasksOfType(Of ProcessMediaItemMyriadTask).Where(Function(task) If(mediaId.HasValue, If(task.Params Is Nothing, True, DirectCast(task.Params, ProcessMediaItemMyriadTask.ProcessMediaItemTaskParams).MediaId = mediaId.Value), True)))
            Catch ex As Exception

            End Try
            Return (From t In tasksList Select t.TaskGuid).ToList()
        End Function

#End Region

        Public Sub TaskProgressChanged(sender As MyriadTaskBase, e As ProgressChangedEventArgs) Implements IMyriadTaskManager.TaskProgressChanged
            RaiseEvent TaskProgress(sender, e)
        End Sub

        ' Created, Finished, Cancelled and Faulted do not count as running.
        Private Shared ReadOnly _RunningStatuses As MyriadTaskBase.TaskStatusEnum() = {MyriadTaskBase.TaskStatusEnum.Starting, MyriadTaskBase.TaskStatusEnum.Running, MyriadTaskBase.TaskStatusEnum.Preparing, MyriadTaskBase.TaskStatusEnum.Prepared, MyriadTaskBase.TaskStatusEnum.Cancelling}

        Public Function GetRunningTasksCount() As Integer Implements IMyriadTaskManager.GetRunningTasksCount
            SyncLock _TasksLockObject
                Return _Tasks.Where(Function(t) _RunningStatuses.Contains(t.Status)).Count()
            End SyncLock
        End Function

        ''' <summary>
        ''' Shuts down all processing on the tasks and the manager, can be fussy to use... if there is processing, then don't allow this function to function, and just return an error
        ''' </summary>
        Public Sub Shutdown() Implements IMyriadTaskManager.Shutdown ' Throws Exception
            Dim floatingTask As MyriadTaskBase = Nothing
            Dim runningTaskCount As Integer
            SyncLock _TasksLockObject
                Dim runningTasks = _Tasks.Where(Function(t) _RunningStatuses.Contains(t.Status)).ToList()
                runningTaskCount = runningTasks.Count
                ' Tasks are disposed only when none are running, and they stay in _Tasks
                ' afterwards.
                If runningTaskCount = 0 Then
                    For Each tsk In _Tasks
                        tsk?.Dispose()
                    Next
                ElseIf runningTaskCount = 1 Then
                    ' Note there is a race condition here, if it finishes after we check the count we might be in trouble, but what is going to happen if it does.. whatever runs last?
                    floatingTask = runningTasks(0)
                End If
            End SyncLock
            ' The check throws before the timers are stopped, so a refused shutdown leaves the
            ' sweeper running and the manager usable.
            If runningTaskCount > 1 Then
                Throw New InvalidOperationException(String.Format(My.Resources.DatabaseResources.CannotShutdownAsThereAre0TasksCurrentlyRunningText, runningTaskCount))
            ElseIf runningTaskCount = 1 Then
                Throw New InvalidOperationException(String.Format(My.Resources.DatabaseResources.CannotShutdownAsThereTaskRunning0Text, floatingTask.Summary))
            End If
            ' Only one of the two timers exists, depending on which constructor was used.
            If _DispatcherTimer IsNot Nothing Then
                RemoveHandler _DispatcherTimer.Tick, AddressOf DispatcherTimerTick
                _DispatcherTimer.Stop()
            End If
            If _NonDispatcherTimer IsNot Nothing Then
                RemoveHandler _NonDispatcherTimer.Elapsed, AddressOf NonDispatcherTimerElapsed
                _NonDispatcherTimer.Stop()
            End If
        End Sub

        ''' <summary>
        ''' Removes the tasks that have expired, keeping the final status of each task
        ''' in the Memory Cache for a while.
        ''' </summary>
        Public Sub SweepUp() Implements IMyriadTaskManager.SweepUp
            Dim expiredTasks As New List(Of MyriadTaskBase)
            SyncLock _TasksLockObject
            ' A nonzero Count converts to True, so an empty list skips the sweep.
            If _Tasks.Count Then
                ' Sweep up expired tasks
                For index As Integer = _Tasks.Count - 1 To 0 Step -1
                    Dim tsk = _Tasks(index)
                    ' Nothing entries are dropped here without raising TasksRemoved.
                    If tsk Is Nothing Then
                        _Tasks.RemoveAt(index)
                        Continue For
                    End If

                    ' Keep the final status of this task in the Memory Cache for 30mins - just to keep clients up to date
                    AddFinalTaskStatusToMemoryCache(tsk)

                    ' The empty Case arms fall through to the age check, so only Created,
                    ' Prepared, Finished, Cancelled and Faulted tasks can expire. Tasks that are
                    ' starting, preparing, running or cancelling are skipped, however old they
                    ' are.
                    Select Case tsk.Status
                        Case MyriadTaskBase.TaskStatusEnum.Created
                        Case MyriadTaskBase.TaskStatusEnum.Prepared
                        Case MyriadTaskBase.TaskStatusEnum.Finished
                        Case MyriadTaskBase.TaskStatusEnum.Cancelled
                        Case MyriadTaskBase.TaskStatusEnum.Faulted
                        Case Else
                            Continue For
                    End Select

                    ' Age is measured from creation, not from when the task ended. With the
                    ' default of 24 hours, a task created at 09:00 that finishes at 08:55 the next
                    ' day is removed by the first sweep after 09:00, about five minutes later. A
                    ' task that finishes 25 hours after creation is removed by the next sweep,
                    ' within a minute or so.
                    If tsk.CreatedDateTimeUtc + TimeSpan.FromHours(_CleanupFreqHours) < DateTime.UtcNow Then
                        BRDebug.Append2(DebugMode.Info, $"Removing task ({tsk.SubTitle}, {tsk.Summary}) as it was created more than {_CleanupFreqHours} hours ago")
                        _Tasks.RemoveAt(index)
                        expiredTasks.Add(tsk)
                    End If
                Next index
            End If
            End SyncLock
            ' Disposal and the events run outside the lock, as in RemoveAllFinishedTasks.
            For Each tsk In expiredTasks
                tsk.Dispose()
                ' One TasksRemoved event is raised for each expired task, unlike
                ' RemoveAllFinishedTasks, which raises a single event for the batch.
                RaiseEvent TasksRemoved(Me, New MyriadTaskEventArgs(New MyriadTaskBase() {tsk}))
            Next tsk
        End Sub

        ''' <summary>
        ''' Handles the Timer Tick.  Ensures that a re-entrant timer - re-enters 
        ''' </summary>
        ''' <param name="sender">The dispatcher timer</param>
        ''' <param name="e">Not used</param>
        Private Sub DispatcherTimerTick(sender As Object, e As EventArgs)
            ' Stopping first measures the next minute from the end of the sweep, so sweeps never
            ' overlap. This handler runs on the dispatcher's thread.
            _DispatcherTimer.Stop()
            SweepUp()
            _DispatcherTimer.Start()
        End Sub

        ''' <summary>
        ''' Handles the Timer Tick.  Ensures that a re-entrant timer - re-enters 
        ''' </summary>
        ''' <param name="sender">The dispatcher timer</param>
        ''' <param name="e">Not used</param>
        Private Sub NonDispatcherTimerElapsed(sender As Object, e As Timers.ElapsedEventArgs)
            ' With AutoReset False the timer fires once per Start. This handler runs on a
            ' thread-pool thread.
            _NonDispatcherTimer.Stop()
            Try
                SweepUp()
            Catch ex As Exception
                BRDebug.ReportError("sweeping up the Myriad Tasks", ex, True)
            Finally
                _NonDispatcherTimer.Start()
            End Try
        End Sub

#Region "Azure Queue Methods"

        ''' <summary>
        ''' Handle timer events - send the 'central' stats for analysis
        ''' </summary>
        ''' <param name="sender"></param>
        ''' <param name="e"></param>
        Private Sub _MetricWatcher_Timer(sender As ObjectWatcher, e As ObjectWatcher.TimerElapsedEventArgs) Handles _MetricWatcher.Timer
            ' Send the central stats to the Azure Application Insights
            SendStatistics(False)
        End Sub

        ''' <summary>
        ''' Send the central stats to the Azure Application Insights
        ''' </summary>
        ''' <param name="firstRun"></param>
        Private Sub SendStatistics(firstRun As Boolean)
            Dim properties As New Dictionary(Of String, String)

            If firstRun Then
                properties.Add("reason", "firstRun")
            Else
                properties.Add("reason", "periodic")
            End If

            ' Statistics are sent only after the scheduler exists and a task list has been loaded.
            If _TaskScheduler IsNot Nothing AndAlso
                _ScheduledMyriadTasks IsNot Nothing Then
                properties("TaskScheduler.NumberTasks") = ScheduledMyriadTasks.Count.ToInvariantString()
                ' Send it...
                _MetricWatcher.TrackEvent("Statistics", properties, Nothing)
            End If
        End Sub

#End Region

#Region "Scheduled Myriad Tasks"

#Disable Warning IDE0052 ' Remove unread private members
        Private _TaskFactory As StdSchedulerFactory
        Private _TaskScheduler As IScheduler

        Private _MyriadDatabase As MyriadDatabase
        Private _DirectoryDatabase As DirectoryDatabase
        Private _SendOutputToConsole As Boolean

        Private _ScheduledMyriadTasks As List(Of MyriadTaskInfo)
        Public Property ScheduledMyriadTasks As List(Of MyriadTaskInfo)
            Get
                Return _ScheduledMyriadTasks
            End Get
            Private Set(value As List(Of MyriadTaskInfo))
                ' Equals on a List compares references. Any newly built list counts as a change.
                If _ScheduledMyriadTasks Is Nothing OrElse Not _ScheduledMyriadTasks.Equals(value) Then
                    _ScheduledMyriadTasks = value
                    NotifyPropertyChanged(NameOf(ScheduledMyriadTasks))
                End If
            End Set
        End Property
#Enable Warning IDE0052 ' Remove unread private members

#End Region

        ''' <summary>
        ''' Stop any in-progress MonitorNotification events (i.e. those that monitor changes in the MyriadTasks table)
        ''' </summary>
        Public Sub ShutdownDatabaseWatcher()

            If _SqlNotification IsNot Nothing Then
                _SqlNotification.StopNotification()
                ' Setting the WithEvents field to Nothing detaches NotificationTriggered.
                _SqlNotification = Nothing
            End If

        End Sub

#Region "Starting up and Setting up MyriadTasks (and monitoring changes in the database)"

        Private WithEvents _SqlNotification As SqlNotification

        ''' <summary>
        ''' Add a MyriadTask and start running it - Add it to the collection being managed by this manager and registers for Property notifications
        ''' </summary>
        ''' <param name="myriadTask">The MyriadTask to start</param>
        Public Async Function AddNewTaskAsync(myriadTask As MyriadTaskBase) As Task(Of BooleanResult) Implements IMyriadTaskManager.AddNewTaskAsync
            ' The method does no real asynchronous work. It completes synchronously and only keeps
            ' the Task-returning signature.
            Await Task.CompletedTask
            ' Because this is an Async function, the exception reaches the caller through the
            ' returned Task, not at the call.
            If myriadTask Is Nothing Then Throw New ArgumentException(NameOf(myriadTask))
            ' This is Nothing when the manager was built with the background constructor.
            myriadTask.Dispatcher = _Dispatcher
            SyncLock _TasksLockObject
                _Tasks.Add(myriadTask)
            End SyncLock
            ' Inform any external interested parties
            RaiseEvent TaskAdded(Me, New MyriadTaskEventArgs({myriadTask}))
            Return New BooleanResult(True)
        End Function

        ''' <summary>
        ''' Cancels a particular task that is running (need to ensure that the CancellationTokenSource is all fine and dandy
        ''' </summary>
        ''' <param name="taskGuid">The task to cancel</param>
        ''' <returns>True if cancelled  (may throw InvalidOperationException if there is a fault reported during cancellation or any other form of exception if there is some other problem)</returns>
        Public Async Function CancelTaskAsync(taskGuid As Guid) As Task(Of BooleanResult) Implements IMyriadTaskManager.CancelTaskAsync
            Dim tsk As MyriadTaskBase
            SyncLock _TasksLockObject
                tsk = (From t In _Tasks
                       Where Guid.Equals(t.TaskGuid, taskGuid)).FirstOrDefault()
                ' Returning inside SyncLock releases the lock. The cancel itself is awaited after
                ' the block because Await is not allowed inside SyncLock.
                If tsk Is Nothing Then Return New BooleanResult(False, My.Resources.DatabaseResources.TaskNotFoundText)
                If Not tsk.CanBeCancelled Then Return New BooleanResult(False, My.Resources.DatabaseResources.ThisTaskCannotBeCancelledText)
            End SyncLock
            Return Await tsk.CancelTaskAsync()
        End Function

        ''' <summary>
        ''' Remove a task from the list of Scheduled Tasks (which is hence removed from the UI)
        ''' </summary>
        ''' <param name="taskGuid">The guid</param>
        ''' <returns>True </returns>
        Public Async Function RemoveTaskAsync(taskGuid As Guid) As Task(Of BooleanResult) Implements IMyriadTaskManager.RemoveTaskAsync
            Dim tsk As MyriadTaskBase
            Dim result As BooleanResult
            SyncLock _TasksLockObject
                tsk = (From t In _Tasks
                       Where Guid.Equals(t.TaskGuid, taskGuid)).FirstOrDefault()
                If tsk Is Nothing Then Return New BooleanResult(False, My.Resources.DatabaseResources.TaskNotFoundText)

                Select Case tsk.Status
                    ' Unlike RemoveAllFinishedTasks and SweepUp, this also removes tasks that are
                    ' still Cancelling.
                    Case MyriadTaskBase.TaskStatusEnum.Finished, MyriadTaskBase.TaskStatusEnum.Cancelling, MyriadTaskBase.TaskStatusEnum.Cancelled, MyriadTaskBase.TaskStatusEnum.Faulted
                        AddFinalTaskStatusToMemoryCache(tsk)
                        _Tasks.Remove(tsk)
                        result = New BooleanResult(True)
                    Case Else
                        result = New BooleanResult(False, My.Resources.DatabaseResources.TaskStillRunningText)
                End Select
            End SyncLock
            If result.Result Then
                ' Cleanup the myriad task resources
                If tsk IsNot Nothing Then Await tsk.CleanupTaskAsync()
                RaiseEvent TasksRemoved(Me, New MyriadTaskEventArgs({tsk}))
            End If
            Return result
        End Function

#End Region

#Disable Warning SA1642 ' Constructor summary documentation should begin with standard text

        ''' <summary>Task Status changed</summary>
        ''' <param name="sender">The task calling this function</param>
        ''' <param name="e">The event args with the new task status</param>
        Public Async Sub TaskStatusChanged(sender As MyriadTaskBase, e As MyriadTaskStatusEventArgs) Implements IMyriadTaskManager.TaskStatusChanged
#Enable Warning SA1642 ' Constructor summary documentation should begin with standard text

            Select Case e.Status
                Case MyriadTaskBase.TaskStatusEnum.Created, MyriadTaskBase.TaskStatusEnum.Preparing
                Case MyriadTaskBase.TaskStatusEnum.Prepared
                    ' Only tasks whose preparation is not synchronous are started here.
                    If Not sender.PrepareTaskIsSynchronous Then sender.StartTask()
                Case MyriadTaskBase.TaskStatusEnum.Faulted
                    ' A Nothing login name is logged as an empty string.
                    _AppLog?.Add(New AppLogItemStruct(AppLogItemStruct.SourceTypeEnum.System, "", $"'{If(sender.CreatorLoginName, "")}': {Localisation.My.Resources.GeneralResources.FaultedUpperText}: {sender.Title} {sender.SubTitle} {sender?.TaskResult?.ToString()}"))
                    ' RemoveTaskAsync accepts Faulted, Finished and Cancelled tasks, so automatic
                    ' removal fails only if the task has already left the list.
                    If sender.AutoRemoveOnFailed Then Await RemoveTaskAsync(sender.TaskGuid)
                Case MyriadTaskBase.TaskStatusEnum.Finished
                    _AppLog?.Add(New AppLogItemStruct(AppLogItemStruct.SourceTypeEnum.System, "", $"'{If(sender.CreatorLoginName, "")}': {Localisation.My.Resources.GeneralResources.FinishedText} {sender.Title} {sender.SubTitle} - {"Result"}: {sender?.TaskResult?.ToString()}"))
                    If sender.AutoRemoveOnCompletion Then Await RemoveTaskAsync(sender.TaskGuid)
                Case MyriadTaskBase.TaskStatusEnum.Cancelled
                    _AppLog?.Add(New AppLogItemStruct(AppLogItemStruct.SourceTypeEnum.System, "", $"'{If(sender.CreatorLoginName, "")}': {Localisation.My.Resources.GeneralResources.CancelledUpperText}: {sender.Title} {sender.SubTitle} {sender?.TaskResult?.ToString()}"))
                    If sender.AutoRemoveOnCancelled Then Await RemoveTaskAsync(sender.TaskGuid)
            End Select
        End Sub

#Region "Setup the task schedules"

        ''' <summary>
        ''' Startup the task scheduler with a reference to the database and access to the other databases
        ''' and the Switcher
        ''' </summary>
        ''' <param name="database">A reference to the database (so tasks can access the data in it)</param>
        ''' <param name="directoryDatabase">The directory database (needed to send out news alerts)</param>
        ''' <param name="sendOutputToConsole">True to also display the output to the console</param>
        Public Async Function StartupTaskSchedulerAsync(database As MyriadDatabase,
                                                        directoryDatabase As DirectoryDatabase,
                                                        sendOutputToConsole As Boolean) As Task(Of BooleanResult)
            ' Quartz scheduler
            BRDebug.EnterMethod2(DebugMode.Info, "")
            ' This must be set before the load at the next step, because
            ' LoadMyriadTasksFromDatabaseAsync refuses to run while it is False.
            _TaskSchedulerStarted = True
            _SendOutputToConsole = sendOutputToConsole

            _MyriadDatabase = database
            _DirectoryDatabase = directoryDatabase

            Try
                ' The Quartz log provider is process-wide, so this affects all Quartz logging, not
                ' only this scheduler.
                If sendOutputToConsole Then LogProvider.SetCurrentLogProvider(New ConsoleLogProvider())

                _TaskFactory = New StdSchedulerFactory()
                _TaskScheduler = Await _TaskFactory.GetScheduler()

                ' Provide access to data needed in the execute functions
                _TaskScheduler.Context.Put("TaskManager", Me)
                _TaskScheduler.Context.Put("MyriadDatabase", _MyriadDatabase)
                _TaskScheduler.Context.Put("DirectoryDatabase", _DirectoryDatabase)
                ' Load the until now 'inactive' myriad tasks
                Dim loadMyriadTasksResult = Await LoadMyriadTasksFromDatabaseAsync(True)
                ' A Nothing result or an empty message compares as not greater than "" and counts
                ' as success. Only a non-empty message stops startup.
                If loadMyriadTasksResult?.FailOrExceptionMessage > "" Then Return loadMyriadTasksResult

                ' In Azure mode no SQL watcher is set up, so table changes are picked up only by
                ' an explicit reload.
                If Not AzureMethods.AzureStorage.IsConnected Then
                    ' Setup database monitoring
                    Await SetupDatabaseWatcherAsync(database.LocationId)
                End If

                ' Start it all up
                Await _TaskScheduler.Start()
                Return New BooleanResult(True)

            Catch ex As Exception
                Dim errorResult = BRDebug.ReportError(My.Resources.DatabaseResources.LoadingTaskSchedulerText, ex, True)
                If _SendOutputToConsole Then
                    Console.WriteLine()
                    Console.ForegroundColor = ConsoleColor.Red
                    Console.WriteLine(errorResult)
                    Console.ResetColor()
                End If
                Return New BooleanResult(errorResult, ex)
            Finally
                BRDebug.ExitMethod2(DebugMode.Info, "")
            End Try
        End Function

        ''' <summary>
        ''' (Re)loads the new table of tasks and start the watcher thread
        ''' </summary>
        Public Async Function LoadMyriadTasksFromDatabaseAsync(taskManagerStarting As Boolean) As Task(Of BooleanResult)
            BRDebug.EnterMethod2(DebugMode.Info, "")

            If Not _TaskSchedulerStarted Then
                BRDebug.ExitMethod2(DebugMode.Info, "Not running")
                Return New BooleanResult(False) With {.FailMessage = "The Scheduled Myriad Task system is not available in this version of Remote Edit Server"}
            End If

            Try
                ' Get a reference to all of the 'scheduled' Myriad Tasks
                Dim result = Await _MyriadDatabase.MyriadTasksStorage.ReadAllMyriadTasksAsync(New MyriadTaskStorage.ReadAllTaskParams With {.IsEnabled = True})
                If result?.FailOrExceptionMessage > "" Then
                    BRDebug.Append(String.Format("failed to read tasks '{0}'", result.FailOrExceptionMessage))
                    Return New BooleanResult(result)
                End If

                ' This only runs after a successful read, so a failed read leaves the previous
                ' schedule in place. Clearing first removes the existing "J"/"T" identities.
                ' Without it, Quartz rejects the second ScheduleJob for the same key on a reload.
                Await _TaskScheduler.Clear()

                ' Wipe the cache of tasks if any exist
                _MyriadDatabase.NotificationManager.ClearDatabaseInfoCache()

                Dim scheduledTasks As New List(Of MyriadTaskInfo)
                ' Get a list of myriad tasks to schedule
                If (result?.Result IsNot Nothing) Then
                    For Each mti In result.Result
                        If _SendOutputToConsole Then
                            Console.ForegroundColor = ConsoleColor.Green
                            Console.WriteLine(My.Resources.TaskResources.AddingMyriadTaskColon0Text, mti.Summary)
                            Console.ResetColor()
                        End If
                        Try
                            ' The job key is "J" plus the reference and the trigger key is "T"
                            ' plus the reference. TriggerMyriadTaskAsync rebuilds the same "J"
                            ' key, so the two places must stay in step.
                            Dim refStr As String = mti.Reference.ToInvariantString()
                            ' Create the Myriad Task Wrapper Job
                            Dim job = JobBuilder.Create(Of MyriadTaskWrapperJob)().WithIdentity("J" & refStr).DisallowConcurrentExecution(True).Build()
                            ' pass details about the myriad task
                            job.JobDataMap.Put("TaskInfo", mti)

                            Try
                                ' Trigger the job to run on the specified schedule
                                Dim trigger = TriggerBuilder.Create() _
                                    .WithIdentity("T" & refStr) _
                                    .StartNow() _
                                    .WithCronSchedule(mti.SchedulePattern) _
                                    .Build()

                                Await _TaskScheduler.ScheduleJob(job, trigger)

                                ' RunAtStartup is honoured only on the first load. Reloads caused
                                ' by table changes pass False, so they never fire a task early.
                                If taskManagerStarting AndAlso mti.RunAtStartup Then
                                    ' Trigger job via Task Scheduler (async)
                                    Await _TaskScheduler.TriggerJob(job.Key)
                                End If
                            Catch ex As Exception
                                Dim errorResult = BRDebug.ReportError(String.Format("processing the 'cron expression' times that the Myriad Task '{0}' is scheduled to run ", mti.ToString()), ex, True)
                                _MyriadDatabase.MyriadTasksStorage.SetTaskStatusAsync(mti, New MyriadTaskStorage.SetStatusParams(Nothing, Nothing, MyriadTaskBase.TaskStatusEnum.Faulted, errorResult), True)
                                If _SendOutputToConsole Then
                                    Console.WriteLine()
                                    Console.ForegroundColor = ConsoleColor.Red
                                    Console.WriteLine(errorResult)
                                    Console.ResetColor()
                                End If

                            End Try
                        Catch ex As Exception
                            Dim errorResult = BRDebug.ReportError(String.Format("scheduling the Myriad Task '{0}' to run ", mti.ToString()), ex, True)
                            _MyriadDatabase.MyriadTasksStorage.SetTaskStatusAsync(mti, New MyriadTaskStorage.SetStatusParams(Nothing, Nothing, MyriadTaskBase.TaskStatusEnum.Faulted, errorResult), True)
                            If _SendOutputToConsole Then
                                Console.WriteLine()
                                Console.ForegroundColor = ConsoleColor.Red
                                Console.WriteLine(errorResult)
                                Console.ResetColor()
                            End If

                        End Try
                        ' Tasks whose schedule failed are still added, so ScheduledMyriadTasks and
                        ' the task count statistic include them even though no trigger exists for
                        ' them.
                        scheduledTasks.Add(mti)
                    Next mti
                End If

                ' Set up the local list of tasks
                ScheduledMyriadTasks = scheduledTasks

                ' Send the original - first run
                SendStatistics(True)

                Return New BooleanResult(True)

            Catch ex As Exception
                Dim errorResult = BRDebug.ReportError("loading the task scheduler", ex, True)
                Return New BooleanResult(errorResult, ex)
            Finally
                BRDebug.ExitMethod2(DebugMode.Info, "")
            End Try
        End Function

#End Region

#Region "Shutdown Task Scheduler"

        Public Async Function ShutdownTaskSchedulerAsync() As Task(Of VoidResult)
            BRDebug.EnterMethod2(DebugMode.Info, "")
            If Not _TaskSchedulerStarted Then
                BRDebug.ExitMethod2(DebugMode.Info, "Not running")
                Return New VoidResult()
            End If
            ' The flag is cleared first, so a reload that starts during shutdown returns the "not
            ' available" result.
            _TaskSchedulerStarted = False
            Try
                ' Stop database monitoring
                ShutdownDatabaseWatcher()

                If _TaskScheduler IsNot Nothing Then
                    BRDebug.Append("Shutting down TaskScheduler")
                    Await _TaskScheduler.Shutdown()
                    ' Setting this to Nothing makes TriggerMyriadTaskAsync refuse requests and the
                    ' notification handler stop listening.
                    _TaskScheduler = Nothing
                End If

                If _TaskFactory IsNot Nothing Then
                    BRDebug.Append("Shutting down TaskFactory")
                    _TaskFactory = Nothing
                End If

                Return New VoidResult()

            Catch ex As Exception
                Dim errorResult = BRDebug.ReportError("shutting down the task scheduler", ex, True)
                Return New VoidResult(errorResult, ex)
            Finally
                BRDebug.ExitMethod2(DebugMode.Info, "")
            End Try
        End Function

#End Region

        ''' <summary>
        ''' Trigger Myriad Task to run now
        ''' </summary>
        ''' <param name="taskReference">The task reference</param>
        ''' <returns>Success or otherwise</returns>
        Public Async Function TriggerMyriadTaskAsync(taskReference As Integer) As Task(Of BooleanResult)
            BRDebug.EnterMethod2(DebugMode.Info, "")
            Try

                Dim result As IJobDetail
                ' This is Nothing before startup and after ShutdownTaskSchedulerAsync.
                If _TaskScheduler Is Nothing Then
                    BRDebug.Append("TaskScheduler not created")
                    Return New BooleanResult() With {.FailMessage = My.Resources.DatabaseResources.TaskSchedulerNotRunningText}
                Else
                    ' Trigger job via Task Scheduler (async)
                    Dim job As New JobKey("J" & taskReference.ToInvariantString())
                    result = Await _TaskScheduler.GetJobDetail(job)
                    If result Is Nothing Then
                        BRDebug.Append("Task not found")
                        Return New BooleanResult() With {.FailMessage = My.Resources.DatabaseResources.MyriadTaskCouldNotBeFoundText}
                    End If
                    Dim runningJobs = Await _TaskScheduler.GetCurrentlyExecutingJobs()
                    ' With DisallowConcurrentExecution set, a manual trigger during a run would
                    ' wait and fire afterwards. This check refuses the request instead.
                    If runningJobs.Any(Function(context) context.JobDetail.Key.Equals(result.Key)) Then
                        BRDebug.Append("Task is currently running")
                        Return New BooleanResult() With {.FailMessage = My.Resources.DatabaseResources.MyriadTaskAlreadyRunningText}
                    End If
                    Await _TaskScheduler.TriggerJob(job)

                    Try
                        ' A failure while recording the metric does not fail the trigger. This
                        ' includes the case where ScheduledMyriadTasks is Nothing.
                        _MetricWatcher.TrackEvent("TriggerMyriadTask", GetPropertiesFromPairsArray("TaskType", ScheduledMyriadTasks.FirstOrDefault(Function(info) info.Reference = taskReference)?.TaskType), Nothing)
                    Catch ex As Exception
                        ' Do nothing
                    End Try

                End If
                Return BooleanResult.TrueResult
            Catch ex As Exception

                Dim errorResult = BRDebug.ReportError($"triggering the Myriad Task {taskReference}", ex, True)
                Return New BooleanResult(errorResult, ex)
            Finally
                BRDebug.ExitMethod2(DebugMode.Info, "")
            End Try
        End Function

        ''' <summary>
        ''' Setup monitoring of changes to the enabled MyriadTasks in the database (for this location)
        ''' </summary>
        ''' <param name="locationId">The location of the tasks to monitor</param>
        ''' <returns>True if the database notification has been set up</returns>
        Public Async Function SetupDatabaseWatcherAsync(locationId As Integer) As Task(Of BooleanResult)
            If AzureMethods.AzureStorage.IsConnected Then
                Return New BooleanResult() With {.FailMessage = My.Resources.DatabaseResources.NotSupportedInAzureModeText}
            End If

            Dim notification As New SqlNotification("MyriadTasks", _MyriadDatabase.GetDatabaseConnectionString(), True)
            ' Rows with LocationId 0 are watched along with this location's own rows. Only enabled
            ' rows are included.
            Dim notificationParams As New SqlNotification.NotificationParams("SELECT dbo.MyriadTasks.Reference,dbo.MyriadTasks.LastModifiedDateUtc FROM dbo.MyriadTasks WHERE dbo.MyriadTasks.IsEnabled=1 AND (dbo.MyriadTasks.LocationId=0 Or dbo.MyriadTasks.LocationId=@LocationId)",
                                                                              New List(Of SqlNotification.NotificationParameter) From {New SqlNotification.NotificationParameter("@LocationId", locationId)})
            ' ConfigureAwait(False) lets the rest of this method, including the assignment below,
            ' run off the caller's thread.
            If Not Await notification.SetupNotificationAsync(notificationParams).ConfigureAwait(False) Then
                Return New BooleanResult() With {.FailMessage = My.Resources.TaskResources.FailedToSetupDatabaseNotificationForTaskChangesText}
            End If

            ' The field is assigned only after setup succeeds. Assigning a WithEvents field
            ' attaches the Handles handler below.
            _SqlNotification = notification
            Return New BooleanResult(True)
        End Function

        ''' <summary>
        ''' The MyriadTasks table has changed - reload the tasks and listen for the next change
        ''' </summary>
        ''' <param name="sender">The database notification</param>
        ''' <param name="e">Not used</param>
        Private Async Sub _SqlNotification_NotificationTriggered(sender As SqlNotification, e As SqlNotificationEventArgs) Handles _SqlNotification.NotificationTriggered
            ' Once the scheduler has been shut down, a late notification stops listening instead
            ' of reloading.
            If _TaskScheduler Is Nothing Then
                sender?.StopNotification()
            Else
                Await LoadMyriadTasksFromDatabaseAsync(False)
                ' Listening restarts only after the reload has finished.
                Await sender.StartNotificationAsync()
            End If
        End Sub

    End Class

End Namespace
