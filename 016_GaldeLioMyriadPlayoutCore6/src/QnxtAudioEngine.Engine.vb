Imports System.Collections.ObjectModel
Imports System.Threading
Imports System.Timers
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.DbCoreShared
Imports GaldeLio.MyriadDatabaseCore6.AutoSchedule
Imports GaldeLio.MyriadMediaEngineCore6
Imports Prism.Commands

' The engine's loop and the members the rest of the engine runs on: mode and main item state,
' item lookup, marking items done in the log, clearing the lists, Go, and its commands.
Partial Public Class QnxtAudioEngine

#Region "Mode"

    Public Overrides Async Function ChangeModeAsync(params As IQae.ChangeModeParams) As Task(Of Boolean) Implements IQae.ChangeModeAsync
        If params Is Nothing Then Return False
        _IsChangingMode = True
        Try
            Return Await ChangeModeInternalAsync(params)
        Finally
            _IsChangingMode = False
        End Try
    End Function

    ''' <summary>
    ''' A mode the engine takes instead of the one asked for; None leaves the request as it is.
    ''' </summary>
    Public Property ForceQaeMode As DbCoreShared.QaeModeEnum
        Get
            Return _ForceQaeMode
        End Get
        Set(value As DbCoreShared.QaeModeEnum)
            _ForceQaeMode = value
            NotifyPropertyChanged(NameOf(ForceQaeMode))
        End Set
    End Property

    ''' <summary>
    ''' Asks before the log starts from an hour other than the current one or the next; False when
    ''' the user answers No. An empty sequence asks nothing.
    ''' </summary>
    Public Function PromptIfUserHasSelectedDistantHour(targetSequence As LogItemSequence) As Boolean
        If targetSequence.SequenceBase = 0 Then Return True
        Dim currentHourUtc As Date = Date.UtcNow.Date.AddHours(Date.UtcNow.Hour)
        Dim hoursAway As Double = (targetSequence.SequenceBaseDateTimeUtc - currentHourUtc).TotalHours
        If hoursAway >= 0 AndAlso hoursAway <= 1 Then Return True
        Return HelperWpf.TopMostMessageBox.Show(My.Resources.PlayoutStringResources.SelectedToStartLogHourQuiteFarAwayFromCurrentTimeAreYouSureText,
                                                ___BRGeneral.GetApplicationTitle(), Windows.MessageBoxButton.YesNo, Windows.MessageBoxImage.Question) = Windows.MessageBoxResult.Yes
    End Function

    Public Sub SetStateMode(mode As DbCoreShared.QaeModeEnum)
        If _QaeState Is Nothing Then Return
        _QaeState.Mode = mode
        _QaeState.IsRunning = Not (mode = QaeModeEnum.Standby OrElse mode = QaeModeEnum.Stopped OrElse mode = QaeModeEnum.NotRunning OrElse mode = QaeModeEnum.None)
        NotifyPropertyChanged(NameOf(QaeState))
        RecalculateTimingCommand.RaiseCanExecuteChanged()
    End Sub

    ''' <summary>
    ''' Runs on the dispatcher after a mode change, for the views bound to the engine's state.
    ''' </summary>
    Private Sub CheckOnAirProperty()
        NotifyPropertyChanged(NameOf(QaeState))
        NotifyPropertyChanged(NameOf(OnAirControl))
    End Sub

    Private _HasDatabaseConnectionIssue As Boolean
    Public Property HasDatabaseConnectionIssue As Boolean
        Get
            Return _HasDatabaseConnectionIssue
        End Get
        Set(value As Boolean)
            If _HasDatabaseConnectionIssue <> value Then
                _HasDatabaseConnectionIssue = value
                NotifyPropertyChanged(NameOf(HasDatabaseConnectionIssue))
            End If
        End Set
    End Property

#End Region

