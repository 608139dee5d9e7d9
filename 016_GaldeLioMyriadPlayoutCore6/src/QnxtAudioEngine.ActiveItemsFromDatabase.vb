Imports GaldeLio.Common6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadMediaEngineCore6
Imports System.Threading.Tasks
Imports GaldeLio.HardCoreClient6
Imports GaldeLio.Common6.CommonShared
Imports _Dbg = GaldeLio.Common6.___BRDebug

Partial Public Class QnxtAudioEngine
    Inherits QaeBase
    Implements GaldeLio.MyriadDatabaseCore6.IQae

#Region "Active Items"

    ''' <summary>
    ''' Update the Active Items List 
    ''' </summary>
    ''' <param name="autoChosenItemsMayHaveChanged"></param>
    ''' <returns></returns>
    Private Async Function UpdateActiveItemsListFromDatabaseAsync(autoChosenItemsMayHaveChanged As Boolean) As Task(Of UpdateActiveItemsListResultEnum)
        _Dbg.EnterMethod2(DebugMode.MethodAndVerbose, $"StationId:{_StationId}")

        ' Cleared at entry, even when an early return follows, so after this call these flags only
        ' reflect requests made since it began.
        _UpdateActiveItemsRequested = False
        _UpdateActiveItemsRequestLogHasChanged = False

        If _QaeState Is Nothing Then
            _Dbg.ExitMethod2(DebugMode.MethodAndVerbose, $"StationId:{_StationId}: No QAEState Object")
            Return UpdateActiveItemsListResultEnum.FatallyFailed
        End If

        ' we don't need to update the cue point in the database. This should be done by the calling functions. The reason for this is in case we were fed a log by a human operator.

        If _AutoSchedulingTask IsNot Nothing AndAlso Not _AutoSchedulingTask.IsCompleted Then
            _Dbg.ExitMethod2(DebugMode.MethodAndVerbose, $"StationId:{_StationId}: Still Scheduling")
            Return UpdateActiveItemsListResultEnum.AlreadyRunning
        End If

        ' Waits at most 100 ms for the semaphore and reports AlreadyRunning rather than queuing a
        ' second update. The Try starts only after the semaphore is held, so the Finally releases
        ' it only when it was acquired.
        If Not Await IsUpdatingActiveItemsFromDbSemaphore.WaitAsync(100) Then
            _Dbg.ExitMethod2(DebugMode.MethodAndVerbose, $"StationId:{_StationId}: Couldn't request IsUpdatingActiveItemsFromDbSemaphore")
            Return UpdateActiveItemsListResultEnum.AlreadyRunning
        End If
        Try

            ' 3. Read the ScheduledLog
            '    The ScheduledLog after the QaeState MainItemSequence
            Dim mainItemSequence = _QaeState.MainItemSequence

            ' A SequenceBase of 0 gives no position in the log to read from.
            If mainItemSequence.SequenceBase = 0 Then
                _Dbg.ExitMethod2(DebugMode.MethodAndVerbose, $"StationId:{_StationId}: Nothing in qaeState to check for what should be in engine")
                Return UpdateActiveItemsListResultEnum.FatallyFailed
            End If

            ' if we have a Reference for the item, try to use that to get to the latest sequence
            If mainItemSequence.Reference > 0 Then
                ' The stored sequence is replaced only when the lookup by Reference gives a
                ' non-zero SequenceBase. Otherwise the stored one is kept.
                Dim latestItemSeq = _Log.ReadItemSequence(mainItemSequence.Reference)
                If latestItemSeq.SequenceBase > 0 Then
                    mainItemSequence = latestItemSeq
                End If
            End If

            If _MediaEngine Is Nothing Then
                _Dbg.ExitMethod2(DebugMode.MethodAndVerbose, $"StationId:{_StationId}: failed - No media engine object")
                Return UpdateActiveItemsListResultEnum.FatallyFailed
            End If

            If _MediaEngine.MediaPlayers Is Nothing Then
                _Dbg.ExitMethod2(DebugMode.MethodAndVerbose, $"StationId:{_StationId}: failed - No player objects")
                Return UpdateActiveItemsListResultEnum.FatallyFailed
            End If

            ' determine the number of items to get from the Scheduled Log
            ' we will get twice as many as we think we will need

            ' read those item only from the Scheduled Log
            ' request a few extra items to add to the front of the log in some cases

            Dim filter As String = ""

            Dim itemTypes() As Long = {32, 6, 0, 31, 25, 24} 'last two are weather

            filter = $"([ItemStatus]={CInt(LogItemStatusEnum.Current)} AND [ItemType] NOT IN ({String.Join(",", itemTypes)}))"

            ' Cartwall items pass whatever their status or type. All other items must be Current
            ' and outside the excluded types.
            Dim extendFilter As String = $"( ([ItemType]={CInt(MyriadItemTypes.CartwallItem)}) OR ({filter}) )"

            ' I believe all items are actually cartwall items, when they come from the log.
            ' however, we will use CartwallItem filter logic here, just in case they are not

            Dim myriadDb = _MyriadDatabase

            ' Twice the configured look-ahead plus one. For example, a look-ahead of 5 gives 11
            ' items.
            Dim maxActiveItemsCounted As Integer = _Log.StationSettings.Qae.GetMaxNumberActiveItemsAhead() * 2 + 1

            Dim getLogItems As LogItems

            Dim totalLogItems As LogItems = New LogItems

            Dim totalReadItemsBeforeHourEnd As Integer = 0

            Dim msg = $"requesting {maxActiveItemsCounted} items for QAE from {mainItemSequence}"

            _Dbg.Append(msg, DebugMode.MethodAndVerbose)

            getLogItems = _Log.ReadItems(mainItemSequence, maxActiveItemsCounted, LogItemAdditionalInfoEnum.BroadcastLogItemAddons, extendFilter, True)

            ' Only a Nothing result counts as a database problem. An empty list clears the flag.
            If getLogItems Is Nothing Then
                ' assume a database problem
                HasDatabaseConnectionIssue = True
                _Dbg.ExitMethod2(DebugMode.MethodAndVerbose, $"StationId:{_StationId}: failed to even try to read items from the Scheduled Log")
                Return UpdateActiveItemsListResultEnum.FatallyFailed
            Else
                HasDatabaseConnectionIssue = False
            End If

            ' Checked again after the read, so a switch to Standby stops the update before the
            ' engine is touched.
            If _QaeState Is Nothing OrElse _QaeState.Mode = DbCoreShared.QaeModeEnum.Standby Then
                _Dbg.ExitMethod2(DebugMode.MethodAndVerbose, $"StationId:{_StationId}: mode has changed to standby")
                Return UpdateActiveItemsListResultEnum.FatallyFailed
            End If

            ' 4. Put the new objects from the Scheduled List into the updated list.
            '    By this I mean if the exact item is already in the updated list, don't add it a 2nd time.
            '    Basically we want the entire scheduled log, but we don't default to returning items for an hour before the end of the hour

            If getLogItems IsNot Nothing AndAlso getLogItems.Count > 0 Then

                _Dbg.Append($"Received {getLogItems.Count} items read from the Scheduled Log, first item is '{getLogItems(0).ToString}'", DebugMode.MethodAndVerbose)

                ' While starting, the new-hour auto-scheduling check is skipped entirely.
                If _QaeState.IsStarting Then
                    'we don't do CheckWhetherNewHourAutoScheduleIsRequiredAsync. See if commenting out this solves stall during SetServerToStandby - MS
                Else
                    ' let's have a look at the Last Items in this hour
                    'if we have fewer than the number of items we actually need in this new log,
                    'we need to schedule that hour in before we look to check for InstantTrack

                    For li = 0 To getLogItems.Count - 1
                        Dim sectionItem = getLogItems(li)
                        ' Only the first section item in the read is checked. The Exit For below
                        ' leaves after it, whatever the outcome.
                        If sectionItem.EffectiveItemType = MyriadItemTypes.SectionType Then

                            ' Uses a strict comparison against one hour after the hour of the main
                            ' sequence. With a base hour of 10:00, a section at 11:30 qualifies
                            ' but one at exactly 11:00 does not.
                            Dim itemIsInTheNextHourAtLeast As Boolean = (sectionItem.ReferenceDateTimeUtc > LogItemSequence.GetUtcDateTimeFromSequenceBase(mainItemSequence.SequenceBase).AddHours(1))

                            ' Non-dated means none of the DefaultCollisionFlags bits are set. This
                            ' only counts when advert scheduling or import is enabled.
                            Dim isNonDatedAdvert As Boolean = (sectionItem.ItemFlags And LogItemFlagsEnum.DefaultCollisionFlags) = 0 AndAlso _Log.StationSettings.IsAdvertScheduleOrImportEnabled()

                            If itemIsInTheNextHourAtLeast OrElse isNonDatedAdvert Then
                                ' the section ends in this hour or the next one, but not far enough in the future

                                If _Log.StationSettings.Scheduling.AutoScheduleHoursAhead <> -1 Then

                                    ' We need to schedule in forward

                                    ' Are the Last Items in this hour
                                    totalReadItemsBeforeHourEnd = li - 1

                                    _Dbg.Append($"Down to '{totalReadItemsBeforeHourEnd}' active items left after current in the current log hour before the hourstart for {sectionItem.ReferenceDateTimeUtc.ToLocalTime} ", DebugMode.InfoAdvanced)

                                    ' With two or fewer items left before the section, scheduling
                                    ' is awaited and the log is read again. With more, the current
                                    ' read is used and the task is not awaited.
                                    Dim doSynchronously As Boolean = (totalReadItemsBeforeHourEnd <= 2)

                                    Dim afterHourEndAutoScheduleTask = RunAutoScheduleAsync(itemIsInTheNextHourAtLeast, isNonDatedAdvert, ScheduleReasonEnum.AutoPlay, Not doSynchronously)

                                    If doSynchronously Then
                                        Dim afterHourEndAutoScheduleResult = Await afterHourEndAutoScheduleTask

                                        If afterHourEndAutoScheduleResult.SchedulingResult Then

                                            Dim newLogItems = _Log.ReadItems(mainItemSequence, maxActiveItemsCounted, LogItemAdditionalInfoEnum.BroadcastLogItemAddons, extendFilter, _SilentMode)

                                            ' A Nothing result compares as not greater than zero,
                                            ' so the earlier read is kept.
                                            If newLogItems?.Count > 0 Then
                                                getLogItems = newLogItems
                                            End If
                                        End If
                                    End If

                                End If

                            End If

                            Exit For

                        End If
                    Next

                End If

                ' One instance is shared by every item in this pass rather than created per item.
                Dim rand As New Random

                Do
                    ' Taken before any items are removed below, so the next read starts after the
                    ' last item read, even if that item is then dropped.
                    Dim mainItemLogItemSeq = getLogItems.LastOrDefault.ItemSequence

                    ' Iterates over a copy because items are removed from getLogItems inside the
                    ' loop, which would break enumeration of the list itself.
                    For Each readLogItem In getLogItems.ToList 'to be able to remove items from the original list

                        Dim activeItemMatch = (From ai In _ActiveItems.Items
                                               Where ai.LogItemSequence = readLogItem.ItemSequence AndAlso ai.LogItem.ItemGuid <> LogItem.FakeGuid).FirstOrDefault

                        Dim indexInActiveItems = _ActiveItems.Items.IndexOf(activeItemMatch)

                        ' IndexOf returns -1 when no active item matches, so items not yet active
                        ' are still filtered. Only the item already at index 0 is left as it is.
                        If indexInActiveItems <> 0 Then

                            'at index 0 is the current item, which by definition is out of date
                            'so we don't attempt to update     

                            Dim effectiveItemType = readLogItem.EffectiveItemType

                            If readLogItem.IsVoiceLinkPlaceholder Then
                                Dim vtPlaceholderParams = VoiceTrackPlaceholderParams.ReadFromLogItem(readLogItem)
                                If vtPlaceholderParams IsNot Nothing AndAlso vtPlaceholderParams.MultiStationMode = VtPlaceholderMultiStationModeEnum.Auto Then
                                    'VT placeholders do not acquire extraItems, so shouldn't be removed here    
                                    effectiveItemType = MyriadItemTypes.VoiceTrackFile
                                End If
                            End If

                            If MediaEngCoreShared.IsMyriadTypeMediaItem(effectiveItemType, False) Then

                                ' AutoHook items may have a pre-determined hook
                                ' but at the moment an error makes them display as Autohook
                                ' if it had a predetermined hook, preload the item

                                If readLogItem.ItemType = MyriadItemTypes.AutoHook Then
                                    ' Copies media from the matching active item so an AutoHook
                                    ' already resolved keeps its media across refreshes. This
                                    ' happens only if the active item is a media item and the read
                                    ' item has none.
                                    If readLogItem.MediaItem Is Nothing AndAlso readLogItem.MediaList Is Nothing And
                                        Not readLogItem.IsLiveAutoHook AndAlso
                                        activeItemMatch IsNot Nothing AndAlso
                                        activeItemMatch.QaeType = QaeBaseItem.QaeItemTypeEnum.MediaItem Then

                                        'don't change MediaId unless we have something to replace it with.
                                        readLogItem.MediaId = activeItemMatch.LogItem.MediaId
                                        readLogItem.MediaItem = activeItemMatch.LogItem.MediaItem
                                        readLogItem.MediaList = activeItemMatch.LogItem.MediaList
                                    End If

                                    If readLogItem.MediaItem Is Nothing AndAlso readLogItem.MediaList Is Nothing Then
                                        ' An AutoHook that cannot be populated is dropped, and the
                                        ' MediaId checks below are skipped for it.
                                        If Not _Log.PopulateAutoHookLogItem(readLogItem, SilentMode) Then
                                            _Dbg.Append($"Skipping AutoHook item '{readLogItem.ToString}' as not populated", DebugMode.MethodAndVerbose)
                                            getLogItems.Remove(readLogItem)
                                            Continue For
                                        End If
                                    End If
                                End If

                                ' Items with no MediaId are kept without any media checks.
                                If readLogItem.MediaId > 0 Then
                                    If readLogItem.MediaItem Is Nothing AndAlso readLogItem.MediaList Is Nothing Then
                                        _Dbg.Append($"Skipping item '{readLogItem.ToString}' as no media item", DebugMode.MethodAndVerbose)
                                        getLogItems.Remove(readLogItem)
                                    ElseIf readLogItem.MediaItem IsNot Nothing Then

                                        Dim populatedMediaItem = readLogItem.MediaItem

                                        Dim populatedMediaItems = populatedMediaItem.GetSelfAndRelatedAsFlattened(rand,
                                                                    StationId,
                                                                    If(_Log.StationSettings.Qae.SkipHourRestrictedItems, _Log.AttributesStationId, CType(Nothing, Integer?)),
                                                                    readLogItem.EstimatedStartDateTimeUtc,
                                                                    readLogItem.MediaItem.RequireAllRelatedMediaItemsToBeValid)

                                        If populatedMediaItems Is Nothing Then
                                            _Dbg.Append($"Skipping item '{readLogItem.ToString}' as could not resolve media item", DebugMode.MethodAndVerbose)
                                            getLogItems.Remove(readLogItem)
                                        Else

                                            ' Kept only if at least one flattened item has a
                                            ' length and either a known content state or confirmed
                                            ' local content.
                                            If (From i In populatedMediaItems Where i.HasLength AndAlso (i.ContentExists <> ContentExistsEnum.Unknown Or i.LocalContentExists = ContentExistsEnum.Confirmed)).ToList.Count = 0 Then
                                                _Dbg.Append($"Skipping item '{readLogItem.ToString}' as no media item could be resolved ", DebugMode.MethodAndVerbose)
                                                getLogItems.Remove(readLogItem)
                                            End If

                                        End If

                                    End If
                                End If

                            Else

                                Select Case effectiveItemType
                                    ' Silence is kept. Other non-media types not listed here also
                                    ' pass through unchanged.
                                    Case MyriadItemTypes.SilenceSample

                                    Case MyriadItemTypes.ScriptItem
                                        _Dbg.Append($"Skipping script item '{readLogItem.ToString}'", DebugMode.MethodAndVerbose)
                                        getLogItems.Remove(readLogItem)

                                    Case MyriadItemTypes.SplitItem, MyriadItemTypes.SplitEndItem
                                        ' Split items are kept only while the split manager
                                        ' connection exists and is connected.
                                        If _SplitManagerConnection IsNot Nothing AndAlso _SplitManagerConnection.IsConnected Then
                                            '   ok play
                                        Else
                                            _Dbg.Append($"Skipping split item '{readLogItem.ToString}' as not connected to Myriad Network", DebugMode.MethodAndVerbose)
                                            getLogItems.Remove(readLogItem)
                                        End If

                                End Select

                            End If

                        End If
                    Next

                    ' Caps the total at maxActiveItemsCounted. For example, with a cap of 11, 8
                    ' already held and 6 just read, only the first 3 are added.
                    If getLogItems.Count + totalLogItems.Count > maxActiveItemsCounted Then
                        Dim itemsStillToBeAddedCount = maxActiveItemsCounted - totalLogItems.Count
                        If itemsStillToBeAddedCount > 0 Then
                            If itemsStillToBeAddedCount <= getLogItems.Count Then
                                totalLogItems.AddItems(getLogItems.Take(itemsStillToBeAddedCount))
                            Else
                                totalLogItems.AddItems(getLogItems)
                            End If
                        End If
                    Else
                        totalLogItems.AddItems(getLogItems)
                    End If

                    If totalLogItems.Count >= maxActiveItemsCounted Then

                        'we are happy with the number of Log Items we now have
                        Exit Do

                    Else

                        'read more items, we do not have enough
                        Dim nextMainItemSeq = _Log.ReadNextItemSequence(mainItemLogItemSeq)

                        ' A Reference of 0 from ReadNextItemSequence marks the end of the log.
                        If nextMainItemSeq.Reference = 0 Then

                            'end of log
                            Exit Do

                        End If

                        'get more log items
                        'request a few extra
                        'remove all the items we already have
                        'but allow for up to getLogItems.Count more items to be removed
                        Dim numberToRecharge = (maxActiveItemsCounted - totalLogItems.Count) * 2 + 1

                        _Dbg.Append($"Requesting additional {numberToRecharge} items for QAE from {nextMainItemSeq}", DebugMode.MethodAndVerbose)

                        getLogItems = _Log.ReadItems(nextMainItemSeq, maxActiveItemsCounted, LogItemAdditionalInfoEnum.BroadcastLogItemAddons, extendFilter, _SilentMode)

                        ' Nothing or an empty read ends the loop with whatever has been collected.
                        ' The database flag is not updated here.
                        If getLogItems Is Nothing OrElse getLogItems.Count = 0 Then
                            'end of log or database problem
                            Exit Do
                        Else
                            _Dbg.Append($"Received additional {getLogItems.Count} items read from the Scheduled Log, first item is '{getLogItems(0).ToString}'", DebugMode.MethodAndVerbose)

                        End If

                    End If

                Loop Until totalLogItems.Count >= maxActiveItemsCounted

            End If

            ' AndAlso binds tighter than OrElse, so "non-empty and at the cap" is a single
            ' alternative. Auto-scheduling is skipped while starting, when the cap is reached, or
            ' when AutoScheduleHoursAhead is -1.
            If _QaeState Is Nothing OrElse _QaeState.IsStarting OrElse                   'do not check IsStarting, in order not to delay start due to slow API database
                                                                                        totalLogItems IsNot Nothing AndAlso totalLogItems.Count >= maxActiveItemsCounted OrElse
                                                                                        _Log.StationSettings.Scheduling.AutoScheduleHoursAhead = -1 Then
                'if qaeState is nothing 
                'or QAE is starting
                'we are happy with the current Items,
                'or we are manually scheduled, not auto schedule
                '    or we have enough items
                '    or manually scheduled

            Else

                '10 Jan 2014 newly inserted lines

                'we must check the log is not running out 
                'need to determine if InstantTrack required
                Dim currentHourStart = _QaeState.CurrentHourDateTimeUtc
                Dim nextHourStart = currentHourStart.AddHours(1)

                Dim afterHourStartFound = True ' maybe forced to false if all were sent to qae

                ' Requires an item whose reference time is exactly the next hour start. Finding
                ' one means the log does not run out within this hour, so no instant scheduling is
                ' started.
                If totalLogItems IsNot Nothing AndAlso totalLogItems.Count > 0 AndAlso totalLogItems.Any(Function(sli) sli.ReferenceDateTimeUtc = nextHourStart) Then
                    afterHourStartFound = False
                End If

                If afterHourStartFound Then

                    ' Counts the items after the current one, which is assumed to be the first.
                    totalReadItemsBeforeHourEnd = totalLogItems.Count - 1

                    Dim doSynchronously As Boolean = (totalReadItemsBeforeHourEnd <= 2)

                    _Dbg.Append($"Down to '{totalReadItemsBeforeHourEnd}' active items left after current in the current log hour before the log runs out ", DebugMode.InfoAdvanced)

                    ' it is possible that the Unique ID of the newly scheduled section doesn't match hour restricted search
                    ' which will cause the scheduler to find no items
                    Dim instantTrackTask = RunAutoScheduleAsync(True, True, ScheduleReasonEnum.AutoPlay, Not doSynchronously)

                    If doSynchronously Then
                        Dim instantTrackResult = Await instantTrackTask

                        If instantTrackResult.SchedulingResult Then
                            totalLogItems = _Log.ReadItems(mainItemSequence, maxActiveItemsCounted, LogItemAdditionalInfoEnum.BroadcastLogItemAddons, extendFilter, _SilentMode)
                        End If
                    End If

                End If

            End If

            ' An empty result, including one from the reread after scheduling, is a fatal failure.
            If totalLogItems Is Nothing OrElse totalLogItems.Count <= 0 Then
                _Dbg.ExitMethod2(DebugMode.MethodAndVerbose, $"StationId:{_StationId}: failed to Cue any more Item, even after InstantTrack")
                Return UpdateActiveItemsListResultEnum.FatallyFailed
            Else

                ' Each item takes the mode from the most recent HourMarker before it. Items before
                ' any marker take the current QaeState mode. For example, with items A, a marker,
                ' then B, A gets the state's mode and B gets the marker's mode.
                Dim currentQaeMode = _QaeState.Mode
                For Each hourItem In totalLogItems

                    If hourItem.ItemType = MyriadItemTypes.HourMarker Then
                        currentQaeMode = hourItem.Information(1)

                    End If

                    hourItem.ParentSectionHourMode = currentQaeMode

                Next

            End If

            Dim result = Await UpdateActiveItemsFromLogItemsAsync(totalLogItems, autoChosenItemsMayHaveChanged)

            _Dbg.ExitMethod2(DebugMode.MethodAndVerbose, $"StationId:{_StationId}: result: " & result.ToString())

            Return result

        Catch ex As Exception
            ' Any exception is reported and turned into FatallyFailed. The Finally still releases
            ' the semaphore.
            _Dbg.ReportError($"while updating the Active Items list from the database", ex, True)
            _Dbg.ExitMethod2(DebugMode.MethodAndVerbose, $"StationId:{_StationId}: Failed:")
            Return UpdateActiveItemsListResultEnum.FatallyFailed
        Finally
            IsUpdatingActiveItemsFromDbSemaphore.Release()
        End Try

    End Function


#End Region


End Class
