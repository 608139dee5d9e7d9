' Provides the abstract base for long-running Myriad tasks. It holds the task's lifecycle status,
' timestamps, creator details, progress tracker and cancellation source, and reports each change
' to bound views, to an optional callback object and to an IMyriadTaskManager. A caller builds a
' task, calls PrepareTaskAsync while it is Created, which runs the subclass's DoPrepareWorkAsync,
' and calls StartTask once the status is Prepared. StartTask runs DoTaskWorkAsync on the thread
' pool and returns at once. Status changes that need side effects go through
' SetStatusWithException, which stamps the times, records metrics, cancels the token on Cancelling
' and notifies the callback and the manager.
Imports System.ComponentModel
Imports System.Runtime.Serialization
Imports Newtonsoft.Json
Imports GaldeLio.Common6
Imports GaldeLio.Common6.Metrics
Imports GaldeLio.Directory6
Imports GaldeLio.MyriadMediaEngineCore6

Namespace MyriadTasks

    ''' <summary>
    ''' Data contract serialization only creates these concrete subclasses where a MyriadTaskBase is
    ''' declared because each one is listed here. A new task type has to be added to this list
    ''' before it can be serialized through the base type.
    ''' </summary>
    <KnownType(GetType(ExampleMyriadTask))>
    <KnownType(GetType(AutoScheduleMyriadTask))>
    <KnownType(GetType(UnScheduleMyriadTask))>
    <KnownType(GetType(ScheduleAdvertsMyriadTask))>
    <KnownType(GetType(RemoveAdvertsFromLogMyriadTask))>
    <KnownType(GetType(MassChangeMyriadTask))>
    <KnownType(GetType(ImportMediaMyriadTask))>
    <KnownType(GetType(ImporterGroupMyriadTask))>
    <KnownType(GetType(InstallMediaPackMyriadTask))>
    <KnownType(GetType(DeleteMediaItemMyriadTask))>
    <KnownType(GetType(ExportPlayLogsMyriadTask))>
    <KnownType(GetType(GenerateAiVoiceLinksMyriadTask))>
    <KnownType(GetType(HttpRequestMyriadTask))>
    <KnownType(GetType(LogHourMixdownMyriadTask))>
    <KnownType(GetType(UpdateLogWithListenerRequestsMyriadTask))>
    <KnownType(GetType(ExportMediaItemMyriadTask))>
    <KnownType(GetType(ProcessMediaItemMyriadTask))>
    <KnownType(GetType(PublishLogHourToMixcloudMyriadTask))>
    <KnownType(GetType(PublishItemToMixcloudMyriadTask))>
    <KnownType(GetType(CLAutoScheduleMyriadTask))>
    <KnownType(GetType(CLUnScheduleMyriadTask))>
    <KnownType(GetType(CLHousekeepingMyriadTask))>
    <KnownType(GetType(CLDatabaseMaintenanceMyriadTask))>
    <KnownType(GetType(CLGenerateAiVoiceLinkMyriadTask))>
    <KnownType(GetType(CLReplicateMyriadTask))>
    <KnownType(GetType(CLExportLogMyriadTask))>
    <KnownType(GetType(CopyLogHourMyriadTask))>
    <KnownType(GetType(RunProcessMyriadTask))>
    <KnownType(GetType(WatchMediaMyriadTask))>
    Public MustInherit Class MyriadTaskBase
        Implements INotifyPropertyChanged, IDisposable


        ''' <summary>
        ''' The intended order is Created, Preparing, Prepared, Starting, Running, then one of
        ''' Finished, Cancelled or Faulted, with Cancelling between a live state and Cancelled.
        ''' Nothing in this class sets Prepared, so a subclass's preparation has to set it before
        ''' StartTask will accept the task.
        ''' </summary>
        Public Enum TaskStatusEnum
            Created
            Preparing
            Prepared
            Starting
            Running
            Finished
            Cancelling
            Cancelled
            Faulted
        End Enum


#Region "Properties"

#Region "Notify Property events"

        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

        ''' <summary>
        ''' This raises PropertyChanged and also copies Title into the progress tracker's caption.
        ''' That keeps the caption in step even when a subclass raises the Title notification
        ''' itself.
        ''' </summary>
        Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)

            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))

            Select Case propName
                Case NameOf(Title)
                    If _Progress IsNot Nothing Then

                        _Progress.MultiLineCaption = Title
                    End If
            End Select

        End Sub
