Imports System.Collections.Concurrent
Imports System.Threading
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadPlayoutCore6.Connections

' The engine's constructor, its nested event, parameter and state types, and the public entry to
' the log item timing update that the engine loop and the log view call.
Partial Public Class QnxtAudioEngine

#Region "Constructor"

    Public Sub New()
        MyBase.New()
        _UpdatingLogItemTimingSemaphore = New SemaphoreSlim(1, 1)
        UpdateLogTimingInactiveResetEvent = New ManualResetEventSlim(True)
        _UpdatingLogItemTimingStatus = UpdatingLogItemTimingStatusEnum.Inactive
        ExternalConnections = New List(Of IMyriadConnection)
        _UpdateNowPlayingSemaphoreSlim = New SemaphoreSlim(1, 1)
        _EngineWorkRequested = New ManualResetEventSlim(False)
        _StartNextItemInProgress = New SemaphoreSlim(1, 1)
        IsUpdatingActiveItemsFromDbSemaphore = New SemaphoreSlim(1, 1)
        _AutoSchedulerSemaphore = New SemaphoreSlim(1, 1)
        _AiRenderTasks = New ConcurrentDictionary(Of Integer, AiRenderTask)
        _AddToMarkDoneQueueLock = New Object
        _MarkDoneQueue = New ConcurrentQueue(Of QAE_MARK_ITEM_DONE)
        _ProcessingMarkedDoneSemaphone = New SemaphoreSlim(1, 1)
        _ReadingBrStationInformation = New ManualResetEventSlim(True)
        _ActiveQaeTransfersOut = New System.Collections.ObjectModel.ObservableCollection(Of SmartTransfer)
        _TransferStatus = TransferStatusEnum.None
    End Sub

#End Region

#Region "Update Log Item Timing"

    ''' <summary>
    ''' Runs one timing update at a time: a call made while another runs cancels the running one
    ''' and waits for it. UpdateLogTimingInactiveResetEvent is reset while an update runs.
    ''' </summary>
    Public Async Function UpdateLogItemTimingAsync(params As UpdateLogItemTimingParams, runDelayed As Boolean) As Task(Of Boolean)
        If params Is Nothing Then Return False

        _UpdatingLogItemTimingCts?.Cancel()
        Await _UpdatingLogItemTimingSemaphore.WaitAsync()
        Dim cts As New CancellationTokenSource
        _UpdatingLogItemTimingCts = cts
        UpdateLogTimingInactiveResetEvent.Reset()
        Try
            Return Await UpdateLogItemTimingInternalAsync(params, runDelayed, cts.Token)
        Finally
            _UpdatingLogItemTimingStatus = UpdatingLogItemTimingStatusEnum.Inactive
            _UpdateLogItemTimingRunningParams = Nothing
            If _UpdatingLogItemTimingCts Is cts Then _UpdatingLogItemTimingCts = Nothing
            cts.Dispose()
            UpdateLogTimingInactiveResetEvent.Set()
            _UpdatingLogItemTimingSemaphore.Release()
        End Try
    End Function

    Public Class UpdateLogItemTimingParams

        Public Sub New(updateOnAir As Boolean, updateCue As Boolean, forShutdown As Boolean)
            Me.UpdateOnAir = updateOnAir
            Me.UpdateCue = updateCue
            Me.ForShutdown = forShutdown
        End Sub

        Public Property UpdateOnAir As Boolean
        Public Property UpdateCue As Boolean
        Public Property ForShutdown As Boolean
        Public Property LogIsEdited As Boolean
        Public Property SplitTimingUpdateNeeded As Boolean
        Public Property ForceRecalculate As Boolean
        Public Property IgnoreRealtimeStatus As Boolean
        Public Property AllowAutofadeCalculations As Boolean = True
        Public Property SilentMode As Boolean
        ''' <summary>
        ''' Retimes against this state rather than the engine's own when set.
        ''' </summary>
        Public Property OverrideQaeState As QaeState

        ' Results the update hands back to the caller.
        Public Property RetNextTimeItemType As QaeState.NextTimeItemTypeEnum
        Public Property RetNextTimeEventSequence As LogItemSequence
        Public Property RetNextTimeEventDateTimeUtc As Date
        Public Property RetTotalItemDurationUntilNextTime As TimeSpan
        Public Property RetTotalItemDurationUntilNextStop As TimeSpan

        Public Overrides Function ToString() As String
            Return $"UpdateOnAir:{UpdateOnAir},UpdateCue:{UpdateCue},ForShutdown:{ForShutdown},LogIsEdited:{LogIsEdited},ForceRecalculate:{ForceRecalculate},IgnoreRealtimeStatus:{IgnoreRealtimeStatus}"
        End Function
    End Class

    ''' <summary>
    ''' What the timing update undoes on an item.
    ''' </summary>
    Private Enum ULITChangeTypeEnum
        None
        Dropped
        Trimmed
    End Enum

    Public Enum UpdatingLogItemTimingStatusEnum
        Inactive
        PreFirstWrite
        Processing
    End Enum

