' Reconciles the engine's list of active (cued) items with a freshly supplied run of log items,
' and reports whether anything was newly cued. A first pass starts AI voice link renders for the
' nearest items, awaiting those that are about to play. A second pass walks two cursors in step,
' one over the log items and one over the active items. It skips runs of pauses and drops items
' that cannot play, and it holds back a sweeper-set item so it becomes the secondary of the item
' after it. Each surviving log item then updates, replaces or is appended to the active item at
' the cursor. Afterwards, active items past the cursor are closed, the fully cued count is topped
' up, the database notification range is reset, and now-playing information is refreshed if
' anything was cued.
Imports System.Threading.Tasks
Imports System.Collections.Concurrent
Imports System.Data.SqlClient
Imports GaldeLio.Common6
Imports GaldeLio.Licensing6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.Multimedia6
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.SmoothStream6

Partial Public Class QnxtAudioEngine
    Inherits QaeBase


#Region "UpdatedGreetingTimes"

    ''' <summary>
    ''' Returns Success_ChangesWereMadeAndEventRaised only when at least one item was appended or
    ''' replaced and cued successfully, otherwise Success_NoChangesWereMade. In-place updates of
    ''' existing items raise their own event but do not count as changes here. When
    ''' autoChosenItemsMayHaveChanged is False, media already chosen for matching active items is
    ''' reused rather than picked again.
    ''' </summary>
    Public Async Function UpdateActiveItemsFromLogItemsAsync(logItems As LogItems, autoChosenItemsMayHaveChanged As Boolean) As Task(Of UpdateActiveItemsListResultEnum)


        ___BRDebug.EnterMethod2(DebugMode.Qae, $"StationId:{_StationId}, autoChosenItemsMayHaveChanged: {autoChosenItemsMayHaveChanged.ToString}")

        Dim callUpdateNowPlayingCue As Boolean = False

        ' Append where relevant after last active item (should only be at startup from LoadFromLog
        Dim logItemIndex As Integer
        ' activeQaeItemIndex is the cursor into _ActiveItems. A waiting-for-go item or an item
        ' whose log reference is 0 in slot 0 is not matched against the log, so log item 0 is
        ' compared with active slot 1 instead.
        Dim activeQaeItemIndex As Integer = 0
        If _ActiveItems.ItemsCount > 0 Then
            If _ActiveItems._List(0).QaeType = QaeBaseItem.QaeItemTypeEnum.WaitingForGoItem OrElse _ActiveItems._List(0).LogItem.Reference = 0 Then
                activeQaeItemIndex = 1 ' Skip this item
            End If
        End If

        ' Update/ Append/ Remove items
        If logItems.Count > 0 Then
            ___BRDebug.Append($"{logItems.Count} logItems supplied, first is '{logItems(0).ToString()}'", DebugMode.Qae, DebugIndent.None)
        Else
            ___BRDebug.Append($"no LogItems passed in!?", DebugMode.Qae, DebugIndent.None)
        End If
        ' With no log items, limit is -1, so the render loop is skipped and the walk below never
        ' runs. The removal step then clears every active item from the cursor onward.
        Dim limit As Integer = logItems.Count - 1

        For logItemIndex = 0 To limit
            Dim tmpLogItem As LogItem = logItems(logItemIndex)
            ' Only voice links whose status enum orders before DoesntExist are rendered here. The
            ' AiVoiceLinkItem wrapper is built just to read that status.
            If tmpLogItem.IsAiVoiceLink AndAlso New AiVoiceLinkItem(tmpLogItem).Status < AiVoiceLinkItemStateEnum.DoesntExist Then
                ' Autorender next item
                Dim render As Boolean = False
                Dim makeImmediateReady = False

                ' Position in the supplied list decides urgency. When not starting, log items 0
                ' and 1 are always rendered and awaited; while starting, items 0 to 2 are. For
                ' example, item 2 outside startup only renders through the time rule below.
                If logItemIndex < If(QaeState.IsStarting, 3, 2) Then
                    render = True
                    makeImmediateReady = True
                Else
                    ' Date.MinValue means no start estimate, so such an item past the first few
                    ' positions is never rendered by this pass.
                    If tmpLogItem.EstimatedStartDateTimeUtc > Date.MinValue Then

                        Dim estimatedTimeUntilStart As TimeSpan = tmpLogItem.EstimatedStartDateTimeUtc - DateTime.UtcNow
                        ' Example: with a PreBroadcastRenderTime of 10 minutes, an item due in 4
                        ' minutes is rendered but not awaited. An item due in 40 seconds is
                        ' rendered and awaited, because it is also inside the one-minute limit.
                        If estimatedTimeUntilStart <= Log.StationSettings.AiVoiceLink.PreBroadcastRenderTime Then
                            render = True
                            If estimatedTimeUntilStart <= TimeSpan.FromMinutes(1) Then makeImmediateReady = True
                        End If
                    End If
                End If

                If render Then
                    ' The render task starts at once. It is awaited only for immediate items, so
                    ' those are finished before the cueing walk below uses their media; other
                    ' renders continue in the background.
                    Dim renderTask = Me.CheckAndRenderAiVoiceLinkAsync(tmpLogItem, logItems)
                    If makeImmediateReady Then
                        Dim t As Boolean = If((Await renderTask)?.Result, False)
                    End If
                End If
            End If
        Next

        ' Now let's get to work appending/removing/replacing
        Dim nextLogItemIndex As Integer = 0
        ' Holds a UseSweeperSet log item that was set aside so it can be attached as
        ' SecondaryQaeItem of the next item that gets handled. It is cleared after every handled
        ' item.
        Dim previousItemLogItemWasNextItem As LogItem = Nothing

        Dim activeItemsCount As Integer = 0
        ' The walk stops once the active cursor passes this many items beyond the now-playing
        ' slot.
        Dim maxActiveItemsAheadOfNowPlaying As Integer = _Log.StationSettings.Qae.GetMaxNumberActiveItemsAhead
        ' Set when a Split item at the cursor is fully cued, so any later Split in this walk is
        ' cued only partly.
        Dim alreadyPartCuedOne As Boolean = False
        Do While nextLogItemIndex <= logItems.Count - 1

            Dim currentLogItem As LogItem = logItems(nextLogItemIndex)
            Dim nextLogItem As LogItem = Nothing
            If nextLogItemIndex < (logItems.Count - 1) Then
                nextLogItem = logItems.Item(nextLogItemIndex + 1)
            End If

            ' Consecutive pauses collapse into one: the loop below moves currentLogItem to the
            ' last pause of the run, and nextLogItem to the first non-pause after it. When the
            ' first pause sits at log index 1 and only one item ahead is allowed, the limit is
            ' raised to 2 so the item beyond the pause can still be cued.
            If currentLogItem.ItemType = MyriadItemTypes.Pause Then
                If nextLogItemIndex = 1 And maxActiveItemsAheadOfNowPlaying = 1 Then
                    maxActiveItemsAheadOfNowPlaying += 1
                End If
                Do While nextLogItem IsNot Nothing AndAlso nextLogItem.ItemType = MyriadItemTypes.Pause
                    nextLogItemIndex += 1
                    currentLogItem = nextLogItem
                    nextLogItem = Nothing
                    If nextLogItemIndex < (logItems.Count - 1) Then
                        nextLogItem = logItems.Item(nextLogItemIndex + 1)
                    End If
                Loop
            End If

            Dim tmpLi As LogItem = currentLogItem

            Dim currentActiveQaeItem As QaeBaseItem = Nothing

            If activeQaeItemIndex < _ActiveItems.ItemsCount Then
                currentActiveQaeItem = _ActiveItems._List.Item(activeQaeItemIndex)
            End If

            Dim doSomething As Boolean = True

            Select Case tmpLi.ItemType
                Case MyriadItemTypes.Media
                    ' Slot 0 is the now-playing item, so the log item takes that item's media
                    ' rather than a possibly different auto choice. Otherwise the playing audio
                    ' and the log would disagree.
                    If activeQaeItemIndex = 0 And currentActiveQaeItem IsNot Nothing Then
                        tmpLi.MediaId = currentActiveQaeItem.LogItem.MediaId
                        tmpLi.MediaItem = currentActiveQaeItem.LogItem.MediaItem
                        tmpLi.MediaList = currentActiveQaeItem.LogItem.MediaList
                    ElseIf Not autoChosenItemsMayHaveChanged Then

                        ' Try iterate the rest of the items and replicate
                        Dim foundQaeItem As QaeBaseItem = _ActiveItems._List.Where(Function(l) l.LogItem.MediaId = tmpLi.MediaId).FirstOrDefault

                        If foundQaeItem IsNot Nothing AndAlso foundQaeItem.QaeType = QaeBaseItem.QaeItemTypeEnum.MediaItem Then
                            tmpLi.MediaId = foundQaeItem.LogItem.MediaId
                            tmpLi.MediaItem = foundQaeItem.LogItem.MediaItem
                            tmpLi.MediaList = foundQaeItem.LogItem.MediaList
                        End If
                    End If

                    ' Neither a media item nor a list is known yet, so the auto-hook population is
                    ' tried on the log item itself. If that also leaves both empty, the item is
                    ' skipped.
                    If tmpLi.MediaItem Is Nothing AndAlso tmpLi.MediaList Is Nothing Then
                        ' try get media item
                        _Log.PopulateAutoHookLogItem(currentLogItem, SilentMode)
                        ' try populate medialist please if it is auto
                    End If

                    If tmpLi.MediaItem Is Nothing And tmpLi.MediaList Is Nothing Then
                        doSomething = False
                    End If
                Case MyriadItemTypes.VoiceTrack

                    ' Voice tracks are only handled in seg edit mode or while a split manager
                    ' connection is live. They also need a positive value in Information(1);
                    ' anything else is skipped.
                    If SegEditMode OrElse (_SplitManagerConnection IsNot Nothing AndAlso _SplitManagerConnection.IsConnected) Then
                        If tmpLi.Information(1) <= 0 Then
                            doSomething = False
                        End If
                    Else
                        doSomething = False
                    End If
                Case MyriadItemTypes.Split
                    If Not (SegEditMode OrElse (_SplitManagerConnection IsNot Nothing AndAlso _SplitManagerConnection.IsConnected)) Then
                        doSomething = False
                    End If
                Case MyriadItemTypes.Hook
                    ' An AI voice link is playable only once it exists and has a media id. Exit
                    ' Select bypasses the generic media-length check below.
                    If currentLogItem.IsAiVoiceLink Then
                        Dim voiceLinkItem = New AiVoiceLinkItem(currentLogItem)
                        If voiceLinkItem.Status <> AiVoiceLinkItemStateEnum.DoesntExist AndAlso voiceLinkItem.MediaId <> 0 Then
                            ' We have what we need to play AiVoiceLink
                        Else
                            doSomething = False
                        End If
                        Exit Select
                    ElseIf currentLogItem.IsVoiceLinkPlaceholder Then
                        ' Unreadable placeholder parameters mean the item is skipped. A
                        ' Personalize placeholder is accepted as soon as it has a media id and a
                        ' specific length, and it also bypasses the length check. Other
                        ' placeholders fall through to the media check.
                        Dim vtParams = VoiceTrackPlaceholderParams.ReadFromLogItem(currentLogItem)
                        If vtParams Is Nothing Then
                            doSomething = False
                        Else
                            If vtParams.MultiStationMode = VtPlaceholderMultiStationModeEnum.Personalize Then
                                If currentLogItem.MediaId > 0 AndAlso currentLogItem.SpecificLength IsNot Nothing Then
                                    doSomething = True
                                    Exit Select
                                Else
                                    doSomething = False
                                End If
                            End If
                        End If
                    End If


                    ' Remaining hooks need a nonzero media id and a media item that has a length
                    ' and a known content-exists state; doSomething here can only be cleared,
                    ' never set.
                    If tmpLi.MediaId <> 0 AndAlso tmpLi.MediaItem IsNot Nothing Then
                        If tmpLi.MediaItem.HasLength = True And tmpLi.MediaItem.ContentExists <> ContentExistsEnum.Unknown Then
                        Else
                            doSomething = False
                        End If
                    Else
                        doSomething = False
                    End If
                Case Else
                    ' Only media-playing item types are checked here. An item with media id 0 but
                    ' a non-empty ItemReference is passed through unchecked, and non-media types
                    ' are accepted as they are.
                    If MediaEngCoreShared.IsMyriadTypeMediaItem(currentLogItem.ItemType, False) AndAlso
                    Not (tmpLi.MediaId = 0 And tmpLi.ItemReference > "") Then
                        If tmpLi.MediaId <> 0 AndAlso tmpLi.MediaItem IsNot Nothing Then
                            If tmpLi.MediaItem.HasLength = True And tmpLi.MediaItem.ContentExists <> ContentExistsEnum.Unknown Then
                            Else
                                doSomething = False
                            End If
                        Else
                            doSomething = False
                        End If
                    End If

            End Select

            If doSomething Then
                ' For the first two log positions, an AI voice link render is awaited again, so
                ' the media is in place before it is cued.
                If nextLogItemIndex <= 1 Then
                    If currentLogItem.IsAiVoiceLink Then
                        Await CheckAndRenderAiVoiceLinkAsync(currentLogItem, logItems)
                    End If
                End If

                If currentLogItem.ChainType = LogItemChainTypeEnum.UseSweeperSet Then
                    ' If slot 0 already plays this same log reference, the playing item's chain
                    ' type is kept. The decision below is skipped, because the item is already
                    ' cued.
                    If activeQaeItemIndex = 0 AndAlso currentActiveQaeItem?.LogItem IsNot Nothing Then
                        If currentActiveQaeItem.LogItem.Reference = currentLogItem.Reference Then
                            ' We have already cued this item, Let's just use Current LogItem instead as that is more likely correct
                            currentLogItem.ChainType = currentActiveQaeItem.LogItem.ChainType
                            GoTo WeHavePickedALogItem

                        End If

                    End If

                    If nextLogItem IsNot Nothing Then
                        ' If the following item has no usable media length, is itself a sweeper
                        ' set, or cannot be swept over, this item is cued on its own as a plain
                        ' Sweeper.
                        If (nextLogItem.MediaItem Is Nothing OrElse Not nextLogItem.MediaItem.HasLength) Or
                    (nextLogItem.ChainType = LogItemChainTypeEnum.UseSweeperSet) Or
                  Not MediaEngCoreShared.IsMyriadTypeSweepableOver(nextLogItem.ItemType, True) Then
                            tmpLi.ChainType = LogItemChainTypeEnum.Sweeper
                            GoTo WeHavePickedALogItem

                        End If
                    End If

                    ' Otherwise the sweeper is set aside and not cued by itself, so the next
                    ' handled item picks it up as its secondary. Example: with log items [jingle
                    ' (sweeper set), song], the song becomes the primary item with the jingle
                    ' attached. If the sweeper is the last log item, the loop ends and it is never
                    ' cued.
                    previousItemLogItemWasNextItem = currentLogItem
                    doSomething = False
                End If
            End If
WeHavePickedALogItem:
            If doSomething Then

                ' Complex stuff here to dcide if new item has same QaeBaseItem or needs replacing

                Dim newCueLevel As QaeBaseItem.CueLevelEnum = QaeBaseItem.CueLevelEnum.PartCued
                If TypeOf _ActiveItems._List.FirstOrDefault Is QaeWaitingForGoItem And activeQaeItemIndex <= 1 Then
                    newCueLevel = QaeBaseItem.CueLevelEnum.FullyCued
                ElseIf TypeOf _ActiveItems._List.FirstOrDefault Is QaeWaitingForGoItem Then

                ElseIf activeItemsCount < _Log.StationSettings.Qae.MaxNumberFullyCuedActiveMediaItems Or SegEditMode Then
                    If tmpLi.ItemType = MyriadItemTypes.Split And alreadyPartCuedOne Then
                        newCueLevel = QaeBaseItem.CueLevelEnum.PartCued
                    ElseIf SegEditMode Then
                        newCueLevel = QaeBaseItem.CueLevelEnum.FullyCued
                    End If
                End If

                Dim newqaeItemType As QaeBaseItem.QaeItemTypeEnum = QaeBaseItem.GetQaeItemType(currentLogItem)

                Dim replaceCurrentItem As Boolean = False
                Dim addToEnd As Boolean = False

                ' There are three cases. Past the end of the active list, the item is appended.
                ' Slot 0 is only updated in place, never replaced. Any later slot is updated in
                ' place, or replaced if it differs or cannot update.
                If activeQaeItemIndex > (_ActiveItems.ItemsCount - 1) Then
                    ' Add new item to end
                    addToEnd = True
                ElseIf activeQaeItemIndex = 0 Then
                    'Item 1, must be now playing item
                    If currentActiveQaeItem.IsSameItem(currentLogItem, currentActiveQaeItem?.SecondaryQaeItem?.LogItem) Then
                        'Same item, just update
                        With currentActiveQaeItem
                            ' Update underlying LogItem and LogLine to be modified item
                            With .LogItem
                                ' Only the extro offset, volume points and chain type are copied
                                ' onto the playing item's log item. Timing overrides and volume
                                ' changes are then re-applied so the change affects the audio
                                ' still playing.
                                ___BRDebug.Append($"Updating currently playingitem, ExtroOffset {.ExtroOffset}->{currentLogItem.ExtroOffset}, chainType {.ChainType}->{currentLogItem.ChainType} '", DebugMode.Qae, DebugIndent.None)
                                .ExtroOffset = currentLogItem.ExtroOffset
                                .VolumePoints = currentLogItem.VolumePoints
                                .ChainType = currentLogItem.ChainType
                            End With
                            .UpdateTimingOverrides()
                            Await .UpdateVolumeChangesAsync()
                        End With

                    Else
                        ' A changed now-playing item is only logged: it is neither replaced nor
                        ' appended, and the cursor still advances past slot 0.
                        ___BRDebug.Append($"Current Item has entirely changed activeQaeItemIndex:{activeQaeItemIndex}, logItemIndex:{nextLogItemIndex}", DebugMode.Qae, DebugIndent.None)
                    End If
                Else

                    ' Item n
                    If currentActiveQaeItem.IsSameItem(currentLogItem, previousItemLogItemWasNextItem) Then
                        ' Same item, just update

                        If Await currentActiveQaeItem.UpdateItemAsync(currentLogItem, previousItemLogItemWasNextItem) Then
                            'Important - previousItemLogItemWasNextItem is only set if it is the aftercueing item
                            If previousItemLogItemWasNextItem IsNot Nothing Then
                                UpdateQaeItemAutomaticOffsets(currentActiveQaeItem, currentActiveQaeItem.SecondaryQaeItem)

                                currentActiveQaeItem.UpdateTimingOverrides()
                                Await currentActiveQaeItem.UpdateVolumeChangesAsync()
                                If currentActiveQaeItem.SecondaryQaeItem IsNot Nothing Then
                                    currentActiveQaeItem.SecondaryQaeItem.UpdateTimingOverrides()
                                    Await currentActiveQaeItem.SecondaryQaeItem.UpdateVolumeChangesAsync()
                                End If
                            End If
                            ' The updated event is raised for every successful in-place update,
                            ' with or without a sweeper.
                            TriggerActiveItemLogItemUpdatedEvent(Me, New QaeBase.QaeItemEventArgs(currentActiveQaeItem))

                        Else
                            ' The item could not be updated, so replace
                            replaceCurrentItem = True
                        End If

                    Else
                        ' Not same item, so replace
                        replaceCurrentItem = True
                    End If
                End If

                ' Now we have handled existing item logItem or replaced with new logItem, so deal with added item
                ' And intialise item and append to end of ActiveItems list
                Dim doUpdateNowPlaying As Boolean = True
                If addToEnd Or replaceCurrentItem Then

                    ' Both the new log item and any attached sweeper start from NotPlayed before
                    ' their engine items are built.
                    currentLogItem.PlayingState = LogItemPlayingStateEnum.NotPlayed
                    If previousItemLogItemWasNextItem IsNot Nothing Then previousItemLogItemWasNextItem.PlayingState = LogItemPlayingStateEnum.NotPlayed
                    Dim newQaeItem As QaeBaseItem = Nothing
                    ' Voice tracks become media items only in seg edit mode with media loaded, and
                    ' split items otherwise. Placeholder hooks go through GetNewVtQaeItem; other
                    ' hooks and types use the type derived from the log item.
                    Select Case tmpLi.ItemType
                        Case MyriadItemTypes.Media
                            newQaeItem = QaeBaseItem.GetNewQaeItem(currentLogItem, QaeBaseItem.QaeItemTypeEnum.MediaItem, Me)
                        Case MyriadItemTypes.Split
                            newQaeItem = QaeBaseItem.GetNewQaeItem(currentLogItem, QaeBaseItem.QaeItemTypeEnum.SplitItem, Me)
                        Case MyriadItemTypes.VoiceTrack
                            If SegEditMode AndAlso currentLogItem.MediaItem IsNot Nothing Then
                                newQaeItem = QaeBaseItem.GetNewQaeItem(currentLogItem, QaeBaseItem.QaeItemTypeEnum.MediaItem, Me)
                            Else
                                newQaeItem = QaeBaseItem.GetNewQaeItem(currentLogItem, QaeBaseItem.QaeItemTypeEnum.SplitItem, Me)
                            End If
                        Case MyriadItemTypes.Hook
                            If currentLogItem.IsVoiceLinkPlaceholder Then
                                newQaeItem = GetNewVtQaeItem(currentLogItem, newqaeItemType)
                            Else
                                newQaeItem = QaeBaseItem.GetNewQaeItem(currentLogItem, newqaeItemType, Me)
                            End If
                        Case Else
                            newQaeItem = QaeBaseItem.GetNewQaeItem(currentLogItem, newqaeItemType, Me)
                    End Select

                    ' If no engine item could be built, the cursor is not advanced, so the next
                    ' log item is compared against the same active slot.
                    If newQaeItem IsNot Nothing Then

                        If tmpLi.MediaItem IsNot Nothing AndAlso tmpLi.MediaItem.HasLength Then

                            Dim tmpDatabase As MyriadDatabase = TryCast(_MyriadDatabase, MyriadDatabase)
                            ' Item images are read only from a MyriadDatabase that is not hosted
                            ' in Azure; other database types skip image loading.
                            If tmpDatabase IsNot Nothing AndAlso Not tmpDatabase.IsDatabaseInAzure Then
                                tmpLi.MediaItem.SetImageLocations(tmpDatabase.Media.ReadItemImages(tmpLi.MediaItem.MediaId, True))
                            End If

                        End If

                        If previousItemLogItemWasNextItem IsNot Nothing Then
                            ' The sweeper is built with its own derived type (a media item for
                            ' seg-edit voice tracks). Offsets between the pair are computed before
                            ' it is attached.
                            Dim addedToEndItem2QaeItemType As QaeBaseItem.QaeItemTypeEnum = QaeBaseItem.GetQaeItemType(previousItemLogItemWasNextItem)
                            If SegEditMode AndAlso previousItemLogItemWasNextItem.ItemType = MyriadItemTypes.VoiceTrack Then addedToEndItem2QaeItemType = QaeBaseItem.QaeItemTypeEnum.MediaItem
                            Dim secondaryItem As QaeBaseItem = Nothing
                            If previousItemLogItemWasNextItem.IsVoiceLinkPlaceholder Then
                                secondaryItem = GetNewVtQaeItem(previousItemLogItemWasNextItem, addedToEndItem2QaeItemType)
                            Else
                                secondaryItem = QaeBaseItem.GetNewQaeItem(previousItemLogItemWasNextItem, addedToEndItem2QaeItemType, Me)
                            End If
                            If secondaryItem IsNot Nothing Then
                                UpdateQaeItemAutomaticOffsets(newQaeItem, secondaryItem)
                                newQaeItem.SecondaryQaeItem = secondaryItem
                            End If
                        End If


                        If addToEnd Then
                            ___BRDebug.Append($"StationId:{_StationId}, Appending item '{newQaeItem.ToString()}'", DebugMode.Qae, DebugIndent.None)
                            ' An item is appended only when its cue succeeds. A FullyCued playing
                            ' state is stored locally only after the update call reports success,
                            ' which keeps the local state matching the stored one.
                            If Await newQaeItem.CueAsync(newCueLevel) >= QaeBaseItem.CueResultEnum.Success Then
                                AddItemToActiveItems(newQaeItem)
                                callUpdateNowPlayingCue = True
                                If newQaeItem.CueLevel >= QaeBaseItem.CueLevelEnum.FullyCued AndAlso newQaeItem.LogItem.PlayingState <> LogItemPlayingStateEnum.FullyCued Then
                                    If Await UpdateQaeItemPlayingStateAsync(newQaeItem, LogItemPlayingStateEnum.FullyCued, True).ConfigureAwait(False) Then
                                        newQaeItem.LogItem.PlayingState = LogItemPlayingStateEnum.FullyCued
                                    End If
                                End If
                            Else
                                doUpdateNowPlaying = False
                            End If
                        ElseIf replaceCurrentItem Then

                            Dim currentActiveQaeItemToBeRemoved As QaeBaseItem = _ActiveItems._List.Item(activeQaeItemIndex)
                            ___BRDebug.Append($"StationId:{_StationId}, Replacing old item index:{activeQaeItemIndex} ('{currentActiveQaeItemToBeRemoved.ToString}') with '{newQaeItem.ToString}'", DebugMode.Qae, DebugIndent.None)
                            ' The old item and its secondary are closed and marked NotCued first.
                            ' Their playing states are reset to NotPlayed in parallel, and all of
                            ' that is awaited before the new item is cued.
                            currentActiveQaeItemToBeRemoved.Close(MediaListPlayer.CloseItemLevelEnum.ForcedStopNoFade)
                            currentActiveQaeItemToBeRemoved.CueLevel = QaeBaseItem.CueLevelEnum.NotCued

                            Dim waitTasks As New List(Of Task(Of Boolean))

                            If currentActiveQaeItemToBeRemoved?.LogItem IsNot Nothing Then
                                If currentActiveQaeItemToBeRemoved.LogItem.PlayingState <> LogItemPlayingStateEnum.NotPlayed Then
                                    waitTasks.Add(UpdateQaeItemPlayingStateAsync(currentActiveQaeItemToBeRemoved, LogItemPlayingStateEnum.NotPlayed, True))
                                End If
                            End If
                            If currentActiveQaeItemToBeRemoved.SecondaryQaeItem IsNot Nothing Then
                                currentActiveQaeItemToBeRemoved.SecondaryQaeItem.CueLevel = QaeBaseItem.CueLevelEnum.NotCued
                                If currentActiveQaeItemToBeRemoved.SecondaryQaeItem?.LogItem IsNot Nothing Then
                                    If currentActiveQaeItemToBeRemoved.SecondaryQaeItem.LogItem.PlayingState <> LogItemPlayingStateEnum.NotPlayed Then
                                        waitTasks.Add(UpdateQaeItemPlayingStateAsync(currentActiveQaeItemToBeRemoved.SecondaryQaeItem, LogItemPlayingStateEnum.NotPlayed, True))
                                    End If
                                End If

                            End If

                            Await Task.WhenAll(waitTasks).ConfigureAwait(False)

                            ' The swap into the slot happens only on a successful cue; on failure
                            ' the cursor stays on this slot. On this path the FullyCued state is
                            ' written only when an on-air control exists and is the controller.
                            If Await newQaeItem.CueAsync(newCueLevel) >= QaeBaseItem.CueResultEnum.Success Then
                                ReplaceActiveItem(activeQaeItemIndex, newQaeItem)
                                callUpdateNowPlayingCue = True
                                If (_OnAirControl IsNot Nothing AndAlso _OnAirControl.IsController) And newQaeItem.CueLevel >= QaeBaseItem.CueLevelEnum.FullyCued Then
                                    If Await UpdateQaeItemPlayingStateAsync(newQaeItem, LogItemPlayingStateEnum.FullyCued, True).ConfigureAwait(False) Then
                                        newQaeItem.LogItem.PlayingState = LogItemPlayingStateEnum.FullyCued
                                    End If
                                End If
                            Else
                                doUpdateNowPlaying = False
                            End If

                        End If
                    Else
                        doUpdateNowPlaying = False
                    End If
                End If

                ' Counts whatever now sits at the cursor, whether it was updated, appended or
                ' replaced. Fully cued media items raise activeItemsCount, which the cue-level
                ' limit above reads.
                If activeQaeItemIndex < _ActiveItems.ItemsCount Then
                    Dim activeQaeItem As QaeBaseItem = _ActiveItems._List.Item(activeQaeItemIndex)
                    If activeQaeItem.QaeType = QaeBaseItem.QaeItemTypeEnum.MediaItem AndAlso activeQaeItem.CueLevel >= QaeBaseItem.CueLevelEnum.FullyCued Then
                        activeItemsCount += 1
                    End If
                    If activeQaeItem.QaeType = QaeBaseItem.QaeItemTypeEnum.SplitItem AndAlso activeQaeItem.LogItem.ItemType = MyriadItemTypes.Split AndAlso activeQaeItem.CueLevel >= QaeBaseItem.CueLevelEnum.FullyCued Then
                        alreadyPartCuedOne = True
                    End If
                    activeQaeItem = Nothing
                End If

                If doUpdateNowPlaying Then
                    activeQaeItemIndex += 1
                End If
                ' Example: with a limit of 2 and the cursor starting at 0, the walk stops after
                ' three active slots are filled. With a waiting-for-go item in slot 0, it stops
                ' after two.
                If activeQaeItemIndex >= maxActiveItemsAheadOfNowPlaying + 1 Then
                    Exit Do
                End If
                previousItemLogItemWasNextItem = Nothing
            End If
            nextLogItemIndex += 1
        Loop

        ___BRDebug.Append($"StationId:{_StationId}, Removing any items left in Engine after removal from log", DebugMode.Qae, DebugIndent.None)
        ' activeQaeItemIndex is reused as the loop variable. The loop runs from the last active
        ' item down to the cursor, so each item with no matching log item, or beyond the window,
        ' is closed and reset to NotPlayed. Going backwards keeps the indexes still to be visited
        ' valid. Example: 5 items with the cursor at 3 removes index 4 and then 3.
        For activeQaeItemIndex = _ActiveItems.ItemsCount - 1 To activeQaeItemIndex Step -1
            Dim qaeItem As QaeBaseItem = _ActiveItems._List.Item(activeQaeItemIndex)
            If qaeItem IsNot Nothing Then
                ___BRDebug.Append($"Removing item '{qaeItem.ToString}'", DebugMode.Qae, DebugIndent.None)
                qaeItem.Close(MediaListPlayer.CloseItemLevelEnum.ForcedStopNoFade)
                RemoveItemFromActiveItems(qaeItem)
                Await UpdateQaeItemPlayingStateAsync(qaeItem, LogItemPlayingStateEnum.NotPlayed, True).ConfigureAwait(False)
            End If
        Next
        ___BRDebug.Append($"StationId:{_StationId}, Finished removing any items left in Engine after removal from log", DebugMode.Qae, DebugIndent.None)
        ' Runs after the trimming, so the fully cued count is checked against the final list.
        Await CheckEnoughMediaItemsFullyCuedAsync(False)

        If Me.FullLog IsNot Nothing AndAlso (_DatabaseNotification IsNot Nothing OrElse AzureMethods.AzureStorage.IsConnected) AndAlso _ActiveItems.ItemsCount > 0 Then
            ___BRDebug.Append($"StationId:{_StationId}, Recreating SQL Notification", DebugMode.Qae, DebugIndent.None)
            ' The watched sequence range starts at the first active item that has a log item. It
            ' ends at whichever is later: the last index derived from that start, or the last
            ' active item's sequence.
            Dim firstItem As QaeBaseItem = _ActiveItems._List.FirstOrDefault(Function(l) l.LogItem IsNot Nothing)
            Dim lastItem As QaeBaseItem = _ActiveItems._List.LastOrDefault(Function(l) l.LogItem IsNot Nothing)
            If firstItem IsNot Nothing Then

                Dim firstNotificationSequence As LogItemSequence = firstItem.LogItem.ItemSequence
                Dim lastNotificationSequence As LogItemSequence = MyriadLog.GetSequencesLastIndex(firstNotificationSequence)

                If lastItem IsNot Nothing Then
                    Dim lastSequence As LogItemSequence = lastItem.LogItem.ItemSequence

                    If lastSequence.IsAfter(lastNotificationSequence) Then
                        lastNotificationSequence = lastItem.LogItem.ItemSequence
                    End If
                End If

                QaeEarliestInterestedSequence = firstNotificationSequence
                QaeLatestInterestedSequence = lastNotificationSequence

                If _DatabaseNotification IsNot Nothing Then
                    With _DatabaseNotification
                        ' The SQL notification is rebuilt only when a database notification object
                        ' exists. The command text passes through the full log's SQL processing
                        ' before setup.
                        Dim cmd As SqlNotification.NotificationParams = MyriadLog.GetSqlNotificationParams(firstNotificationSequence, lastNotificationSequence, SharedSettings.LocationId)
                        cmd.CommandString = FullLog.ProcessSqlString(cmd.CommandString)
                        Await .SetupNotificationAsync(cmd).ConfigureAwait(False)
                    End With
                End If


            End If
        End If

        If callUpdateNowPlayingCue Then
            ' A smooth-stream engine is sent the fallback list without waiting, and now-playing
            ' information is refreshed only if something was cued in this call.
            If Me._MediaEngine.PlayersType = MediaEngine.PlayerTypeEnum.SmoothStream Then
                SendFallbackListToEngineAsync()
            End If

            Dim doUpdateTheNowPlayingInformation As Boolean = True
            Dim firstQaeItem As QaeBaseItem = _ActiveItems?.GetItem(0)
            If firstQaeItem IsNot Nothing Then
                ' An hour-start item in slot 0 suppresses the now-playing refresh.
                If firstQaeItem.QaeType = QaeBaseItem.QaeItemTypeEnum.HourStartItem Then
                    doUpdateTheNowPlayingInformation = False
                End If
            End If
            If doUpdateTheNowPlayingInformation Then
                UpdateNowPlayingInformationAsync(True, False, UpdateReasonEnum.UpdatingActiveItemsList)
            End If
        End If

        ___BRDebug.ExitMethod2(DebugMode.Qae, $"CuedOrChangedSomething: {callUpdateNowPlayingCue.ToString}")

        Return If(callUpdateNowPlayingCue, UpdateActiveItemsListResultEnum.Success_ChangesWereMadeAndEventRaised, UpdateActiveItemsListResultEnum.Success_NoChangesWereMade)


    End Function

#End Region


End Class
