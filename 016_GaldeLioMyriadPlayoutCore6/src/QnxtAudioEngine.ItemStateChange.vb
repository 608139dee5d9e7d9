Imports System.Threading
Imports GaldeLio.Common6.UI.Prism
Imports GaldeLio.Licensing6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadMediaEngineCore6.MyriadMediaEngine
Imports Prism.Events

Partial Public Class QnxtAudioEngine
    Inherits QaeBase
    Implements IQae


#Region "Qblx Engine Events"

    ''' <summary>
    ''' Async Sub: exceptions after an Await cannot reach the raiser of the event. Each case leaves
    ''' through Exit Select when its preconditions fail.
    ''' </summary>
    Private Async Sub _ActiveItems_QaeItemStateChangeEvent(sender As QaeBaseItem, e As QaeBaseItem.StateChangeEventArgs) Handles _ActiveItems.QaeItemStateChangeEvent
        Dim DebugString As String

        Select Case e.ChangeType
            Case QaeBaseItem.StateChangeEventArgs.ChangeTypeEnum.RequestToBePlayed
                ' RequestToBePlayed must carry StateChangeGoEventArgs, otherwise this cast throws.
                Dim es = CType(e, QaeBaseItem.StateChangeGoEventArgs)
                DebugString = $"ActiveEventStateChangeEventHandler.RequestToBePlayed, reason:{es.Reason}"
                Append(DebugString, DebugMode.FullDebug)
                ' Index 0 is the current item and index 1 the next one. Only items further down
                ' are moved up to index 1, and an index of -1 (sender not in the list) is skipped.
                Dim itemIndex As Integer = _ActiveItems.Items.IndexOf(sender)

                ' If the item is not at the top of the item list then it needs moving.
                '   - This would only be requested if a secondary had not been created in time
                '   - It's also possible if a user selected an item to come next but the event handler didn't get called.

                If itemIndex > 1 AndAlso FullLog IsNot Nothing Then

                    ' Request MD to change the startOrder of our item and the following item.

                    Dim result = FullLog.MoveLogItem(sender.LogItem.ItemSequence, _ActiveItems.Items(1).LogItem.ItemSequence, True, _SilentMode)

                    ' Confirm that we didn't have a problem with the move in the Log
                    If result.SequenceBase = 0 Then Exit Sub

                    ' Log move is OK so move the item in our list
                    sender.LogItem.ItemSequence = result

                    ' The local list is reordered only after the log accepted the move. Errors
                    ' from the local move are swallowed, so GoPressedAsync still runs.
                    Try
                        _ActiveItems.MoveItem(itemIndex, 1)
                    Catch ex As Exception

                    End Try

                End If

                ' This runs whether or not a move was needed, and also when FullLog is Nothing.
                Await GoPressedAsync(es.Reason)

            Case QaeBaseItem.StateChangeEventArgs.ChangeTypeEnum.StartedLevelChanged

                ' Partial start levels such as WaitingForSecondary are ignored; only a full start
                ' records times and counts.
                If sender.HasStarted <> QaeItemHasStartedEnum.FullyStarted Then Exit Select

                ' Only the controlling instance writes start times to the log.
                If FullLog IsNot Nothing AndAlso _OnAirControl IsNot Nothing AndAlso _OnAirControl.IsController Then
                    With sender
                        .LogItem.EstimatedStartDateTimeUtc = .StartDateTimeUtc
                        ' This is not awaited; the local estimate is set first and the handler
                        ' carries on.
                        FullLog.SetItemStartTimeAsync(.LogItem.ItemSequence, .StartDateTimeUtc)
                    End With

                End If

                If sender.SecondaryPlayFirst Then
                    UpdateNowPlayingInformationAsync(True, False, UpdateReasonEnum.ItemStartedLevelChanged)
                    RequestUpdateLogItemTiming(New UpdateLogItemTimingParams(True, True, True), True)

                End If

                ' Keep a count of the items started. Used by SendLogItemTimingsAutoUpdateAsyncNew to decide if we should send to db.
                Interlocked.Increment(_ItemsStartedCount)

            Case QaeBaseItem.StateChangeEventArgs.ChangeTypeEnum.PositionChanged

                ' Only the current item drives main timing. On an empty list FirstOrDefault is
                ' Nothing, so no sender matches.
                If sender IsNot _ActiveItems.Items.FirstOrDefault Then Exit Select

                UpdateQaeStateMainItemTiming(sender)

            Case QaeBaseItem.StateChangeEventArgs.ChangeTypeEnum.SecondaryPositionChanged
                ' Secondary position counts for the current item only while it waits for its
                ' secondary.
                If sender IsNot _ActiveItems.Items.FirstOrDefault OrElse sender.HasStarted <> QaeItemHasStartedEnum.WaitingForSecondary Then Exit Select

                UpdateQaeStateMainItemTiming(sender)


            Case QaeBaseItem.StateChangeEventArgs.ChangeTypeEnum.PreCueNext
                ' Trigger when we get to a time that we should precue the next items.

                If QaeState Is Nothing OrElse QaeState.Mode = DbCoreShared.QaeModeEnum.Standby Then Exit Select

                ' An item has been precued so we should set IsNextItemPreCued on it, so that the cnrol screen knows about it.
                ' NOTE: We can't query the secondary on the itemstate because secondary items are removed from completed items when they finish.
                sender.IsNextItemPreCued = True
                ' Example: if this returns 3, at least 4 active items are needed (the current one
                ' plus 3 ahead). With fewer, an update is requested and the cue check is skipped.
                Dim minNeededQaeItemCount As Integer = _Log.StationSettings.Qae.GetMaxNumberActiveItemsAhead
                ' A current item that may end early only needs one item queued behind it.
                If e.CurrentItemMayBeShort Then minNeededQaeItemCount = 1
                DebugString = $"ActiveEvent_PreCueNextItem - minNeededQaeItemCount:{minNeededQaeItemCount}"
                Append(DebugString, DebugMode.FullDebug)
                ' In SegEdit mode the count check is bypassed, so the cue check always runs.
                If Not SegEditMode And _ActiveItems.ItemsCount < minNeededQaeItemCount + 1 Then
                    ' Assume that we're having problems so request to update Qae before triggering the PreCueItems code.
                    DebugString = "Running low on ActiveItems, setting UpdateActiveItemsRequested=True"
                    Append(DebugString, DebugMode.Warning)
                    RequestUpdateActiveItems(False)
                    Exit Select
                Else
                    RequestCheckEnoughMediaItemsFullyCued(SegEditMode)
                End If

            Case QaeBaseItem.StateChangeEventArgs.ChangeTypeEnum.CueNext
                ' Trigger when we get to a time that we should cue the next items.

                If QaeState Is Nothing OrElse QaeState.Mode = DbCoreShared.QaeModeEnum.Standby Then Exit Select

                ' An item has been precued so we should set IsNextItemPreCued on it, so that the cnrol screen knows about it.
                ' NOTE: We can't query the secondary on the itemstate because secondary items are removed from completed items when they finish.
                ' NOTE: OUT:  The NexItemCued sets the NextItemPrecued flag, so is more definitive.
                sender.IsNextItemPreCued = True
                ' Both flags are set because a cue implies a precue.
                sender.IsNextItemCued = True
                Dim minNeededQaeItemCount As Integer = _Log.StationSettings.Qae.GetMaxNumberActiveItemsAhead
                If e.CurrentItemMayBeShort Then minNeededQaeItemCount = 1
                DebugString = $"ActiveEvent_CueNextItem - minNeededQaeItemCount:{minNeededQaeItemCount}"
                Append(DebugString, DebugMode.FullDebug)
                If Not SegEditMode And _ActiveItems.ItemsCount < minNeededQaeItemCount + 1 Then
                    ' Assume that we're having problems so request to update Qae before triggering the PreCueItems code.
                    DebugString = "Running low on ActiveItems, setting UpdateActiveItemsRequested=True"
                    Append(DebugString, DebugMode.Warning)
                    RequestUpdateActiveItems(False)
                    Exit Select
                Else
                    ' Unlike PreCueNext, which passes SegEditMode, CueNext always passes True.
                    RequestCheckEnoughMediaItemsFullyCued(True)
                End If

            Case QaeBaseItem.StateChangeEventArgs.ChangeTypeEnum.StartNext

                ' If the item is the UpComing item then set the IsNextItemStarted flag so that the control screen knows.
                sender.IsNextItemStarted = True

                ' item is effectively on-air, but we haven't actually turned the pot up yet.

                ' Only proceed if the sender is the currentItem
                If sender IsNot _ActiveItems.Items.FirstOrDefault Then Exit Select

                ' We might be on a slot that has no defaultlist source, if so, we might already have gone
                ' to standby, so we should ignore this even until Standby changes.
                ' In Instant mode we keep requesting StartNextItem, so if state is standby - exit

                If _QaeState.Mode = DbCoreShared.QaeModeEnum.PlayoutDefaultList AndAlso sender.LogItem.ChainType = LogItemChainTypeEnum.Stop Then Exit Select

                ' Reached only for the current item, and never for a chain type 0 item in default
                ' list mode.
                RequestStartNextItem()

            Case QaeBaseItem.StateChangeEventArgs.ChangeTypeEnum.Completed

                ' An item has completed. Raise the event to notify anybody who is interested
                ' (like mediawall)

                ' Add to list of items to be marked as done.
                ' It can't be marked as done until the end of the item has been confirmed in case we need it back later.
                AddToMarkItemsDoneList(sender)

                ' This is raised after the item is queued for marking done.
                RaiseEvent ItemCompletedEvent(Me, New QaeItemEventArgs(sender))

            Case QaeBaseItem.StateChangeEventArgs.ChangeTypeEnum.SecondaryStarted
                ' SecondaryStarted has now been set so that whatever else is required to be stared can be done before the pots sre turned up.

                ' get the secondary from the sender
                Dim secondary = sender?.SecondaryQaeItem

                ' update estimated start time in the full Log.
                If secondary IsNot Nothing AndAlso FullLog IsNot Nothing AndAlso _OnAirControl IsNot Nothing AndAlso _OnAirControl.IsController Then
                    With secondary
                        If FullLog IsNot Nothing AndAlso .LogItem IsNot Nothing Then
                            .LogItem.EstimatedStartDateTimeUtc = .StartDateTimeUtc
                            FullLog.SetItemStartTimeAsync(.LogItem.ItemSequence, .StartDateTimeUtc)
                        End If
                    End With
                End If

                ' Keep a count of the items started. Used by SendLogItemTimingsAutoUpdateAsyncNew to decide if we should send to db.
                Interlocked.Increment(_ItemsStartedCount)

            Case QaeBaseItem.StateChangeEventArgs.ChangeTypeEnum.SecondaryCompleted

                ' SecondaryCompleted must carry StateChangeSuccessEventArgs, otherwise this cast
                ' throws.
                Dim es = CType(e, QaeBaseItem.StateChangeSuccessEventArgs)
                DebugString = $"QaeCurrentItem_SecondaryCompleted successfully:{es.Success.ToString}"
                Append(DebugString, DebugMode.FullDebug)

                ' we should make sure that the QaeCurrentSecondaryItem is removed from the QaeItem if it still exists (for reversion)

                Dim secondary = sender?.SecondaryQaeItem
                ' There is no secondary to unlink.
                If secondary Is Nothing Then Exit Select

                ' Break the link with the old secondary
                sender.SecondaryQaeItem = Nothing

                ' The link to the secondary was already broken above, so a secondary that never
                ' aired is dropped here without being marked done or completed.
                If Not secondary.HasEverBeenOnAir Then
                    ' The secondary has not been on air but may have Cued or PreCued.
                    Exit Select
                End If

                ' A secondary that aired and succeeded is marked done. One that failed is set to
                ' Completed so it cannot be picked up again.
                If es.Success Then
                    ' We have already added the secondary to the after list when the secondary started playing and ReplacePrimaryRequested was set to true.

                    ' The secondary needs to be added to Emitted singly list so that it can be marked as done when it reaches the start of the log.  (only needed when primary has HasEverBeenOnAir = True)
                    AddToMarkItemsDoneList(secondary)

                Else
                    ' The secondary did not successfully play, move it to the completed items list.
                    Await UpdateQaeItemPlayingStateAsync(secondary, LogItemPlayingStateEnum.Completed, False).ConfigureAwait(False)
                End If

        End Select


    End Sub