#End Region

#Region "Split lengths"

    ''' <summary>
    ''' Counts of split break and group lengths asked of the split manager and received from it.
    ''' A structure field, so the counters can be changed with Interlocked.
    ''' </summary>
    Friend Structure SplitLengthsRequestStructure
        Public Enum LengthsNeededEnum
            NotNeeded
            Needed
            UrgentlyNeeded
        End Enum

        Public LengthsNeeded As LengthsNeededEnum
        Public NumberBreaksRequested As Integer
        Public NumberBreaksReceived As Integer
        Public NumberGroupsRequested As Integer
        Public NumberGroupsReceived As Integer

        Public Sub Reset()
            NumberBreaksRequested = 0
            NumberBreaksReceived = 0
            NumberGroupsRequested = 0
            NumberGroupsReceived = 0
        End Sub

        ''' <summary>
        ''' True once every break and group asked for has been answered.
        ''' </summary>
        Public ReadOnly Property RecievedMinimum As Boolean
            Get
                Return NumberBreaksReceived >= NumberBreaksRequested AndAlso NumberGroupsReceived >= NumberGroupsRequested
            End Get
        End Property
    End Structure

#End Region

#Region "Events"

    Public Class ModeChangedEventArgs
        Inherits EventArgs

        Public Sub New(newMode As DbCoreShared.QaeModeEnum, changeReason As IQae.ChangeModeReasonEnum)
            Me.NewMode = newMode
            Me.ChangeReason = changeReason
        End Sub

        Public ReadOnly Property NewMode As DbCoreShared.QaeModeEnum
        Public ReadOnly Property ChangeReason As IQae.ChangeModeReasonEnum
    End Class

    Public Class AutoTrimProcessEventArgs
        Inherits EventArgs

        Public Property AutoTrimmedHourUtc As Date
    End Class

    Public Delegate Sub ModeChangedEventEventHandler(sender As QnxtAudioEngine, e As ModeChangedEventArgs)
    Public Delegate Sub ItemCompletedEventEventHandler(sender As QnxtAudioEngine, e As QaeItemEventArgs)
    Public Delegate Sub PreviewActiveItemPromotedEventEventHandler(sender As QnxtAudioEngine, e As QaeItemEventArgs)
    Public Delegate Sub ActiveItemPromotedEventEventHandler(sender As QnxtAudioEngine, e As QaeItemEventArgs)
    Public Delegate Sub AutoTrimFinishedEventHandler(sender As QnxtAudioEngine, e As AutoTrimProcessEventArgs)
    Public Delegate Sub GoPressedEventEventHandler(sender As QnxtAudioEngine, e As EventArgs)
    Public Delegate Sub LogPlaybackTransferredEventHandler(sender As QnxtAudioEngine, e As EventArgs)
    Public Delegate Sub RequestAiVoiceLinkGenerationEventHandler(sender As QnxtAudioEngine, e As QaeItemEventArgs)

    ''' <summary>
    ''' Why an item was started: the numbers travel to the on-air playout program.
    ''' </summary>
    Public Enum QaeGoReasonEnum
        ManualGo = 0
        HardwareEndTrigger = 1
    End Enum

    Public Enum UpdateActiveItemsListResultEnum
        FatallyFailed
        AlreadyRunning
        NoMoreItemsFound
        Success
        Success_NoChangesWereMade
        Success_ChangesWereMadeAndEventRaised
    End Enum

    Public Enum UpdateReasonEnum
        StartRunning
        ChangeToStandbyMode
        QaeStartNextItem
        ItemStartedLevelChanged
        UpdatingActiveItemsList
    End Enum

    Public Enum TransferStatusEnum
        None
    End Enum

#End Region

End Class