#End Region
#Region "Task Reference"

        ''' <summary>
        ''' Its TrackEvent is called in SetStatusWithException once the task reaches Finished,
        ''' Cancelled or Faulted.
        ''' </summary>
        Private _Metrics As New ObjectWatcher(Me)

        ''' <summary>
        ''' Unlike most properties here, this one raises no change notification.
        ''' RunCommandLineToolAsync passes it to the command line tool so the tool can find the
        ''' matching task record.
        ''' </summary>
        Private _TaskReference As Int32


        ''' <summary>
        ''' The task reference. If this matches any database tasks, it MUST equal the id of the task in the task queue db.
        ''' </summary>
        ''' <returns></returns>
        Public Property TaskReference() As Int32
            Get
                Return _TaskReference
            End Get
            Set(ByVal value As Int32)
                _TaskReference = value
            End Set
        End Property

#End Region 'Task Reference
#Region "Dates"

        ''' <summary>
        ''' This is left out of both serializers. When it is set, SetProgress marshals progress
        ''' updates onto this dispatcher's thread; when it is Nothing, they run on the caller's
        ''' thread.
        ''' </summary>
        <IgnoreDataMember> <JsonIgnore>
        Public Dispatcher As System.Windows.Threading.Dispatcher

        ''' <summary>
        ''' Stamped once, when the instance is constructed, and never changed afterwards.
        ''' </summary>
        Private ReadOnly _CreatedDateTimeUtc As Date = Date.UtcNow
        Public ReadOnly Property CreatedDateTimeUtc As Date
            Get
                Return _CreatedDateTimeUtc
            End Get
        End Property

        Private _StartedDateTimeUtc As Date?
        Public Property StartedDateTimeUtc As Date?
            Get
                Return _StartedDateTimeUtc
            End Get
            Set(ByVal value As Date?)
                ' While no start time is held, every assignment is stored and notified, including
                ' an assignment of Nothing. After that, only a different value gets through.
                If _StartedDateTimeUtc.HasValue = False OrElse _StartedDateTimeUtc.Equals(value) = False Then
                    _StartedDateTimeUtc = value
                    NotifyPropertyChanged(NameOf(StartedDateTimeUtc))
                End If
            End Set
        End Property

        Private _CompletedDateTimeUtc As Date?
        Public Property CompletedDateTimeUtc As Date?
            Get
                Return _CompletedDateTimeUtc
            End Get
            Set(ByVal value As Date?)
                ' Follows the same rule as StartedDateTimeUtc: while the field is empty every
                ' assignment notifies, and afterwards only a changed value does.
                If _CompletedDateTimeUtc.HasValue = False OrElse _CompletedDateTimeUtc.Equals(value) = False Then
                    _CompletedDateTimeUtc = value
                    NotifyPropertyChanged(NameOf(CompletedDateTimeUtc))
                End If
            End Set
        End Property

#End Region 'Dates
#Region "Task Guid"

        ''' <summary>
        ''' Unique identifier of this task instance.
        ''' </summary>
        ''' <remarks></remarks>
        Public ReadOnly Property TaskGuid() As Guid = Guid.NewGuid()


#End Region 'Task Guid
#Region "Creator"
        ''' <summary>
        ''' Filled from the creator in the constructor. The value is copied onto each directory
        ''' event written by this task.
        ''' </summary>
        Private _CreatorContactReference As Int32
        Public Property CreatorContactReference() As Int32
            Get
                Return _CreatorContactReference
            End Get
            Set(ByVal value As Int32)
                If _CreatorContactReference.Equals(value) = False Then
                    _CreatorContactReference = value
                    NotifyPropertyChanged(NameOf(CreatorContactReference))
                End If
            End Set
        End Property

        Private _CreatorConnectionId As String
        Public Property CreatorConnectionId() As String
            Get
                Return _CreatorConnectionId
            End Get
            Set(ByVal value As String)
                ' A Nothing field always accepts the new value and notifies. Otherwise
                ' String.Equals decides, so the comparison is case-sensitive.
                If _CreatorConnectionId Is Nothing OrElse _CreatorConnectionId.Equals(value) = False Then
                    _CreatorConnectionId = value
                    NotifyPropertyChanged(NameOf(CreatorConnectionId))
                End If
            End Set
        End Property

        Private _CreatorLoginName As String
        Public Property CreatorLoginName() As String
            Get
                Return _CreatorLoginName
            End Get
            Set(ByVal value As String)
                If _CreatorLoginName Is Nothing OrElse _CreatorLoginName.Equals(value) = False Then
                    _CreatorLoginName = value
                    NotifyPropertyChanged(NameOf(CreatorLoginName))
                End If
            End Set
        End Property

#End Region
#Region "Database"
        ''' <summary>
        ''' These references come only from the three-argument constructor, so with the
        ''' parameterless one they stay Nothing.
        ''' </summary>
        <IgnoreDataMember> <JsonIgnore>
        Public ReadOnly MyriadDatabase As MyriadDatabase

        <IgnoreDataMember> <JsonIgnore>
        Protected ReadOnly DirectoryDatabase As DirectoryDatabase

        ''' <summary>
        ''' The log entry is written only when a directory database was supplied. Notes are prefixed
        ''' with the current Title, and the creator's login and reference are stamped on the entry.
        ''' The returned task from AddEventAsync is not awaited, so this method returns without
        ''' waiting for the write.
        ''' </summary>
        Protected Sub LogToDirectory(ByVal message As String, Optional ByVal mediaId As Integer = 0, Optional ByVal status As DirectoryEventStatusEnum = DirectoryEventStatusEnum.Information)

            If DirectoryDatabase IsNot Nothing Then

                Dim log As New EventItem With {
                    .Notes = $"{Title} - {message}",
                    .ApplicationAreaId = CType(DirectoryMasterApplicationEnum.AudioIngester, Integer),
                    .EventDateUtc = Date.UtcNow
                }
                ' Zero and negative ids mean "no media item", so ItemReference1 is left unset for
                ' them.
                If mediaId > 0 Then
                    log.ItemReference1 = mediaId.ToInvariantString
                End If
                log.ContactLoginName = CreatorLoginName
                log.ContactReference = CreatorContactReference
                log.Status = status
                DirectoryDatabase?.AddEventAsync(log)

            End If

        End Sub

        <IgnoreDataMember> <JsonIgnore>
        Protected ReadOnly MyriadUser As MyriadUser

        ''' <summary>
        ''' Set to true if you want to have log entries from the MyriadDatabase object written to the existing Directory Object. You'll need to initialize the class
        ''' 1ST, then write the events out to the Directory Database later...
        ''' </summary>
        ''' <returns></returns>
        Public Property WriteEventsToDirectory As Boolean
            Get
                Return _WriteEventsToDirectory
            End Get
            Set(value As Boolean)

                ' Only a real change is acted on, so assigning the current value again neither
                ' attaches a handler twice nor raises a notification.
                If _WriteEventsToDirectory.Equals(value) = False Then

                    _WriteEventsToDirectory = value

                    If value = True Then

                        ' The _HasMyriadDatabaseEventHandler flag keeps AddHandler from running
                        ' twice for the same database. Running it twice would forward every
                        ' database event to the directory twice.
                        If _HasMyriadDatabaseEventHandler = False AndAlso MyriadDatabase IsNot Nothing Then
                            _HasMyriadDatabaseEventHandler = True
                            AddHandler MyriadDatabase.LogActionEvent, AddressOf MyriadDatabaseLogActionEventHandler
                        End If

                    Else

                        ' Detaching happens only if a handler was attached earlier. This is how
                        ' CleanupTaskAsync stops forwarding database events.
                        If _HasMyriadDatabaseEventHandler = True AndAlso MyriadDatabase IsNot Nothing Then
                            RemoveHandler MyriadDatabase.LogActionEvent, AddressOf MyriadDatabaseLogActionEventHandler
                            _HasMyriadDatabaseEventHandler = False
                        End If

                    End If

                    NotifyPropertyChanged(NameOf(WriteEventsToDirectory))

                End If
            End Set
        End Property

        Private _WriteEventsToDirectory As Boolean
        Private _HasMyriadDatabaseEventHandler As Boolean

        ''' <summary>
        ''' Events are silently skipped when no directory was passed to the constructor. Creator
        ''' details overwrite whatever the database put on the
        ''' event.
        ''' </summary>
        Private Sub MyriadDatabaseLogActionEventHandler(database As MyriadDatabase, logItem As EventItem)

            ' These two assignments change the EventItem the database raised, so the same object
            ' carries the creator details afterwards.
            logItem.ContactLoginName = CreatorLoginName
            logItem.ContactReference = CreatorContactReference
            DirectoryDatabase?.AddEventAsync(logItem)

        End Sub

#End Region 'Database
#Region "Summary"
        ''' <summary>
        ''' Builds the text from the creator's login (if any) and the SubTitle, plus at most one
        ''' bracketed state word. VB string comparison treats Nothing as empty, so a Nothing login
        ''' takes the Else branch. For example, a Finished task with AutoRemoveOnCompletion False
        ''' reads as login, " - ", subtitle and then the completed text; with AutoRemoveOnCompletion
        ''' True it gets no suffix.
        ''' </summary>
        Public ReadOnly Property Summary As String
            Get

                Dim taskSummary = ""
                If CreatorLoginName > "" Then
                    taskSummary = $"{CreatorLoginName} - {SubTitle}"
                Else
                    taskSummary = $"{SubTitle}"
                End If

                ' Cancelling always gets its suffix. Each final state gets its suffix only when
                ' the matching AutoRemove flag is False, because a task that is kept in view needs
                ' to show how it ended.
                If Status = TaskStatusEnum.Cancelling Then

                    taskSummary += $" {Global.GaldeLio.Localisation.My.Resources.GeneralResources.CancellingWithBracketsText}"

                ElseIf AutoRemoveOnCancelled = False AndAlso Status = TaskStatusEnum.Cancelled Then

                    taskSummary += $" {Global.GaldeLio.Localisation.My.Resources.GeneralResources.CancelledWithBracketsText}"

                ElseIf AutoRemoveOnCompletion = False AndAlso Status = TaskStatusEnum.Finished Then

                    taskSummary += $" {Global.GaldeLio.Localisation.My.Resources.GeneralResources.CompletedWithBracketsText}"

                ElseIf AutoRemoveOnFailed = False AndAlso Status = TaskStatusEnum.Faulted Then

                    taskSummary += $" {Global.GaldeLio.Localisation.My.Resources.GeneralResources.FailedWithBracketsText}"

                End If
                Return taskSummary

            End Get
        End Property

        Private _Title As String

        Public Property Title() As String
            Get
                Return _Title

            End Get
            Protected Set(ByVal value As String)
                ' After storing the new title, the setter pushes it into the progress tracker's
                ' caption before raising the notification. NotifyPropertyChanged then sets the
                ' caption a second time.
                If _Title Is Nothing OrElse _Title.Equals(value) = False Then
                    _Title = value

                    If _Progress IsNot Nothing Then

                        _Progress.MultiLineCaption = _Title
                    End If

                    NotifyPropertyChanged(NameOf(Title))
                End If
            End Set
        End Property

        Private _SubTitle As String

        Public Property SubTitle() As String
            Get
                Return _SubTitle

            End Get
            Protected Set(ByVal value As String)
                If _SubTitle Is Nothing OrElse _SubTitle.Equals(value) = False Then
                    _SubTitle = value
                    NotifyPropertyChanged(NameOf(SubTitle))
                End If
            End Set
        End Property

        ''' <summary>
        ''' Assigns Title first and then SubTitle, so each one raises its own change notification.
        ''' </summary>
        Public Sub SetTitling(ByVal newTitle As String, ByVal newSubTitle As String)

            Title = newTitle
            SubTitle = newSubTitle

        End Sub

#End Region
#Region "Completed when?"

        ''' <summary>
        ''' How long has the task been active?
        ''' </summary>
        ''' <returns></returns>
        Public ReadOnly Property RunDuration As TimeSpan?
            Get
                ' SetStatusWithException stamps StartedDateTimeUtc before it sets Running, so the
                ' start time is present while Running. Subtracting a nullable date gives a
                ' nullable TimeSpan, which is Nothing if no start was recorded.
                Select Case Status
                    Case TaskStatusEnum.Running
                        Return Date.UtcNow - StartedDateTimeUtc
                    Case TaskStatusEnum.Finished

                        ' CompletedDateTimeUtc is stamped before Status becomes Finished, so Value
                        ' is available here. For example, a start 90 seconds before completion
                        ' gives 00:01:30.
                        Return CompletedDateTimeUtc.Value - StartedDateTimeUtc


                    Case Else
                        Return New TimeSpan?

                End Select
            End Get
        End Property

#End Region
#Region "Can be cancelled"

        Public Property CanBeCancelled As Boolean = True

#End Region
#Region "Auto-Remove"

        ''' <summary>
        ''' These three flags choose whether a task in that final state is expected to drop out of
        ''' view. They also decide whether Summary adds a bracketed state word.
        ''' </summary>
        Public Overridable Property AutoRemoveOnCancelled As Boolean = True

        Public Overridable Property AutoRemoveOnCompletion As Boolean = True

        Public Overridable Property AutoRemoveOnFailed As Boolean = True

#End Region
#Region "Cancellation check"

        ''' <summary>
        ''' Subclass work should call this between steps. The token is cancelled only when the
        ''' status is moved to Cancelling through SetStatusWithException, so that is what makes this
        ''' throw.
        ''' </summary>
        Protected Sub ThrowIfCancelled()

            If _CancellationTokenSource.IsCancellationRequested Then
                Throw New TaskCanceledException()
            End If

        End Sub