#End Region

#Region "Cmd_StartNextItemAsync"

    ' Basic Routine to start the next Main item playing during normal mode operation.
    ' Note, it doesn't always move the "Current" item on to the next item becaue sometimes a "DefaultList" item jumps in front.
    ' NOTE IMPORTANT:
    '      To avoid the very serious "Deleted but not removed" problem, 
    '       the completed item should have been marked as done before it is removed from the ActiveItemList.
    Private Async Function StartNextItemAsync() As Task
        Dim DebugString As String

        EnterMethod2(DebugMode.Warning, $"(StationId:{_StationId})")
        ' This is set before the empty check, so it is raised even when there is nothing to start.
        _SignalNextItemStarted = True
        ' The item at index 0 is the one being replaced.
        Dim completedItem As QaeBaseItem = _ActiveItems.Items.FirstOrDefault
        If completedItem Is Nothing Then
            ExitMethod2(DebugMode.Warning, $"(StationId:{_StationId}) No items found in ActiveItems")
            Exit Function
        End If

        DebugString = $"(StationId:{_StationId}) CurrentItem:" & completedItem.ToString
        Append(DebugString, DebugMode.Warning)

        Dim completedItemIndex As Integer = 0
        Dim itemIndex As Integer = completedItemIndex + 1
        ' Only the current item remains. Refill once from the database before treating the engine
        ' as out of items, because found log items may not have active items yet.
        If itemIndex > _ActiveItems.ItemsCount - 1 Then
            ' when items are added the logEvent is marked as found (state=1) but the QaeItem is not created yet,
            ' If there are a number of items all in a row, each one has found set to true but no new Qaeitems have yet been created for the end of our list.
            ' In some instancs this is 5 items long.

            ' If this is the case we should request a LogItemUpdate to get the new items added first before we assume that we have run out of items.
            DebugString = $"(StationId:{_StationId}) Run out of logitems, requesting more"
            Append(DebugString, DebugMode.Warning)

            ' Don't go looking for more items in segEdit mode because the query will be cancelled by trimLogs when it returns with the last item.
            If Not SegEditMode Then
                ' We need to make sure that we've added the extra log items to our list before we try again.
                ' So we need to call UpdateActiveItems
                If Await UpdateActiveItemsListFromDatabaseAsync(False) = UpdateActiveItemsListResultEnum.NoMoreItemsFound Then
                    ExitMethod2(DebugMode.Warning, $"(StationId:{_StationId}) No more items in QAE")
                    Exit Function
                End If
            End If

        End If

        ' Checked again because the refill may have added nothing, and in SegEdit mode no refill
        ' is attempted.
        If itemIndex > _ActiveItems.ItemsCount - 1 Then

            ' If we're in segEdit mode then the activeitems are finished because the end of the log was reached,
            ' otherwise we must have run out of logitems.

            If Not SegEditMode Then
                ' This should not happen so send a notification
                DebugString = $"(StationId:{_StationId}) No items left in engine, changing to Standby (itemIndex:{itemIndex.ToString}, ActiveItemsCount:{_ActiveItems.ItemsCount})"
                Append(DebugString, DebugMode.Warning)
                ChangeToStandbyMode(IQae.ChangeModeReasonEnum.NoItemsAvailable, True)

                Dim np = Notifications.Manager.GetNotificationParams(Notifications.NotificationTypeEnum.ActiveItemsListReducing, Log.StationInfo.StationName)
                DirectCast(_MyriadDatabase, MyriadDatabase).NotificationManager.TriggerNotificationAsync(Notifications.NotificationTypeEnum.ActiveItemsListReducing, CStr(Log.StationInfo.FamilySettingsStationId), np)
            Else

                ' In SegEdit the itemIndex is always going to be empty.
                ' The startNextItem rourine will get called early after SegEdit has finished.  
                ' We just want to eliminate the notification in this instance.
                Try
                    ' In SegEdit mode, standby is entered only if the list is empty or its head
                    ' has completed. Any exception here also leads to standby.
                    If ActiveItems Is Nothing OrElse ActiveItems.ItemsCount = 0 OrElse ActiveItems.GetItem(0).IsCompleted Then
                        DebugString = $"(StationId:{_StationId})  No items left in engine, changing to Standby (itemIndex:{itemIndex.ToString}, ActiveItemsCount:{_ActiveItems.ItemsCount})"
                        Append(DebugString, DebugMode.Warning)
                        ChangeToStandbyMode(IQae.ChangeModeReasonEnum.NoItemsAvailable, True)
                    End If
                Catch ex As Exception
                    ' If something goes wrong then assume standby
                    DebugString = $"(StationId:{_StationId})  No items left in engine, changing to Standby (itemIndex:{itemIndex.ToString}, ActiveItemsCount:{_ActiveItems.ItemsCount})"
                    Append(DebugString, DebugMode.Warning)
                    ChangeToStandbyMode(IQae.ChangeModeReasonEnum.NoItemsAvailable, True)

                End Try

            End If

            ExitMethod2(DebugMode.Warning, $"(StationId:{_StationId}) No more items in QAE")
            Exit Function
        End If

        Dim QaeNextItem As QaeBaseItem = _ActiveItems.Items(itemIndex)

        DebugString = $"(StationId:{_StationId}) QAENextItem Ref: {QaeNextItem.ToString}"
        Append(DebugString, DebugMode.Warning)

        ' Raise the ActiveItemPromotedEvent so that the state of the DB and other market facing resources can be altered.
        Dim eventArgs As New QaeItemEventArgs(QaeNextItem)
        ' Subscribers can veto the promotion by setting Cancel. When they do, nothing is removed
        ' or started, and ActiveItemPromotedEvent is not raised.
        RaiseEvent PreviewActiveItemPromotedEvent(Me, eventArgs)

        If eventArgs.Cancel Then
            ' Don't do anything
        Else
            ' A Cancelled itemReference is not completed, will stopped, killed etc and will be removed from active items during start play process.
            ' But we shouldn't mark it as done just in case it needs to be re-played some other time.
            If completedItem.IsCompleted Then
                ' A completed item is queued to be marked done before it leaves the active list,
                ' so it is never removed while still undone in the log.
                AddToMarkItemsDoneList(completedItem)
                RemoveItemFromActiveItems(completedItem)
            Else
                ' An item that is not completed (stopped, killed or cancelled) is moved to the
                ' completed items without being marked done, so it can still be replayed later.
                RemoveItemFromActiveItems(completedItem)
                AddItemToCompletedItems(completedItem)
            End If

            ' This is read after removal; the reference stays on the removed item object.
            Dim completedSecondaryItem = completedItem.SecondaryQaeItem
            If completedSecondaryItem IsNot Nothing AndAlso completedSecondaryItem.HasEverBeenOnAir Then
                ' The just completed secondary item was actually started, just make sure it is removed from the activeItemList:

                ' NOTE: I think we only need to mark the item as done here and not
                ' remove it from the ActiveItemsList

                If completedSecondaryItem.HasStarted Then
                    ' The secondary has been started and has either completed and finished playing or has just been stopped/cued.
                    ' It hasn't been removed from the activeItemsList, it will be done in the PotDown routine, so just mark it as having been completed.
                    AddToMarkItemsDoneList(completedSecondaryItem)

                Else
                    '  The secondary hasn't completed and started playing, so it will be somewhere in the QAE and maybe Cueing.
                    '  since there is no cue cancel command, we should make sure that it can't start playing.
                    UpdateQaeItemPlayingStateAsync(completedSecondaryItem, LogItemPlayingStateEnum.Completed, False).ConfigureAwait(False)

                End If
            End If

            ' Set the latest item as next to be played in the SEM and Publish it to Mars.
            ' Has to be done after the completedSecondaryItem has been obtained.

            ' Save a local copy of the NewState because it's going to be wiped by the ActiveItemsList BindingList during removal of items.
            ' NOTE:  Hopefully the completedItem can be found and removed and the newCurrentItem added before the Pot is turned up.
            ' So, we shouldn't need to check for times and fix after it has been cued for playing.
            Dim QaeNewCurrentItem As QaeBaseItem = QaeNextItem
            ' The state shows the new main item before PlayAsync, so it is published before the
            ' audio actually starts.
            SetQaeStateMainItem(QaeNextItem)

            ' The next item has been selected and published to Mars, Now we need to make sure it is active in the engine.

            ' The Qae item has been cued and is ready for playing. Now Start playing it.
            ' Wait for the item to actually start playing so that we can start the next item in its chain playing.

            If Await QaeNewCurrentItem.PlayAsync = QaeBaseItem.CueResultEnum.Success Then

                DebugString = $"(StationId:{_StationId}) Started new 'current' item playing '{QaeNextItem.ToString}'"
                Append(DebugString, DebugMode.Warning)
                ' The Playing state is recorded only on a successful start. On failure the item
                ' stays as the state's main item without it.
                Await UpdateQaeItemPlayingStateAsync(QaeNextItem, LogItemPlayingStateEnum.Playing, True).ConfigureAwait(False)
            Else
                DebugString = $"(StationId:{_StationId}) Failed to start the new 'current' item playing"
                Append(DebugString, DebugMode.Warning)
            End If

            ' This is read after PlayAsync, so it reflects whether the item reached FullyStarted
            ' by then.
            Dim itemHasStarted As Boolean = QaeNewCurrentItem.HasStarted = QaeItemHasStartedEnum.FullyStarted

            ' The pending flag is cleared first, so a request is made only when at least 1 second
            ' remains.
            _UpdateLogItemTimingRequested = False
            If QaeNewCurrentItem.EffectiveRemainingTime >= TimeSpan.FromSeconds(1) Then

                ' Request an update and don't start a timer to try and force an update at the item start time
                '   because we know for sure that the update will not go before the items start time anyway as it's already playing.
                RequestUpdateLogItemTiming(New UpdateLogItemTimingParams(False, itemHasStarted, True), True)
            End If

            Dim includeAudioDeckInNowPlaying As Boolean = False
            If QaeNewCurrentItem.LogItem IsNot Nothing Then

                ' If we're in lineOutMode then always send the audio deck now playing information, so that we can see what's happening on the seach deck.
                If QaeNewCurrentItem.HasChainType And QaeNewCurrentItem.LogItem.ChainType = LogItemChainTypeEnum.Stop And _QaeState.Mode = DbCoreShared.QaeModeEnum.PlayoutDefaultList Then
                    includeAudioDeckInNowPlaying = True
                Else

                    Select Case QaeNewCurrentItem.QaeType
                        ' Command items never send now-playing information unless the default list
                        ' rule above applied.
                        Case QaeBaseItem.QaeItemTypeEnum.CommandItem
                        Case Else
                            includeAudioDeckInNowPlaying = _Log.StationSettings.GetMyriadItemTypeDetails(QaeNewCurrentItem.LogItem.ItemType).CanSendToOcp
                    End Select

                End If

            End If

            ' We've just promoted the ActiveItem so that it becomes the current item,  send the Now Playing information to the database.
            If includeAudioDeckInNowPlaying Then UpdateNowPlayingInformationAsync(True, False, UpdateReasonEnum.QaeStartNextItem)

            ' The fallback list is sent only when at least 5 seconds remain. The call is not
            ' awaited.
            If QaeNewCurrentItem.EffectiveRemainingTime >= TimeSpan.FromSeconds(5) Then
                ' On average, the fallback list takes 1 second to generate because the library returns so quickly when restructuring a log.
                ' We will only send the fallback list if this item is long enough for the player to get it back in its list.
                SendFallbackListToEngineAsync()

            End If

            ' newItem may or may not be playing at this point
            ' DJBoothController uses this event to zero the timer deltas display.
            ' LocalAdbackRadioController also uses the event.
            QaeNewCurrentItem = Nothing

            ' The same args as the preview event are passed, so subscribers see the same promoted
            ' item.
            RaiseEvent ActiveItemPromotedEvent(Me, eventArgs)

        End If

        ExitMethod2(DebugMode.Warning, $"(StationId:{_StationId}) ")

    End Function

#End Region

End Class
