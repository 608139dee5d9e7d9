Imports System.Collections.Concurrent
Imports System.Threading
Imports GaldeLio.Common6
Imports GaldeLio.HardCoreClient6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.AutoSchedule
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadPlayoutCore6.Connections
Imports GaldeLio.MyriadPlayoutCore6.Connections.MyriadNetwork
Imports GaldeLio.MyriadPlayoutCore6.Qae
Imports Prism.Commands
Imports GaldeLio.MyriadPlayoutCore6.Commands
Imports System.Transactions
Imports System.Collections.ObjectModel
Imports GarnoBex

Partial Public Class QnxtAudioEngine
    Inherits QaeBase
    Implements IQae

    ' ReSharper disable once InconsistentNaming
    Friend SplitLengthsRequest As SplitLengthsRequestStructure

    Public Event AutoTrimStarting As EventHandler(Of AutoTrimProcessEventArgs)
    Public Event AutoTrimAbandoned As EventHandler(Of AutoTrimProcessEventArgs)
    Public Event AutoTrimFinished As AutoTrimFinishedEventHandler

#Region "Update Log Item Timing"

    Private _UpdatingLogItemTimingStatus As UpdatingLogItemTimingStatusEnum

    Private _UpdateLogItemTimingRunningParams As UpdateLogItemTimingParams

    Private _UpdatingLogItemTimingCts As CancellationTokenSource


    ReadOnly _UpdatingLogItemTimingSemaphore As SemaphoreSlim

    Public ReadOnly UpdateLogTimingInactiveResetEvent As ManualResetEventSlim

    Private _UpdateLogItemSeqCount As Integer 'just to track how many times it is being called for tracing purpose

    ''' <summary>
    ''' Builds the list of songs whose length may be time stretched or shrunk. When stretching is
    ''' disabled it returns an empty list without looking at the log. Only items up to the engine's
    ''' next timed item are considered, and each must pass every filter below.
    ''' </summary>
    Private Function GetStretchableItems(localQaeState As QaeState, logItemTimings As List(Of LogItemTiming), isSongStretchEnabled As Boolean) As List(Of LogItemTiming)

        Const debugModeId As DebugMode = DebugMode.Timing

        Dim results As New List(Of LogItemTiming)

        If isSongStretchEnabled = False Then
            'no need to bother checking
            Return results
        End If

        'find all the song items that is:
        '1. after main item
        '2. not a playing item
        '3. playout underrun protection is not disabled
        '4. all song items (track only, not fullsong, not gap fill, not backsell that is still part of main item or not playing yet)

        'can't be less than 1 second?  If less than 30 sec and flagged for stretch, the stretch calc would return a negative time to play value.  
        '


        'policy: do not respect end position marker (end trim) 
        'policy no longer respect rotation?  (I don't think rotation check can be transfered which I guess is why it was never included... not sure reason but I don't think PT ever perform rotation check as it would introduce a lot more work including maintaining a database copy of what has been played recently on PT side... maybe get that done should we enable rotation check in PT?)

        'policy: do not check for underrun protection 
        'policy: do not include a time stretched item more than once

        For Each timing As LogItemTiming In logItemTimings

            Const itemDebugIndent As DebugIndent = DebugIndent.None

            Dim currentLogItemTimingReference = timing

            ' The loop exits at the first item after the next timed item, so logItemTimings must
            ' be in play order. Any earlier item listed after that point is never considered.
            If currentLogItemTimingReference.ItemSequence.IsAfter(localQaeState.NextTimeItemSequence) Then
                BRDebug.Debug(ProcessName, String.Format("CheckAndDoTimeStretchingPass() Consider Item#{0} ItemName:{1} as stretching candidate failed due to this itemsequence which occurs after the qae maincontainer", currentLogItemTimingReference.ItemSequence,
                                                         currentLogItemTimingReference.ItemName), debugModeId, itemDebugIndent)

                Exit For 'skip this and the rest of the items
            End If

            'make sure this is a song that is not on the fly
            If currentLogItemTimingReference.MediaItemTiming IsNot Nothing Then
                ' Live, segment, streamed and analog content is never stretched. This check only
                ' runs when timing data exists; items without it are caught further down.
                Select Case currentLogItemTimingReference.MediaItemTiming.ContentType
                    Case MediaContentTypesEnum.AudioLive
                        BRDebug.Debug(ProcessName, String.Format("CheckAndDoTimeStretchingPass() Consider Item#{0} ItemName:{1} as stretching candidate failed due to content type not allowing stretch", currentLogItemTimingReference.ItemSequence, currentLogItemTimingReference.ItemName), debugModeId, itemDebugIndent)
                        'ignore audioLive
                        Continue For
                    Case MediaContentTypesEnum.AudioSegment
                        BRDebug.Debug(ProcessName, String.Format("CheckAndDoTimeStretchingPass() Consider Item#{0} ItemName:{1} as stretching candidate failed due to content type not allowing stretch", currentLogItemTimingReference.ItemSequence, currentLogItemTimingReference.ItemName), debugModeId, itemDebugIndent)
                        'ignore audio segment
                        Continue For
                    Case MediaContentTypesEnum.AudioStreamedContent
                        BRDebug.Debug(ProcessName, String.Format("CheckAndDoTimeStretchingPass() Consider Item#{0} ItemName:{1} as stretching candidate failed due to content type not allowing stretch", currentLogItemTimingReference.ItemSequence, currentLogItemTimingReference.ItemName), debugModeId, itemDebugIndent)
                        'ignore stream
                        Continue For

                    Case MediaContentTypesEnum.AnalogLive
                        'ignore this
                        Continue For

                End Select
            End If

            If currentLogItemTimingReference.ItemType <> MyriadItemTypes.MediaItem Then
                BRDebug.Debug(ProcessName, String.Format("CheckAndDoTimeStretchingPass() Consider Item#{0} ItemName:{1} as stretching candidate failed due to not a song", currentLogItemTimingReference.ItemSequence, currentLogItemTimingReference.ItemName), debugModeId, itemDebugIndent)
                'ignore non-songs
                Continue For
            End If

            ' A media item with no MediaItemTiming is rejected here. This also guards the HasLoops
            ' and TimeStretchOption reads below, which would otherwise dereference Nothing.
            If currentLogItemTimingReference.MediaItemTiming Is Nothing Then
                BRDebug.Debug(ProcessName, String.Format("CheckAndDoTimeStretchingPass() Consider Item#{0} ItemName:{1} as stretching candidate failed due to not a valid song", currentLogItemTimingReference.ItemSequence, currentLogItemTimingReference.ItemName), debugModeId, itemDebugIndent)
                'ignore non-songs or fullsongs
                Continue For
            End If


            ' Only Scheduled items are taken. Items already playing, done or otherwise claimed
            ' keep their length.
            If currentLogItemTimingReference.ItemStatus <> LogItemStatusEnum.Scheduled Then
                BRDebug.Debug(ProcessName, String.Format("CheckAndDoTimeStretchingPass() Consider Item#{0} ItemName:{1} as stretching candidate failed as the LogItemTiming.ItemStatus={2} shall not be a item or still not solidly owned by main container", currentLogItemTimingReference.ItemSequence,
                                                         currentLogItemTimingReference.ItemName,
                                                         currentLogItemTimingReference.ItemStatus), debugModeId, itemDebugIndent)

                Continue For 'skip this stretchable check
            End If

            ' Looping media is excluded, since its played length is not the file length that would
            ' be scaled.
            If currentLogItemTimingReference.MediaItemTiming.HasLoops Then
                BRDebug.Debug(ProcessName, String.Format("CheckAndDoTimeStretchingPass() Consider Item#{0} ItemName:{1} as stretching candidate failed due to media item is a loop", currentLogItemTimingReference.ItemSequence,
                                                         currentLogItemTimingReference.ItemName), debugModeId, itemDebugIndent)
                Continue For
            End If

            ' This relies on the enum order. Any option numerically above Permit excludes the
            ' item, while Permit and anything below it passes.
            If currentLogItemTimingReference.MediaItemTiming.TimeStretchOption > TimeStretchEnum.Permit Then
                'ignore those not assigned stretch option as Permit (0)
                BRDebug.Debug(ProcessName, String.Format("CheckAndDoTimeStretchingPass() Consider Item#{0} ItemName:{1} as stretching candidate failed due to media item configure time stretch option={2}", currentLogItemTimingReference.ItemSequence,
                                                         currentLogItemTimingReference.ItemName,
                                                         currentLogItemTimingReference.MediaItemTiming.TimeStretchOption), debugModeId, itemDebugIndent)
                currentLogItemTimingReference = Nothing
                Continue For 'skip to analyse the next LogItem line
            End If


            ' An item the engine has not loaded yet has no QaeBaseItem. It skips the index test
            ' and is still accepted as a candidate.
            Dim qaeItem As QaeBaseItem = GetQaeItem(currentLogItemTimingReference.ItemSequence.Reference)

            If qaeItem IsNot Nothing Then

                Dim currentItemIndex As Integer = _ActiveItems.Items.IndexOf(qaeItem)

                ' Index -1 means the engine item is not in the active list. This only logs, and
                ' the check below then rejects it.
                If currentItemIndex < 0 Then
                    BRDebug.Debug(ProcessName, String.Format("CheckAndDoTimeStretchingPass() Consider Item#{0} ItemName:{1} as stretching candidate failed due to above item failed to get qaeItem (otherwise it should have been forced to start and container will hold a reference of this item", currentLogItemTimingReference.ItemSequence,
                                                         currentLogItemTimingReference.ItemName), debugModeId, itemDebugIndent)
                End If


                ' Index 0 is the front item, which is already playing or about to start.
                ' Stretching it would shift the main item's timing that the later items are
                ' measured from. An index of -1 is rejected here as well.
                If currentItemIndex <= 0 Then
                    'wont' deal with a NowPlaying item (e.g. possibly already reduced roughly for potentially +30sec before shrinking first item !)
                    'wont' deal with a pre-start song in the sense we wont time stretch this yet (due to it will be starting soon (1 min window)).

                    'ignore this main item or just starting song (note could stretch if configured to do so) but quit asap due to log hour and following items value is associated with the main item
                    '(e.g. main item -17.2 sec, +30.2 (if reduced on first item to -13.2sec, straight away could be go backwards to just +13 sec atbottom of hour (and on and on like that)


                    'ignore this one, we keep looking at other items

                    BRDebug.Debug(ProcessName, String.Format("CheckAndDoTimeStretchingPass() Consider Item#{0} ItemName:{1} as stretching candidate failed due to QaeContainer item index={2} is not the next song (this song must have just started playing)", currentLogItemTimingReference.ItemSequence,
                                                         currentLogItemTimingReference.ItemName,
                                                         currentItemIndex), debugModeId, itemDebugIndent)

                    currentLogItemTimingReference = Nothing

                    Continue For 'skip to analyse the next LogItem line

                End If


            End If

            BRDebug.Debug(ProcessName, String.Format("CheckAndDoTimeStretchingPass() Consider Item#{0} ItemName:{1} added as stretching candidate", currentLogItemTimingReference.ItemSequence, currentLogItemTimingReference.ItemName), debugModeId, itemDebugIndent)

            'item passes all filter test to be add to candidate list
            results.Add(timing)

            currentLogItemTimingReference = Nothing
        Next

        Return results
    End Function

    ''' <summary>
    ''' Sums the effective relative extro, in seconds, of every candidate. An empty list gives 0.
    ''' </summary>
    Private Function GetTotalStretchableDuration(qaeStretchableItems As List(Of LogItemTiming)) As Double
        Return qaeStretchableItems.Select(Function(q) q.GetEffectiveRelativeExtro(False).TotalSeconds).Sum
    End Function
    ''' <summary>
    ''' The upper limit of added time is the percentage of the total candidate length. For example,
    ''' 5 percent over candidates totalling 600 seconds allows 30 seconds. A zero percentage or an
    ''' empty list gives TimeSpan.Zero.
    ''' </summary>
    Private Function GetMaximumStretchableAmount(qaeStretchableItems As List(Of LogItemTiming), trimSettings As StationSettings.AutoTrimSettings) As TimeSpan

        Dim maximumPossibleStretchPercent As Double = trimSettings.MaxTimeStretchPercentage / 100
        Dim totalStretchableDurationSeconds As Double = GetTotalStretchableDuration(qaeStretchableItems)

        If maximumPossibleStretchPercent = 0 Then
            Return TimeSpan.Zero
        End If

        Return TimeSpan.FromSeconds(totalStretchableDurationSeconds * maximumPossibleStretchPercent)

    End Function

    ''' <summary>
    ''' Same calculation as the stretch limit, using the shrink percentage. For example, 3 percent
    ''' of 600 seconds allows 18 seconds of removal.
    ''' </summary>
    Private Function GetMaximumShrinkableAmount(qaeStretchableItems As List(Of LogItemTiming), trimSettings As StationSettings.AutoTrimSettings) As TimeSpan

        Dim maximumPossibleStretchPercent As Double = trimSettings.MaxTimeShrinkPercentage / 100
        Dim totalStretchableDurationSeconds As Double = GetTotalStretchableDuration(qaeStretchableItems)

        If maximumPossibleStretchPercent = 0 Then
            Return TimeSpan.Zero
        End If

        Return TimeSpan.FromSeconds(totalStretchableDurationSeconds * maximumPossibleStretchPercent)

    End Function

    Public Function GetUpdatingLogItemTimingStatus() As UpdatingLogItemTimingStatusEnum
        Return _UpdatingLogItemTimingStatus
    End Function

#End Region


#Region "State Timing Updated Event"

    Public Event QaeStateTimingUpdated As EventHandler(Of EventArgs)

#End Region


#Region "Item Cue Helper Functions"

    ''' <summary>
    ''' Removes one log reference from every drop, trim and stretch candidate list so the item
    ''' cannot be chosen twice. Lists passed as Nothing are skipped.
    ''' </summary>
    Private Sub QAE_AF_RemoveFromDropFadeLists(
        logReference As Integer,
        qaeDroppableItems As Qae_AllDroppableRuns,
        qaeTrimmableItems As List(Of LogItemTiming),
        qaeStretchableItems As List(Of LogItemTiming))

        Const dropDebugMode As DebugMode = DebugMode.DropItems

        BRDebug.Debug(ProcessName, String.Format("QAE_AF_RemoveFromDropFadeLists Started - LogReference:{0}", logReference), dropDebugMode, DebugIndent.Append)

        'NOTE: known bug that only positive logreference is expected
        If qaeDroppableItems IsNot Nothing Then
            ' Only the droppable runs are locked, using the container itself as the lock object.
            ' The trimmable and stretchable lists are changed without a lock.
            SyncLock qaeDroppableItems

                For Each droppableRun As QAE_DroppableRun In qaeDroppableItems.Runs

                    ' RemoveAll drops every entry with this reference, so duplicates across or
                    ' within runs are all cleared.
                    droppableRun.Items.RemoveAll(Function(i) i.LogReference = logReference)

                Next

            End SyncLock
        End If

        If qaeTrimmableItems IsNot Nothing Then

            qaeTrimmableItems.RemoveAll(Function(i) i.ItemSequence.Reference = logReference)


        End If

        If qaeStretchableItems IsNot Nothing Then

            qaeStretchableItems.RemoveAll(Function(i) i.ItemSequence.Reference = logReference)


        End If

        BRDebug.Debug(ProcessName, "Success", dropDebugMode, DebugIndent.Append)


    End Sub

#End Region

#Region "Send Metric"

    Private _ItemsStartedCount As Integer
    Private _ItemsDumpedCount As Integer

    Public Sub SendMetrics(ByVal clearCounters As Boolean, sharedProps As Dictionary(Of String, String))

        ' No metrics are reported while in segment edit mode, and the counters are left untouched.
        If SegEditMode Then
            Return
        End If

        If clearCounters Then
            ' Interlocked.Exchange reads and resets each counter in one atomic step, so the
            ' reported value is exactly what was cleared.
            MetricsWatcher.TrackMetric("ItemsStartedCount", Interlocked.Exchange(_ItemsStartedCount, 0), sharedProps)
            MetricsWatcher.TrackMetric("ItemsDumpedCount", Interlocked.Exchange(_ItemsDumpedCount, 0), sharedProps)
        Else
            MetricsWatcher.TrackMetric("ItemsStartedCount", _ItemsStartedCount, sharedProps)
            MetricsWatcher.TrackMetric("ItemsDumpedCount", _ItemsDumpedCount, sharedProps)
        End If
    End Sub

#End Region

    Private _SharedSettings As SharedSettings
    Public Property SharedSettings As SharedSettings Implements IQae.SharedSettings
        Get
            Return _SharedSettings
        End Get
        Set(value As SharedSettings)
            _SharedSettings = value
        End Set
    End Property

    Private _PlayoutSettings As PlayoutSettingsCore
    Public Property PlayoutSettings As PlayoutSettingsCore
        Get
            Return _PlayoutSettings
        End Get
        Set(value As PlayoutSettingsCore)
            _PlayoutSettings = value
        End Set
    End Property

    Private _AppCallback As IAppCallback
    Public Property AppCallback As IAppCallback Implements IQae.AppCallback
        Get
            Return _AppCallback
        End Get
        Set(value As IAppCallback)
            _AppCallback = value
        End Set
    End Property

#Region "Log events"
    ''' <summary>
    ''' Reacts before the log applies new hour start times. The handler only acts when the engine is
    ''' automatic, this instance is the on-air controller, and the update was not raised by the
    ''' engine itself. A start sequence base of zero or less is ignored.
    ''' </summary>
    Protected Overrides Sub PreviewHourStartTimesUpdatedHandler(ByVal sender As MyriadLog, e As MyriadLog.HourStartTimesUpdatedEventArgs)
        If sender Is Nothing OrElse e Is Nothing OrElse e.Params.StartSequenceBase <= 0 Then
            Return
        End If

        With e.Params

            'check if the qae is currently using this log
            If .CalledByQae Then
                'skip - no action required
                Return
            End If

            If _QaeState Is Nothing OrElse _QaeState.Mode = DbCoreShared.QaeModeEnum.Manual OrElse _OnAirControl Is Nothing OrElse _OnAirControl.IsController = False Then
                Return
            End If

            ' Only the hour holding the current main item matters. That hour is marked handled,
            ' and a full timing recalculation is queued with the log flagged as edited.
            If _QaeState.MainItemSequence.SequenceBase = .StartSequenceBase Then

                e.Handled = True

                'update current index item to the correct start time
                RequestUpdateLogItemTiming(New UpdateLogItemTimingParams(True, True, True) With {.LogIsEdited = True, .SplitTimingUpdateNeeded = e.Params.SplitTimingUpdateNeeded}, False)

            End If

        End With
    End Sub

    ''' <summary>
    ''' Base time to next stop might be out of date now or only partially ..need to reload.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Protected Overrides Sub HourStartTimesUpdatedHandler(ByVal sender As MyriadLog, e As MyriadLog.HourStartTimesUpdatedEventArgs)
        ' Unlike the preview handler, this one has no controller check. Any automatic-mode
        ' instance refreshes its base time to the next stop.
        If sender Is Nothing OrElse e Is Nothing OrElse e.Params.StartSequenceBase <= 0 Then
            Return
        End If
        If _QaeState Is Nothing OrElse _QaeState.Mode = DbCoreShared.QaeModeEnum.Manual Then
            Return
        End If
        With _QaeState
            'check if the log hour changed effects the current item
            If e.Params.StartSequenceBase <> _QaeState.MainItemSequence.SequenceBase Then
                Return
            End If

            .BaseTimeToNextStop = e.Params.RetTotalItemDurationUntilNextStop

        End With
    End Sub

    Protected Overrides Sub LogHoursChangedHandler(sender As ILog, e As ILog.LogHoursChangedEventArgs)
        BRDebug.Debug(ProcessName, String.Format("QAE:HoursChanged e:{0}", e), DebugMode.QAE, DebugIndent.None)
        ' Only structural hour changes rebuild the active items. Every other change type is
        ' ignored.
        Select Case e.ChangeType
            Case ILog.HoursChangeTypeEnum.Add,
                 ILog.HoursChangeTypeEnum.AddingHour,
                 ILog.HoursChangeTypeEnum.AddHour,
                 ILog.HoursChangeTypeEnum.RemoveHour,
                 ILog.HoursChangeTypeEnum.LogHoursLoaded,
                 ILog.HoursChangeTypeEnum.LogNew

                RequestUpdateActiveItems(True)
        End Select
    End Sub