#End Region
#Region "Prepare to start"

        ''' <summary>
        ''' Indicates if we want to call DoPrepareWorkAsync asynchronously or synchronously.
        ''' </summary>
        ''' <returns></returns>
        Public Overridable ReadOnly Property PrepareTaskIsSynchronous As Boolean = True

        ''' <summary>
        ''' Set by PrepareTaskAsync and cleared in Dispose. Status and progress changes are reported
        ''' to it.
        ''' </summary>
        <IgnoreDataMember> <JsonIgnore>
        Protected TaskManager As IMyriadTaskManager

        Private ReadOnly _CancellationTokenSource As New Threading.CancellationTokenSource

        <IgnoreDataMember> <JsonIgnore>
        Protected ReadOnly CancellationToken As Threading.CancellationToken = _CancellationTokenSource.Token

        ''' <summary>
        ''' Holds the task returned by Task.Run. The asynchronous prepare path stores its task here,
        ''' and StartTask then overwrites it with the work task.
        ''' </summary>
        Private _TaskWorkload As Task(Of BooleanResult)

#End Region
#Region "Task"

        ''' <summary>
        ''' The task which is actually running if the worker method here is asychronous.
        ''' </summary>
        ''' <returns></returns>
        Public Function GetTaskWorkload() As Task(Of BooleanResult)
            Return _TaskWorkload
        End Function