#Region "Main item"

    Private Sub SetQaeStateMainItem(item As QaeBaseItem)
        If item Is Nothing OrElse _QaeState Is Nothing Then Return
        _QaeState.MainItemSequence = item.LogItem?.ItemSequence
        UpdateQaeStateMainItemTiming(item)
    End Sub

    Private Sub SetQaeStateMainItem(sequence As LogItemSequence)
        If _QaeState Is Nothing Then Return
        _QaeState.MainItemSequence = sequence
        _QaeState.MainItemTimePlayed = TimeSpan.Zero
        _QaeState.MainItemTimeRemaining = TimeSpan.Zero
        _QaeState.MainItemEndDateTimeUtc = Date.UtcNow
        RaiseEvent QaeStateTimingUpdated(Me, EventArgs.Empty)
    End Sub

    Private Sub UpdateQaeStateMainItemTiming(item As QaeBaseItem)
        If item Is Nothing OrElse _QaeState Is Nothing Then Return
        Dim remaining As TimeSpan = item.EffectiveRemainingTime
        If remaining.Ticks < 0 Then remaining = TimeSpan.Zero
        _QaeState.MainItemTimePlayed = item.PlayedTime
        _QaeState.MainItemTimeRemaining = remaining
        _QaeState.MainItemEndDateTimeUtc = Date.UtcNow + remaining
        RaiseEvent QaeStateTimingUpdated(Me, EventArgs.Empty)
    End Sub

#End Region