#End Region

#Region "Properties"

    Private _SilentMode As Boolean
    ''' <summary>
    ''' Property set to true when engine is starting to disable playout (or something)
    ''' </summary>
    Public Property SilentMode As Boolean
        Get
            Return _SilentMode
        End Get
        Set(value As Boolean)
            ' The property change is raised only when the value really changes.
            If Not _SilentMode.Equals(value) Then
                _SilentMode = value
                NotifyPropertyChanged("SilentMode")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Because the field is declared WithEvents, assigning a new engine detaches the handlers from
    ''' the old one and attaches them to the new one.
    ''' </summary>
    Private WithEvents _MediaEngine As MediaEngine
    Public Property MediaEngine As MediaEngine
        Get
            Return _MediaEngine
        End Get
        Set(value As MediaEngine)
            ' Change is decided by Equals on the current engine. While the field is Nothing, every
            ' assignment raises the notification, including assigning Nothing again.
            If _MediaEngine Is Nothing OrElse Not _MediaEngine.Equals(value) Then
                _MediaEngine = value
                NotifyPropertyChanged("MediaEngine")
            End If
        End Set
    End Property

    Private Sub _MediaEngine_EngineDisconnectedEvent(sourceEngine As MediaEngine, engineType As MediaEngine.PlayerTypeEnum) Handles _MediaEngine.EngineDisconnectedEvent
        'nothing to do right now.
    End Sub

    Private Sub _MediaEngine_EngineMediaPlayersConfigurationUpdatedEvent(sender As MediaEngine, e As EventArgs) Handles _MediaEngine.EngineMediaPlayersConfigurationUpdatedEvent
        'nothing to do right now.
    End Sub

    Public ReadOnly ExternalConnections As List(Of IMyriadConnection)

    Private Function HasActiveExternalConnections() As Boolean
        ' Returns False for a missing or empty list. Otherwise it needs at least one connection
        ' whose settings exist and are effectively enabled.
        If ExternalConnections Is Nothing OrElse ExternalConnections.Count = 0 Then
            Return False
        End If

        Return ExternalConnections.Where(Function(c) c.Settings IsNot Nothing AndAlso c.Settings.EffectiveEnabled).Any()
    End Function

    Private _CommandProcessor As Commands.ProcessorBase
    Public Property CommandProcessor As Commands.ProcessorBase
        Get
            Return _CommandProcessor
        End Get
        Private Set(value As Commands.ProcessorBase)
            ' Same change rule as MediaEngine. The setter is private, so the processor is only
            ' replaced from inside this class.
            If _CommandProcessor Is Nothing OrElse Not _CommandProcessor.Equals(value) Then
                _CommandProcessor = value
                NotifyPropertyChanged("CommandProcessor")
            End If
        End Set
    End Property

    Private WithEvents _HardwareManager As Hardware.HardwareManagerBase
    Public Property HardwareManager As Hardware.HardwareManagerBase
        Get
            Return _HardwareManager
        End Get
        Set(value As Hardware.HardwareManagerBase)
            ' Because the field is declared WithEvents, replacing the manager moves the event
            ' handlers to the new instance. Notification follows the same change rule as
            ' MediaEngine.
            If _HardwareManager Is Nothing OrElse Not _HardwareManager.Equals(value) Then
                _HardwareManager = value
                NotifyPropertyChanged("HardwareManager")
            End If
        End Set
    End Property

#End Region

    Public Event ModeChangedEvent As ModeChangedEventEventHandler

    Public Event ItemCompletedEvent As ItemCompletedEventEventHandler
    Public Event PreviewActiveItemPromotedEvent As PreviewActiveItemPromotedEventEventHandler
    Public Event ActiveItemPromotedEvent As ActiveItemPromotedEventEventHandler

    Private _SignalNextItemStarted As Boolean
    Private ReadOnly _UpdateNowPlayingSemaphoreSlim As SemaphoreSlim
    Private _SendingFallbackListToEngine As Boolean
    Private ReadOnly _EngineWorkRequested As ManualResetEventSlim
    Private _StartNextItemRequested As Boolean
    Private _StartNextItemRequestedDateTimeUtc As DateTime
    Private ReadOnly _StartNextItemInProgress As SemaphoreSlim
    Private _RemoveCompletedItemsRequested As Boolean
    Private _UpdateActiveItemsRequested As Boolean
    Private _UpdateActiveItemsRequestLogHasChanged As Boolean
    Private _CheckEnoughMediaItemsFullyCuedRequested As Boolean
    Private _CheckEnoughMediaItemsFullyCuedForceCue As Boolean
    Private _UpdateLogItemTimingRequested As Boolean
    Private _UpdateLogItemTimingRequestParams As UpdateLogItemTimingParams
    Private _UpdateLogItemTimingRunDelayed As Boolean
    Private _EngineLoopTask As Task
    Private _IsChangingMode As Boolean
    Private ReadOnly IsUpdatingActiveItemsFromDbSemaphore As SemaphoreSlim
    Private _PreCueCommand As DelegateCommand
    Private ReadOnly _AutoSchedulerSemaphore As SemaphoreSlim
    Private _AutoSchedulingTask As Task(Of AutoScheduleResult)
    Private _AutoSchedulingTriggerRefreshOnComplete As Object

    Public Event RequestAiVoiceLinkGeneration As RequestAiVoiceLinkGenerationEventHandler

    Private ReadOnly _AiRenderTasks As ConcurrentDictionary(Of Integer, AiRenderTask)
    Private RefreshActiveItemsCts As CancellationTokenSource
    Private _IsHandlingGoPressed As Boolean

    Public Event GoPressedEvent As GoPressedEventEventHandler

    Private ReadOnly _AddToMarkDoneQueueLock As Object
    Private _MarkDoneQueue As ConcurrentQueue(Of QAE_MARK_ITEM_DONE)
    Private Const MARK_DONE_TIMER_DELAY_MSEC As Double = 1500
    Private _MarkDoneTimer As System.Timers.Timer
    Private ReadOnly _ProcessingMarkedDoneSemaphone As SemaphoreSlim
    Private _RecalculateTimingCommand As DelegateCommand
    Private _ToggleCurrentItemChainTypeCommand As DelegateCommand
    Private _TransferStatus As TransferStatusEnum

    Public Event LogPlaybackTransferred As LogPlaybackTransferredEventHandler

    Private _ActiveQaeTransfersOut As ObservableCollection(Of SmartTransfer)
    Private _ForceQaeMode As DbCoreShared.QaeModeEnum

    Friend WithEvents _ActiveQaeTransferOut As SmartTransfer

    Private _BrStationInformation As BRStationInformation
    Private ReadOnly _ReadingBrStationInformation As ManualResetEventSlim

End Class