#End Region
#Region "Cancelled"

        Private _IsCancelling As Boolean

        Public Property IsCancelling() As Boolean
            Get
                Return _IsCancelling
            End Get
            Protected Set(ByVal value As Boolean)
                If _IsCancelling.Equals(value) = False Then
                    _IsCancelling = value
                    NotifyPropertyChanged(NameOf(IsCancelling))
                End If
            End Set
        End Property

        Private _IsCancelled As Boolean

        Public Property IsCancelled() As Boolean
            Get
                Return _IsCancelled
            End Get
            Protected Set(ByVal value As Boolean)
                If _IsCancelled.Equals(value) = False Then
                    _IsCancelled = value
                    NotifyPropertyChanged(NameOf(IsCancelled))
                End If
            End Set
        End Property

#End Region

#Region "Status"

        Private _Status As TaskStatusEnum

        <Newtonsoft.Json.JsonConverter(GetType(Newtonsoft.Json.Converters.StringEnumConverter))>
        Public Property Status() As TaskStatusEnum
            Get
                Return _Status
            End Get
            Set(ByVal value As TaskStatusEnum)
                ' Assigning Status directly skips the side effects in SetStatusWithException. It
                ' also raises a Summary notification, because Summary's text depends on the
                ' status.
                If _Status.Equals(value) = False Then
                    _Status = value
                    NotifyPropertyChanged(NameOf(Status))
                    NotifyPropertyChanged(NameOf(Summary))
                End If
            End Set
        End Property

        Private _TaskResult As ResultBase

        Public Property TaskResult As ResultBase
            Get
                Return _TaskResult
            End Get
            Set(value As ResultBase)
                ' A Nothing result always accepts the new value. Otherwise Equals decides whether
                ' a notification is raised.
                If _TaskResult Is Nothing OrElse _TaskResult.Equals(value) = False Then
                    _TaskResult = value
                    NotifyPropertyChanged(NameOf(TaskResult))
                End If
            End Set
        End Property

        Protected Sub SetStatus(ByVal value As TaskStatusEnum)

            SetStatusWithException(value, Nothing)

        End Sub

        Private WithEvents _CommandLineProcess As Process

        ''' <summary>
        ''' Runs the command line tool for this task and waits for it to end; the tool reads the rest
        ''' of the task's settings from the task record named by /TaskReference, and its exit reports
        ''' the task Finished. When the tool can't be started, the task is Faulted with the failure as
        ''' its TaskResult.
        ''' </summary>
        Protected Async Function RunCommandLineToolAsync(commandLine As String) As Task(Of BooleanResult)
            ' The helper builds, but does not start, a process for the tool, identified by
            ' TaskReference and labelled with Title.
            Dim processResult As ObjectResult(Of Process) = DbCoreShared.CreateProcessForCommandLineTool(commandLine, TaskReference, Title)
            ' A non-empty failure or exception message means the process could not be built. In
            ' that case the task is Faulted and the same failure is stored as TaskResult and also
            ' returned.
            If processResult?.FailOrExceptionMessage() > "" Then
                Console.WriteLine(processResult?.FailOrExceptionMessage())
                SetStatusWithException(TaskStatusEnum.Faulted, processResult.Exception)
                TaskResult = New BooleanResult(processResult)
                Return New BooleanResult(processResult)
            End If
            SetStatus(TaskStatusEnum.Running)
            SetProgress(0)
            ' Storing the process in the WithEvents field wires its Exited event to
            ' _CommandLineProcess_Exited before Start is called.
            _CommandLineProcess = processResult.Result
            _CommandLineProcess.Start()
            ' The wait is tied to this task's cancellation token. True is returned after the tool
            ' exits, whatever its exit code is.
            Await ModGeneral.WaitForExitAsync(_CommandLineProcess, CancellationToken)
            Return BooleanResult.TrueResult
        End Function

        Private Sub _CommandLineProcess_Exited(sender As Object, e As EventArgs) Handles _CommandLineProcess.Exited
            SetStatus(TaskStatusEnum.Finished)
        End Sub

        ''' <summary>
        ''' Nothing happens when the status is unchanged, so repeated calls neither re-stamp times
        ''' nor re-send metrics or notifications. The side effects run in a fixed order: timestamps,
        ''' progress and metrics first, then Status, token cancellation, the IsCancelling and
        ''' IsCancelled flags, and last the callback and the manager.
        ''' </summary>
        Protected Sub SetStatusWithException(ByVal value As TaskStatusEnum, ByVal ex As Exception)

            If Status.Equals(value) = False Then

                Select Case value

                    Case TaskStatusEnum.Running

                        StartedDateTimeUtc = Date.UtcNow

                    ' Each final state stamps the completion time and forces progress to 100, so
                    ' an ended task never shows as part done.
                    Case TaskStatusEnum.Finished, TaskStatusEnum.Cancelled, TaskStatusEnum.Faulted

                        CompletedDateTimeUtc = Date.UtcNow
                        SetProgress(100)

                        If value = TaskStatusEnum.Faulted AndAlso ex IsNot Nothing Then
                            ___BRDebug.AppendException2(ex)
                        End If

                        Dim props As New Dictionary(Of String, String)
                        props("TaskType") = Me.GetType().Name
                        props("FinalStatus") = value.ToString()

                        Dim metric As New Dictionary(Of String, Double)
                        If StartedDateTimeUtc.HasValue Then
                            ' The duration is measured again from UtcNow, in milliseconds. For
                            ' example, a start 2.5 seconds earlier gives 2500. Without a start
                            ' time the metric is left out.
                            metric("timeTakenDuration") = (Date.UtcNow - StartedDateTimeUtc.Value).TotalMilliseconds
                        End If

                        ' Subclasses can add their own properties and measurements to the
                        ' TaskEnded event here before it is sent.
                        PopulateMetrics(props, metric)

                        _Metrics.TrackEvent("TaskEnded", props, metric)

                End Select

                ' Status is set only after the timestamps, so anything that reacts to the Status
                ' notification already sees the start or completion time.
                Status = value

                If value = TaskStatusEnum.Cancelling Then

                    ' The Parent Calling thread needs to check for cancel to see when we can eventually stop.
                    _CancellationTokenSource.Cancel()

                End If

                ' The two flags are derived from the new status, so leaving Cancelling or
                ' Cancelled clears them again.
                IsCancelling = (Status = TaskStatusEnum.Cancelling)
                IsCancelled = (Status = TaskStatusEnum.Cancelled)
                _Callback?.HandleStatusChange(Me, value)

                If ex Is Nothing Then
                    ' The exception, when there is one, travels to the manager on the event
                    ' arguments.
                    TaskManager?.TaskStatusChanged(Me, New MyriadTaskStatusEventArgs(value))
                Else
                    TaskManager?.TaskStatusChanged(Me, New MyriadTaskStatusEventArgs(value) With {.Exception = ex})
                End If

            End If

        End Sub

        ''' <summary>
        ''' By default this adds nothing.
        ''' </summary>
        Protected Overridable Sub PopulateMetrics(ByVal props As Dictionary(Of String, String), ByVal metrics As Dictionary(Of String, Double))

            'Nothing Needed here.

        End Sub

#End Region
#Region "Progress"

        ''' <summary>
        ''' Sets the task's progress value. 0-100 inclusive.
        ''' </summary>
        ''' <param name="progress"></param>
        ''' <remarks></remarks>
        Protected Sub SetProgress(ByVal progress As Single)

            ' InvokeAsync only queues the update on the dispatcher's thread, so the tracker and
            ' the manager may see the change after this method has returned.
            If Dispatcher IsNot Nothing Then

                Dispatcher.InvokeAsync(
                    Sub()

                        If Me.Progress IsNot Nothing Then
                            Me.Progress.CurrentActionProgress = progress
                        End If

                        ' CInt rounds half to even. For example, 50.5 reaches the manager as 50,
                        ' while the tracker keeps 50.5.
                        TaskManager?.TaskProgressChanged(Me, New ProgressChangedEventArgs(CInt(progress), Nothing))

                    End Sub)

            Else

                ' Without a dispatcher, the update runs on the caller's thread, and any exception
                ' from the tracker or the manager is swallowed here.
                Try
                    If Me.Progress IsNot Nothing Then
                        Me.Progress.CurrentActionProgress = progress
                    End If

                    TaskManager?.TaskProgressChanged(Me, New ProgressChangedEventArgs(CInt(progress), Nothing))

                Catch ex As Exception
                    'werd, but just in case...
                End Try

            End If

        End Sub

        ''' <summary>
        ''' Because this is WithEvents, assigning a new tracker through Progress moves the three
        ''' handlers below onto it. Assigning Nothing, as Dispose does, detaches them.
        ''' </summary>
        Private WithEvents _Progress As New ProgressClassTracker
        Public Property Progress As ProgressClassTracker
            Get
                Return _Progress
            End Get
            Set(ByVal value As ProgressClassTracker)
                If _Progress Is Nothing OrElse _Progress.Equals(value) = False Then
                    _Progress = value
                    NotifyPropertyChanged(NameOf(Progress))
                End If
            End Set
        End Property

        ''' <summary>
        ''' Forwards caption changes to the callback and then to the overridable
        ''' OnProgressCaptionChanged hook.
        ''' </summary>
        Private Sub _Progress_CurrentActionCaptionChangedEvent(ByVal sender As ProgressClass, ByVal e As String) Handles _Progress.CurrentActionCaptionChangedEvent
            _Callback?.HandleCurrentActionCaptionChangedEvent(Me, sender, e)
            OnProgressCaptionChanged(sender, e)

        End Sub

        Private Sub _Progress_ActionAdded(sender As ProgressClass, action As ProgressItem) Handles _Progress.ActionAdded
            _Callback?.HandleActionAdded(Me, sender, action)
        End Sub

        Private Sub _Progress_ProgressActionItemPropertyChanged(sender As Object, action As ProgressItem, e As PropertyChangedEventArgs) Handles _Progress.ProgressActionItemPropertyChanged

            _Callback?.HandleProgressActionItemPropertyChanged(Me, sender, action, e)


        End Sub

        ''' <summary>
        ''' A hook for subclasses; by default it does nothing.
        ''' </summary>
        Protected Overridable Sub OnProgressCaptionChanged(ByVal sender As Object, ByVal e As String)

        End Sub
#End Region
#Region "Callback"
        'implements a call back so the worker can notify the parent app of events that occur during the long task.

        Private _CallbackId As Int32
        Public Property CallbackId() As Int32
            Get
                Return _CallbackId
            End Get
            Set(ByVal value As Int32)
                If _CallbackId.Equals(value) = False Then
                    _CallbackId = value
                    NotifyPropertyChanged(NameOf(CallbackId))
                End If
            End Set
        End Property

        ''' <summary>
        ''' Left out of serialization. It receives the status and progress events, and Dispose
        ''' disposes it when it implements IDisposable.
        ''' </summary>
        Private _Callback As MyriadTaskCallbackBase
        <IgnoreDataMember> <JsonIgnore>
        Public Property Callback() As MyriadTaskCallbackBase
            Get
                Return _Callback
            End Get
            Set(ByVal value As MyriadTaskCallbackBase)
                If _Callback Is Nothing OrElse _Callback.Equals(value) = False Then
                    _Callback = value
                    NotifyPropertyChanged(NameOf(Callback))
                End If
            End Set
        End Property

#End Region
#End Region 'Properties

#Region "Constructors"

        ''' <summary>
        ''' With this constructor both databases and the user stay Nothing, so directory logging and
        ''' database event forwarding do nothing.
        ''' </summary>
        Protected Sub New()

        End Sub

        ''' <summary>
        ''' Copies the creator's reference and login into the creator properties, which raises their
        ''' notifications. A Nothing creator leaves both at their defaults.
        ''' </summary>
        Protected Sub New(ByVal creator As MyriadUser, ByVal database As MyriadDatabase, ByVal directory As DirectoryDatabase)
            Me.MyriadDatabase = database
            Me.DirectoryDatabase = directory
            Me.MyriadUser = creator
            If creator IsNot Nothing Then
                Me.CreatorContactReference = creator.Reference
                Me.CreatorLoginName = creator.LoginName
            End If

        End Sub
#End Region
#Region "Task work"

#Region "Start"

        ''' <summary>
        ''' Refuses to start unless the status is exactly Prepared. Every other status maps to its
        ''' own failure message, so the caller learns why the start was refused.
        ''' </summary>
        Public Function StartTask() As BooleanResult
            ___BRDebug.EnterMethod2()

            If Status <> TaskStatusEnum.Prepared Then

                Dim result As BooleanResult = Nothing


                Select Case Me.Status
                    Case TaskStatusEnum.Created
                        result = New BooleanResult(False, My.Resources.TaskResources.TaskNotPreparedText)

                    Case TaskStatusEnum.Preparing
                        result = New BooleanResult(False, My.Resources.TaskResources.TaskNotYetPreparedText)

                    Case TaskStatusEnum.Running
                        result = New BooleanResult(False, My.Resources.TaskResources.TaskIsRunningText)

                    Case TaskStatusEnum.Starting
                        result = New BooleanResult(False, My.Resources.TaskResources.TaskIsStartingText)

                    Case TaskStatusEnum.Cancelling
                        result = New BooleanResult(False, My.Resources.TaskResources.TaskIsCancellingText)

                    Case TaskStatusEnum.Cancelled
                        result = New BooleanResult(False, My.Resources.TaskResources.TaskIsCancelledText)

                    Case TaskStatusEnum.Faulted
                        result = New BooleanResult(False, My.Resources.TaskResources.TaskIsFaultedText)

                    Case TaskStatusEnum.Finished
                        result = New BooleanResult(False, My.Resources.TaskResources.TaskIsFinishedText)

                End Select

                If result IsNot Nothing Then
                    ___BRDebug.ExitMethod2(, result.FailMessage)
                    Return result

                End If


            End If

            Try
                ' Starting is set before the work is queued. Running is not set here; it is up to
                ' the work itself (RunCommandLineToolAsync sets it, for example).
                SetStatus(TaskStatusEnum.Starting)

                'OK, how do we run the appropriate task that actually does the work? Read on...
                _TaskWorkload = Task(Of BooleanResult).Run(
                    Function() As Task(Of BooleanResult)
                        ' Task.Run with an async delegate unwraps it, so _TaskWorkload completes
                        ' with the BooleanResult of DoTaskWorkAsync. Task.Run returns without
                        ' waiting, so failures inside the work surface through GetTaskWorkload
                        ' rather than through these Catch blocks.
                        Return DoTaskWorkAsync()
                    End Function, CancellationToken)


                Return New BooleanResult(True) ' OK to hear back callbacks... for the time being.

            Catch ex As TaskCanceledException

                SetStatus(TaskStatusEnum.Cancelled)
                Return New BooleanResult(False, Global.GaldeLio.MyriadDatabaseCore6.My.Resources.GeneralResources.CancelledText)

            Catch ex As Exception

                SetStatusWithException(TaskStatusEnum.Faulted, ex)
                ' The Faulted status is set before the message is built, so Summary inside the
                ' message already carries the failed state word when AutoRemoveOnFailed is False.
                Dim failMessage = ___BRDebug.ReportError(Nothing, $"starting the task ('{Summary}') running", ex, True, False)
                Return New BooleanResult(False, ex) With {.FailMessage = failMessage}

            Finally
                ___BRDebug.ExitMethod2()
            End Try

        End Function

        ''' <summary>
        ''' TryCast returns Nothing both for a wrong type and for Nothing params, and either case
        ''' throws an ArgumentException that names the expected type.
        ''' </summary>
        Protected Overridable Function EnsureParamsValid(Of T As MyriadTaskParamsBase)(ByVal params As MyriadTaskParamsBase) As T

            Dim typedParams As T = TryCast(params, T)

            If typedParams Is Nothing Then

                Throw New ArgumentException(String.Format(My.Resources.TaskResources.InvalidParametersTypeTheyShouldBeOfType0Text, GetType(T)))

            End If

            Return typedParams

        End Function

#End Region
#Region "Prepare"

        Public MustOverride Property Params As MyriadTaskParamsBase

        Protected MustOverride Function DoPrepareWorkAsync(ByVal params As MyriadTaskParamsBase) As Task(Of BooleanResult)

        Protected MustOverride Function DoTaskWorkAsync() As Task(Of BooleanResult)

        Public Async Function PrepareTaskAsync(ByVal params As MyriadTaskParamsBase, ByVal manager As IMyriadTaskManager) As Task(Of BooleanResult)
            ___BRDebug.EnterMethod2()
            ' Preparation runs only from Created. Any later state, including a finished one, is
            ' reported as busy.
            If Me.Status = TaskStatusEnum.Created Then

                SetStatus(TaskStatusEnum.Preparing)
                ' The manager is attached after Preparing is set, so it does not receive that
                ' first status change.
                Me.TaskManager = manager

                If Me.PrepareTaskIsSynchronous = True Then

                    Dim prepareResult = Await DoPrepareWorkAsync(params)

                    If prepareResult.IsSuccess = False Then

                        ' A TaskResult that DoPrepareWorkAsync already set is kept, because it is
                        ' likely to be more specific than the returned failure.
                        If Me.TaskResult Is Nothing Then
                            Me.TaskResult = prepareResult
                        End If

                        SetStatus(TaskStatusEnum.Faulted)
                    End If
                    ___BRDebug.ExitMethod2()
                    Return prepareResult

                Else

                    ' On this path True is returned at once and the prepare result is never
                    ' inspected here. A failing asynchronous prepare therefore has to set its own
                    ' Faulted status.
                    _TaskWorkload = Task(Of BooleanResult).Run(
                   Function() As Task(Of BooleanResult)
                       Return DoPrepareWorkAsync(params)
                   End Function, CancellationToken)

                    ___BRDebug.ExitMethod2()
                    Return New BooleanResult(True)
                End If

            Else

                ___BRDebug.ExitMethod2(, "Task Is busy.")
                Return New BooleanResult(False, My.Resources.TaskResources.TaskBusyText)

            End If

        End Function

#End Region
#Region "Cleanup"

        Public Overridable Async Function CleanupTaskAsync() As Task
            ' Turning this off detaches the database log handler. Overrides should call the base
            ' method so the database stops holding a reference to this task.
            WriteEventsToDirectory = False

            Await Task.CompletedTask

        End Function

#End Region 'Cleanup
#Region "Cancel"

        Public Async Function CancelTaskAsync() As Task(Of BooleanResult)

            ' SetStatusWithException cancels the token as soon as the status becomes Cancelling,
            ' so a second call lands here and returns False with the current status. The
            ' Cancelling and Cancelled cases below are reached only when Status was assigned
            ' directly.
            If CancellationToken.IsCancellationRequested Then

                Return New BooleanResult(False, String.Format(My.Resources.TaskResources.TaskIs0Text, Status))

            Else

                Select Case Status
                    Case TaskStatusEnum.Cancelling
                        Return New BooleanResult(True)

                    Case TaskStatusEnum.Cancelled
                        Return New BooleanResult(True)

                    Case TaskStatusEnum.Faulted
                        Return New BooleanResult(False, My.Resources.TaskResources.TaskIsFaultedText)

                    Case TaskStatusEnum.Finished
                        Return New BooleanResult(False, My.Resources.TaskResources.TaskHasFinishedText)

                    Case Else
                        ' Cancelling is set, and the token cancelled, before the subclass's
                        ' cancellation work runs, so the running work can see ThrowIfCancelled
                        ' fire while that work is in progress.
                        SetStatus(TaskStatusEnum.Cancelling)

                        Dim didCancel = Await DoCancellationWorkAsync()

                        Return New BooleanResult(didCancel)

                End Select
            End If


        End Function

        ''' <summary>
        ''' By default the task moves straight to Cancelled. An override whose work is still running
        ''' can leave the task in Cancelling until that work has stopped.
        ''' </summary>
        Protected Overridable Async Function DoCancellationWorkAsync() As Task(Of Boolean)
            Await Task.CompletedTask
            SetStatus(TaskStatusEnum.Cancelled)

            Return True
        End Function

#End Region 'Cancel
#End Region

#Region "IDisposable"

        Protected Overridable Sub Dispose(disposing As Boolean)
            ' Clearing the WithEvents field detaches the Exited handler. The process object itself
            ' is not disposed here.
            _CommandLineProcess = Nothing
            If Not disposedValue Then
                If disposing Then

                    ' A Dispose that throws is swallowed. In that case _Callback stays assigned.
                    If TypeOf _Callback Is IDisposable Then
                        Try
                            DirectCast(_Callback, IDisposable).Dispose()
                            _Callback = Nothing
                        Catch ex As Exception
                            'Werd...
                        End Try
                    End If

                    If _HasMyriadDatabaseEventHandler = True AndAlso MyriadDatabase IsNot Nothing Then
                        RemoveHandler MyriadDatabase.LogActionEvent, AddressOf MyriadDatabaseLogActionEventHandler
                    End If

                    _TaskWorkload = Nothing
                    TaskManager = Nothing
                    ' Setting Progress to Nothing detaches the tracker handlers, and SetProgress
                    ' then skips the tracker and only reports to the manager.
                    Me.Progress = Nothing
                    _CancellationTokenSource?.Dispose()
                End If

                disposedValue = True
            End If
        End Sub

        ' Visual Basic added this code to implement IDisposable properly.
        Public Sub Dispose() Implements IDisposable.Dispose


            Dispose(disposing:=True)

            ' Dispose(True) has already released everything, so the finalizer has nothing left to
            ' do.
            GC.SuppressFinalize(Me)
        End Sub
        Private disposedValue As Boolean ' Pour détecter les appels redondants
#End Region

    End Class

End Namespace