#Region "Items"

    ''' <summary>
    ''' The active item, or the secondary of one, that plays the log reference given.
    ''' </summary>
    Private Function GetQaeItem(logReference As Integer) As QaeBaseItem
        Return GetQaeItem(logReference, True)
    End Function

    ''' <summary>
    ''' The active item that plays the log reference given; with includeSecondaryItems, also the
    ''' secondary of one (a split's voice track).
    ''' </summary>
    Public Function GetQaeItem(logReference As Integer, includeSecondaryItems As Boolean) As QaeBaseItem
        For Each item In _ActiveItems.GetAllItems()
            If item.LogItem IsNot Nothing AndAlso item.LogItem.Reference = logReference Then Return item
            If Not includeSecondaryItems Then Continue For
            Dim secondary = item.SecondaryQaeItem
            If secondary?.LogItem IsNot Nothing AndAlso secondary.LogItem.Reference = logReference Then Return secondary
        Next
        Return Nothing
    End Function

    Private Function GetQaeItemIndex(logReference As Integer) As Integer
        Dim items = _ActiveItems.GetAllItems()
        For index As Integer = 0 To items.Count - 1
            If items(index).LogItem IsNot Nothing AndAlso items(index).LogItem.Reference = logReference Then Return index
        Next
        Return -1
    End Function

    ''' <summary>
    ''' A voice track plays as a media item; its placeholder in the log plays as the type given.
    ''' </summary>
    Private Function GetNewVtQaeItem(logItem As LogItem, qaeType As QaeBaseItem.QaeItemTypeEnum) As QaeBaseItem
        If logItem IsNot Nothing AndAlso logItem.MediaItem IsNot Nothing Then
            Return QaeBaseItem.GetNewQaeItem(logItem, QaeBaseItem.QaeItemTypeEnum.MediaItem, Me)
        End If
        Return QaeBaseItem.GetNewQaeItem(logItem, qaeType, Me)
    End Function

    ''' <summary>
    ''' Empties the active list. Items that are playing stay (to finish as completing items)
    ''' unless clearNonRunningItems is False, when only they are kept and nothing is closed.
    ''' </summary>
    Private Sub ClearActiveItems(reason As IQae.ChangeModeReasonEnum, startContinuousLoop As Boolean, clearNonRunningItems As Boolean)
        For Each item In _ActiveItems.GetAllItems()
            Dim isRunning As Boolean = item.HasStarted <> QaeItemHasStartedEnum.NotStarted AndAlso Not item.IsCompleted
            If isRunning Then
                RemoveItemFromActiveItems(item)
                AddItemToCompletedItems(item)
            ElseIf clearNonRunningItems Then
                item.Close(MediaListPlayer.CloseItemLevelEnum.All)
                RemoveItemFromActiveItems(item)
            End If
        Next
        If startContinuousLoop AndAlso _EngineLoopTask Is Nothing AndAlso _QaeState IsNot Nothing AndAlso _QaeState.IsRunning Then StartEngineLoop()
    End Sub

    Public Event ActiveItemLogItemUpdatedEvent As EventHandler(Of QaeItemEventArgs)

    Private Sub TriggerActiveItemLogItemUpdatedEvent(sender As QnxtAudioEngine, e As QaeItemEventArgs)
        RaiseEvent ActiveItemLogItemUpdatedEvent(sender, e)
    End Sub

    ''' <summary>
    ''' False when the item has none, or the log refused the new state.
    ''' </summary>
    Private Async Function UpdateQaeItemPlayingStateAsync(item As QaeBaseItem, state As LogItemPlayingStateEnum, updateNowPlaying As Boolean) As Task(Of Boolean)
        If item?.LogItem Is Nothing Then Return False
        item.LogItem.PlayingState = state
        Dim written As Boolean = True
        If FullLog IsNot Nothing AndAlso item.LogItem.Reference > 0 AndAlso (_OnAirControl Is Nothing OrElse _OnAirControl.IsController) Then
            written = Await FullLog.SetItemPlayingStateAsync(item.LogItem.ItemSequence, state, SharedSettings.LocationId)
        End If
        If updateNowPlaying Then UpdateNowPlayingInformationAsync(True, False, UpdateReasonEnum.UpdatingActiveItemsList)
        Return written
    End Function

#End Region

#Region "Marking items done"

    ''' <summary>
    ''' Queues an item to be marked done in the log; the queue is written after a short wait, so
    ''' an item can still be taken back before then.
    ''' </summary>
    Private Sub AddToMarkItemsDoneList(item As QaeBaseItem)
        If item Is Nothing OrElse TypeOf item Is QaeWaitingForGoItem Then Return
        SyncLock _AddToMarkDoneQueueLock
            If _MarkDoneQueue.Any(Function(q) q.Item Is item) Then Return
            _MarkDoneQueue.Enqueue(New QAE_MARK_ITEM_DONE With {.Item = item, .QueuedDateTimeUtc = Date.UtcNow})
            If _MarkDoneTimer Is Nothing Then
                _MarkDoneTimer = New Timers.Timer(MARK_DONE_TIMER_DELAY_MSEC) With {.AutoReset = False}
                AddHandler _MarkDoneTimer.Elapsed, AddressOf MarkDoneTimerElapsed
            End If
            _MarkDoneTimer.Start()
        End SyncLock
    End Sub

    Private Async Function ProcessMarkDoneQueueAsync() As Task
        If Not Await _ProcessingMarkedDoneSemaphone.WaitAsync(0) Then Return
        Try
            Dim entry As QAE_MARK_ITEM_DONE
            While _MarkDoneQueue.TryDequeue(entry)
                Await UpdateQaeItemPlayingStateAsync(entry.Item, LogItemPlayingStateEnum.Completed, False)
            End While
        Catch ex As Exception
            ReportError("marking completed items done in the log", ex, True)
        Finally
            _ProcessingMarkedDoneSemaphone.Release()
        End Try
    End Function

#End Region

#Region "Engine loop"

    ''' <summary>
    ''' Starts the loop that does the work the engine's requests ask for, one request at a time,
    ''' until the engine stops.
    ''' </summary>
    Public Sub StartEngineLoop()
        If _EngineLoopTask IsNot Nothing Then Return
        _EngineLoopTask = Task.Run(AddressOf EngineLoopAsync)
    End Sub

    Private Async Function EngineLoopAsync() As Task
        While _QaeState IsNot Nothing AndAlso _QaeState.Mode <> QaeModeEnum.Stopped
            _EngineWorkRequested.Wait(ENGINE_LOOP_IDLE_MSEC)
            _EngineWorkRequested.Reset()
            Try
                If _StartNextItemRequested Then
                    _StartNextItemRequested = False
                    Await _StartNextItemInProgress.WaitAsync()
                    Try
                        Await StartNextItemAsync()
                    Finally
                        _StartNextItemInProgress.Release()
                    End Try
                End If
                If _RemoveCompletedItemsRequested Then
                    _RemoveCompletedItemsRequested = False
                    For Each item In _CompletingItems.GetAllItems().Where(Function(i) i.IsCompleted)
                        RemoveItemFromCompletedItems(item)
                    Next
                End If
                If _UpdateActiveItemsRequested Then
                    Await UpdateActiveItemsListFromDatabaseAsync(_UpdateActiveItemsRequestLogHasChanged)
                End If
                If _CheckEnoughMediaItemsFullyCuedRequested Then
                    _CheckEnoughMediaItemsFullyCuedRequested = False
                    Await CheckEnoughMediaItemsFullyCuedAsync(_CheckEnoughMediaItemsFullyCuedForceCue)
                End If
                If _UpdateLogItemTimingRequested AndAlso _UpdateLogItemTimingRequestParams IsNot Nothing Then
                    Dim params = _UpdateLogItemTimingRequestParams
                    Dim runDelayed = _UpdateLogItemTimingRunDelayed
                    _UpdateLogItemTimingRequested = False
                    Await UpdateLogItemTimingAsync(params, runDelayed)
                End If
            Catch ex As Exception
                ReportError("running the audio engine loop", ex, True)
            End Try
        End While
    End Function

    Private Const ENGINE_LOOP_IDLE_MSEC As Integer = 100

    ''' <summary>
    ''' Cues the items ahead of the current one, up to the station's number of items ahead: fully
    ''' for the next, partly for the rest unless forceCue.
    ''' </summary>
    Private Async Function CheckEnoughMediaItemsFullyCuedAsync(forceCue As Boolean) As Task
        Dim itemsAhead As Integer = 1
        Dim settings = _Log?.StationSettings?.Qae
        If settings IsNot Nothing Then itemsAhead = Math.Max(1, settings.GetMaxNumberActiveItemsAhead)
        Dim items = _ActiveItems.GetAllItems()
        For index As Integer = 1 To Math.Min(itemsAhead, items.Count - 1)
            Dim item = items(index)
            If item.IsCompleted Then Continue For
            Dim level As QaeBaseItem.CueLevelEnum = If(index = 1 OrElse forceCue, QaeBaseItem.CueLevelEnum.FullyCued, QaeBaseItem.CueLevelEnum.PartCued)
            If item.CueLevel < level Then
                If Await item.CueAsync(level) = QaeBaseItem.CueResultEnum.Success AndAlso level = QaeBaseItem.CueLevelEnum.FullyCued Then
                    Await UpdateQaeItemPlayingStateAsync(item, LogItemPlayingStateEnum.FullyCued, False)
                End If
            End If
        Next
    End Function

#End Region

#Region "Go"

    ''' <summary>
    ''' Go: the engine moves on to the next item now.
    ''' </summary>
    Private Async Function GoPressedAsync(reason As QaeGoReasonEnum) As Task
        If _IsHandlingGoPressed Then Return
        _IsHandlingGoPressed = True
        Try
            RaiseEvent GoPressedEvent(Me, EventArgs.Empty)
            If _QaeState Is Nothing OrElse Not _QaeState.IsRunning Then Return
            Await _StartNextItemInProgress.WaitAsync()
            Try
                Await StartNextItemAsync()
            Finally
                _StartNextItemInProgress.Release()
            End Try
        Finally
            _IsHandlingGoPressed = False
        End Try
    End Function

#End Region

#Region "Commands"

    Public ReadOnly Property RecalculateTimingCommand As DelegateCommand
        Get
            If _RecalculateTimingCommand Is Nothing Then
                _RecalculateTimingCommand = New DelegateCommand(
                    Sub() RequestUpdateLogItemTiming(New UpdateLogItemTimingParams(True, True, True) With {.ForceRecalculate = True}, False),
                    Function() _QaeState IsNot Nothing AndAlso _QaeState.IsRunning AndAlso Not SegEditMode)
            End If
            Return _RecalculateTimingCommand
        End Get
    End Property

    Public ReadOnly Property PreCueCommand As DelegateCommand Implements IQae.PreCueCommand
        Get
            If _PreCueCommand Is Nothing Then _PreCueCommand = New DelegateCommand(Sub() RequestCheckEnoughMediaItemsFullyCued(True))
            Return _PreCueCommand
        End Get
    End Property

    ''' <summary>
    ''' Switches the current item's chain type between stop and auto.
    ''' </summary>
    Public ReadOnly Property ToggleCurrentItemChainTypeCommand As DelegateCommand Implements IQae.ToggleCurrentItemChainTypeCommand
        Get
            If _ToggleCurrentItemChainTypeCommand Is Nothing Then
                _ToggleCurrentItemChainTypeCommand = New DelegateCommand(
                    Sub()
                        Dim item = _ActiveItems.MainItem
                        If item?.LogItem Is Nothing OrElse FullLog Is Nothing Then Return
                        Dim newChainType As LogItemChainTypeEnum = If(item.LogItem.ChainType = LogItemChainTypeEnum.Stop, LogItemChainTypeEnum.Auto, LogItemChainTypeEnum.Stop)
                        Dim unused = FullLog.SetItemChainTypeAsync(item.LogItem.ItemSequence, newChainType, SilentMode)
                    End Sub)
            End If
            Return _ToggleCurrentItemChainTypeCommand
        End Get
    End Property

    ''' <summary>
    ''' Switches between automated and manual (live) from the main item, as the log's live button does.
    ''' </summary>
    Public ReadOnly Property ToggleModeCommand As New DelegateCommand(
        Sub()
            If _QaeState Is Nothing Then Return
            Dim newMode = If(_QaeState.Mode = QaeModeEnum.Manual, QaeModeEnum.Automated, QaeModeEnum.Manual)
            Dim unused = ChangeModeAsync(_QaeState.MainItemSequence, newMode, IQae.ChangeModeReasonEnum.Toggle, True, False, SilentMode)
        End Sub) Implements IQae.ToggleModeCommand

    ''' <summary>
    ''' Go, for the reason given (QaeGoReasonEnum).
    ''' </summary>
    Public ReadOnly Property GoCommand As System.Windows.Input.ICommand = New DelegateCommand(Of QaeGoReasonEnum?)(
        Sub(reason) GoPressedAsync(If(reason, QaeGoReasonEnum.ManualGo))) Implements IQae.GoCommand

    ''' <summary>
    ''' The engine stops: its loop ends and it takes no more work.
    ''' </summary>
    Public Sub TerminateQae() Implements IQae.TerminateQae
        SetStateMode(QaeModeEnum.Stopped)
        _EngineWorkRequested.Set()
        _EngineLoopTask = Nothing
    End Sub

#End Region

#Region "Log work"

    ''' <summary>
    ''' Undoes auto-trim in the log from the sequence given on: unplayed items lose their trims,
    ''' fades and play rates and dropped items come back; auto-filled items go when
    ''' deleteAutoFilledItems.
    ''' </summary>
    Private Async Function RemoveAutoFadeAndRestoreDroppedAsync(fromSequence As LogItemSequence, deleteAutoFilledItems As Boolean, silentMode As Boolean) As Task
        Dim myrLoc = TryCast(_MyriadDatabase, MyriadDatabase)
        If myrLoc Is Nothing OrElse FullLog Is Nothing OrElse fromSequence.SequenceBase <= 0 Then Return
        Const rangeFilter As String = " WHERE (([SequenceBase]=@sequenceBase AND [SequenceIndex]>=@sequenceIndex) OR [SequenceBase]>@sequenceBase) AND ([ItemStatus] & @everPlayed)=0"
        Try
            Using connection As SqlClient.SqlConnection = myrLoc.GetNewDbConnection(False)
                Dim sqlRestore As String = "UPDATE [" & FullLog.TableName & "] SET [AutoTrimMode]=NULL,[AutoTrim]=NULL,[AutoTrimPlayRate]=NULL,[ItemStatus]=[ItemStatus] & ~@dropped" & rangeFilter
                Using command As New SqlClient.SqlCommand(sqlRestore, connection)
                    command.Parameters.Add("@sequenceBase", SqlDbType.Int).Value = fromSequence.SequenceBase
                    command.Parameters.Add("@sequenceIndex", SqlDbType.Int).Value = fromSequence.SequenceIndex
                    command.Parameters.Add("@everPlayed", SqlDbType.Int).Value = CInt(LogItemStatusEnum.EverPlayed)
                    command.Parameters.Add("@dropped", SqlDbType.Int).Value = CInt(LogItemStatusEnum.Dropped)
                    Await command.ExecuteNonQueryAsync()
                End Using
                If deleteAutoFilledItems Then
                    Dim sqlDelete As String = "DELETE FROM [" & FullLog.TableName & "]" & rangeFilter & " AND ([ItemFlags] & @autoGenned)<>0"
                    Using command As New SqlClient.SqlCommand(sqlDelete, connection)
                        command.Parameters.Add("@sequenceBase", SqlDbType.Int).Value = fromSequence.SequenceBase
                        command.Parameters.Add("@sequenceIndex", SqlDbType.Int).Value = fromSequence.SequenceIndex
                        command.Parameters.Add("@everPlayed", SqlDbType.Int).Value = CInt(LogItemStatusEnum.EverPlayed)
                        command.Parameters.Add("@autoGenned", SqlDbType.Int).Value = CInt(LogItemFlagsEnum.AutoGenned)
                        Await command.ExecuteNonQueryAsync()
                    End Using
                End If
            End Using
            RequestUpdateActiveItems(True)
        Catch ex As Exception
            ReportError("removing auto-fades and restoring dropped items", ex, Not silentMode)
        End Try
    End Function

    ''' <summary>
    ''' Clears the play markers of the hour, from its start.
    ''' </summary>
    Private Async Sub RemoveAllPlayMarkersForHour(sequenceBase As Integer)
        If FullLog Is Nothing Then Return
        Await FullLog.RemoveItemsPlayMarkersAsync(sequenceBase, 0)
    End Sub

    ''' <summary>
    ''' A secondary that sits before its main item in the log (a link into it) plays first.
    ''' </summary>
    Private Sub UpdateQaeItemAutomaticOffsets(item As QaeBaseItem, secondary As QaeBaseItem)
        If item?.LogItem Is Nothing Then Return
        If secondary?.LogItem Is Nothing Then
            item.SecondaryPlayFirst = False
            Return
        End If
        item.SecondaryPlayFirst = secondary.LogItem.ItemSequence.IsBefore(item.LogItem.ItemSequence)
    End Sub

    ''' <summary>
    ''' Schedules the current hour, or the next one, in the log; one run at a time. With
    ''' runInBackground the caller gets the task without waiting for it.
    ''' </summary>
    Private Function RunAutoScheduleAsync(nextHour As Boolean, isNonDatedAdvert As Boolean, reason As ScheduleReasonEnum, runInBackground As Boolean) As Task(Of AutoScheduleResult)
        Dim running = _AutoSchedulingTask
        If running IsNot Nothing AndAlso Not running.IsCompleted Then Return running
        Dim myrLoc = TryCast(_MyriadDatabase, MyriadDatabase)
        If myrLoc Is Nothing OrElse _QaeState Is Nothing Then Return Task.FromResult(New AutoScheduleResult(False))
        Dim hourUtc As Date = _QaeState.CurrentHourDateTimeUtc
        If nextHour Then hourUtc = hourUtc.AddHours(1)
        Dim state As QaeState = _QaeState
        Dim schedulingTask As Task(Of AutoScheduleResult) = Task.Run(
            Async Function() As Task(Of AutoScheduleResult)
                Await _AutoSchedulerSemaphore.WaitAsync()
                Try
                    Dim scheduler As New AutoSchedule(myrLoc, _StationId, Nothing)
                    Return scheduler.Schedule(New AutoSchedule.AutoScheduleParams(Me, hourUtc, hourUtc, reason, state, Nothing) With {.SilentMode = True})
                Catch ex As Exception
                    ReportError("scheduling the log from the audio engine", ex, False)
                    Return New AutoScheduleResult(False, ex.Message)
                Finally
                    _AutoSchedulerSemaphore.Release()
                End Try
            End Function)
        _AutoSchedulingTask = schedulingTask
        Return schedulingTask
    End Function

    ''' <summary>
    ''' Makes sure an AI voice link has its audio: placed against the items around it and
    ''' rendered once; a render already running is awaited. With no database log the host is
    ''' asked to render it.
    ''' </summary>
    Private Async Function CheckAndRenderAiVoiceLinkAsync(logItem As LogItem, logItems As LogItems) As Task(Of BooleanResult)
        If logItem Is Nothing OrElse Not logItem.IsAiVoiceLink Then Return BooleanResult.TrueResult
        Dim voiceLink As New AiVoiceLinkItem(logItem)
        If voiceLink.Status <> AiVoiceLinkItemStateEnum.DoesntExist AndAlso voiceLink.MediaId <> 0 Then Return BooleanResult.TrueResult
        Dim log = FullLog
        If log Is Nothing Then
            RaiseEvent RequestAiVoiceLinkGeneration(Me, New QaeItemEventArgs(GetQaeItem(logItem.Reference)))
            Return New BooleanResult(False)
        End If
        Dim render As AiRenderTask = _AiRenderTasks.GetOrAdd(logItem.Reference,
            Function(reference)
                Return New AiRenderTask With {.LogReference = reference, .RenderTask = Task.Run(
                    Async Function() As Task(Of Boolean)
                        log.AutoPlaceAiVoiceLink(logItem, voiceLink, logItems?.ToList())
                        Dim generated = Await log.GenerateAiVoiceLinkMediaAsync(logItem, voiceLink, Nothing)
                        Return generated?.Result IsNot Nothing
                    End Function)}
            End Function)
        Try
            Return New BooleanResult(Await render.RenderTask)
        Catch ex As Exception
            Return New BooleanResult(ex)
        Finally
            Dim removed As AiRenderTask = Nothing
            If render.RenderTask.IsCompleted Then _AiRenderTasks.TryRemove(logItem.Reference, removed)
        End Try
    End Function

#End Region

#Region "Transfers"

    Public ReadOnly Property ActiveQaeTransfersOut As ObservableCollection(Of SmartTransfer)
        Get
            Return _ActiveQaeTransfersOut
        End Get
    End Property

    ''' <summary>
    ''' Cancels every outgoing transfer of playback.
    ''' </summary>
    Public Async Function CancelSmartTransferAsync() As Task
        For Each transfer In _ActiveQaeTransfersOut.ToList()
            transfer.Cancel()
            _ActiveQaeTransfersOut.Remove(transfer)
        Next
        _ActiveQaeTransferOut = Nothing
        Await Task.CompletedTask
    End Function

#End Region

End Class
