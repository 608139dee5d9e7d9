' Recalculates where each item of a segue sits on a shared timeline and rebuilds the volume fade
' and duck points that join neighbouring items. UpdateSegueItemTimingsAsync walks the list once in
' order, carrying a running total of elapsed time plus state from the item before: its extro
' length, whether it was voiced over, and whether it overhangs into the next item. Each media item
' gets start, extro and first-action times, and in the same step the previous item receives
' fade-in, fade-out, trim-fade or duck points according to station auto-trim rules. Volume point
' lists are edited only while holding that item's semaphore, then written back to the log item and
' turned into volume instructions. A flag blocks overlapping passes, so a call made while one is
' running returns at once without recalculating.
Imports System.ComponentModel
Imports System.IO
Imports GaldeLio.Common6.Collections
Imports GaldeLio.Common6.UI
Imports GaldeLio.Common6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.UI
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadMediaEngineCore6.UI
Imports GaldeLio.MyriadPlayoutCore6.MyriadDeviceShared
Imports GaldeLio.MyriadPublicData.Core
Imports GongSolutions.Wpf.DragDrop

Partial Public Class SegueEditor
    Implements IDropTarget
    Implements INotifyPropertyChanged
    Implements IDisposable

#Region "Segue Editor Specific"

    ''' <summary> Runs through and updates segue timings. </summary>
    Friend Async Function UpdateSegueItemTimingsAsync(segItems As List(Of SegueEditorItem)) As Task

        'need to calculate the timings for each item in the segue.
        If segItems Is Nothing Then Exit Function
        ' Station settings supply the sweeper position and auto-trim rules read below, so without
        ' them nothing is calculated; a Nothing list also returns here before the flag is touched.
        If _Log?.StationSettings Is Nothing Then Exit Function
        ' Database settings provide every player volume used for the fade and duck points, so the
        ' pass is abandoned when they are absent.
        If _MyriadDatabase?.DatabaseSettings Is Nothing Then Exit Function
        ' A call arriving while a pass is running returns immediately and is not queued, so list
        ' changes made meanwhile are only picked up by a later call.
        If _UpdateSegueItemTimingsInProgress = True Then Exit Function

        ' Set only after all the early exits above, so none of them can leave the flag stuck on.
        _UpdateSegueItemTimingsInProgress = True
        ' Exceptions from timing steps outside the inner volume blocks reach the caller, but only
        ' after the Finally below has cleared the flag.
        Try

        'step through the items and calculate next length
        Dim TotalTime As TimeSpan = TimeSpan.Zero
        ' Extro length of the most recent ordinary media item, fed to GetSweeperImpact when a
        ' following voiceover item without a start offset is checked; item types outside the
        ' display groups at the end of the loop reset it to zero.
        Dim PreviousExtroLength As TimeSpan = TimeSpan.Zero
        ' Read once for the whole pass; it decides whether a voiceover item without a start offset
        ' is searched forward for an item to sweep over, and where that sweep lands.
        Dim SweeperPosition As StationSettings.SweeperPositionEnum = _Log.StationSettings.Qae.SweeperPosition
        ' Set while handling a voiced item and consumed by the next ordinary media item, which
        ' then gets voiceover fade and duck points; it is cleared after that item.
        Dim VoiceOverDetected As Boolean = False
        ' True when the voiced item is a Link; it switches off crossfade processing for split
        ' voice tracks and either suppresses or gates the fade-down applied to the item before it.
        Dim VoicedSplitVoiceTrackFirstItemIsOverrun As Boolean = False
        Dim SegueItem As SegueEditorItem
        Dim PreSegueItem As SegueEditorItem
        Dim VoiceOverMediaItem As MediaItem
        Dim PreSegueMediaItem As MediaItem
        Dim PreCurrentItemLength As TimeSpan
        ' Voice start and extro start positions measured from the voiced item's media start; they
        ' are handed to AddPostSweptItemDuckPoints for the next ordinary item and keep their
        ' values across iterations until reassigned.
        Dim VoicedItemVoiceStartPositionFromMediaStart As TimeSpan
        Dim VoicedItemExtroStartPositionFromMediaStart As TimeSpan
        ' Reset for each media item; when true the previous item gets duck points at its extro
        ' instead of a trim fade, and any auto-trim rule that fires clears it again.
        Dim OverrunDetectedAndVoicedItemOverhanging As Boolean
        Dim Index As Integer
        ' For an empty list this bound is -1, so the loop body never runs and only the property
        ' notifications after it are raised.
        Dim LastCartFromEnd2 As Integer = segItems.Count - 1

        For Index = 0 To LastCartFromEnd2
            'pre-process
            SegueItem = segItems(Index)
            ' Entries without a log item are skipped: their times are not set and the running
            ' total does not advance, though they still hold an index and can be read as the
            ' previous item later.
            If SegueItem.LogItem Is Nothing Then Continue For
            'set this now in case it is needed.
            SegueItem.StartTimeInSegue = TotalTime

            PreCurrentItemLength = TimeSpan.Zero

            'get the item length. This takes into account media segment and other appropriate adjustments.
            PreCurrentItemLength = SegueItem.LogItem.GetEffectiveMainLength(True, False)

            'do we need the media item for the voicetrack itself or the multi-station media item (if applicable)?
            VoiceOverMediaItem = SegueItem.LogItem.MediaItem
            ' Media used when measuring voiced lengths and extros; it is the log item's own media
            ' unless the split voice track check below substitutes the per-station list item.
            Dim PreVoiceOverMediaItem As MediaItem = VoiceOverMediaItem

            ' Only split voice tracks whose timing cannot be edited switch measurement to the
            ' per-station media list item.
            If IsSplitVoiceTrack AndAlso IsTimingEditable = False AndAlso SegueItem.PerStationMediaListItem IsNot Nothing Then
                'need the media item in the media list.
                PreVoiceOverMediaItem = SegueItem.PerStationMediaListItem
            End If

            ' For split voice tracks the media voiced is the one stored for the selected station;
            ' when found it replaces VoiceOverMediaItem, sets the displayed length, and the main
            ' length is recomputed against the measurement media chosen above.
            If IsSplitVoiceTrack AndAlso SegueItem.PerStationMediaListItem IsNot Nothing Then
                'need the media item just in the media list.
                Dim StationMediaItem As MediaItem = SegueItem.GetPerStationMediaItem(Me.SelectedMultiStationVtStation _
                                                                                                    .StationInfo.Model.StationId)
                ' If the selected station has no media of its own, the log item's media and the
                ' earlier length stand.
                If StationMediaItem IsNot Nothing Then
                    VoiceOverMediaItem = StationMediaItem
                    PreCurrentItemLength = SegueItem.LogItem.GetEffectiveMainLength(PreVoiceOverMediaItem, True, True, False)

                    SegueItem.DisplayLength = StationMediaItem.MediaLength.Length
                End If
            End If

            ' Only recognised media item types and Audio get timing adjustments and fade points;
            ' other types fall through to the display length handling and still advance the total
            ' by their effective main length.
            If MediaEngCoreShared.IsMyriadTypeMediaItem(SegueItem.LogItem.ItemType, False) Or
                            SegueItem.LogItem.ItemType = MyriadItemTypes.Audio Then

                OverrunDetectedAndVoicedItemOverhanging = False
                ' Cleared each time so only the voiceover branches below can mark this item as
                ' swept.
                SegueItem.ItemWillBeSwept = False

                ' A voiceover item with a start offset is placed by that offset; one without an
                ' offset is handled by the sweeper search in the ElseIf branch further down.
                If SegueItem.LogItem.ChainType = LogItemChainTypeEnum.Voiceover AndAlso
                                SegueItem.LogItem.StartOffset IsNot Nothing Then
                    'because it was played over a voiceover, then we
                    'don't add the item length to the total time, we add the extro length minus remaining item length
                    VoiceOverDetected = True
                    ' Assigned for every voiced item, so a non-Link voiced item clears a true
                    ' value left by an earlier one.
                    VoicedSplitVoiceTrackFirstItemIsOverrun = SegueItem.LogItem.ItemType = MyriadItemTypes.Link

                    ' A non-negative offset means the voice starts inside this item. Example:
                    ' running total 10:00 and offset 0:05 give a segue start of 10:05, and because
                    ' the length becomes zero the next item also starts from the 10:00 total.
                    If SegueItem.LogItem.StartOffset >= TimeSpan.Zero Then
                        'start of item can only be where start offset is.
                        SegueItem.StartTimeInSegue = TotalTime + If(SegueItem.LogItem.StartOffset.HasValue,
                                                                    SegueItem.LogItem.StartOffset.Value, TimeSpan.Zero)
                        PreCurrentItemLength = TimeSpan.Zero
                        VoicedItemVoiceStartPositionFromMediaStart = CType(SegueItem.LogItem.StartOffset, TimeSpan)

                        ' Extro start comes from the original extro relative to the measurement
                        ' media, so per-station media is used when the check near the top selected
                        ' it.
                        VoicedItemExtroStartPositionFromMediaStart = SegueItem.LogItem.GetOriginalRelativeExtro(PreVoiceOverMediaItem)
                    Else
                        ' A negative offset keeps the item at the running total and gives it a
                        ' length instead, so it pushes later items back.
                        SegueItem.StartTimeInSegue = TotalTime
                        Dim IsCrossFadeProcessing As Boolean = True
                        ' Split voice track Links are measured without crossfade processing.
                        If IsSplitVoiceTrack AndAlso VoicedSplitVoiceTrackFirstItemIsOverrun Then
                            IsCrossFadeProcessing = False
                        End If

                        ' Clamped so a negative effective length cannot pull the running total
                        ' backwards.
                        PreCurrentItemLength = Max(SegueItem.LogItem.GetEffectiveMainLength(PreVoiceOverMediaItem,
                                                    True, IsCrossFadeProcessing, False), TimeSpan.Zero)
                        ' A negative voice start, unlike the offset branch, which only runs for
                        ' offsets of zero or more; the WillOverRun sweeper case uses the same
                        ' value.
                        VoicedItemVoiceStartPositionFromMediaStart = TimeSpan.FromSeconds(-1)

                        ' While recording an item that has already started, the extro position is
                        ' the growth of its total length over its original effective length; 3:30
                        ' total against 3:10 original gives 0:20.
                        If Me.Status = StatusEnum.Recording AndAlso
                                        SegueItem.HasStarted = True Then
                            'when here, the TotalLength needs to be the delta between the effective length of this segueitem and the 
                            'original effective length of this segueitem.
                            VoicedItemExtroStartPositionFromMediaStart = SegueItem.LogItem.TotalLength - SegueItem.LogItem.OriginalEffectiveMainLength
                        Else
                            ' A Link with a start offset and a zero extro offset takes its extro
                            ' length directly as the extro position.
                            If SegueItem.LogItem.ItemType = MyriadItemTypes.Link AndAlso SegueItem.LogItem.StartOffset IsNot Nothing AndAlso
                                        SegueItem.LogItem.ExtroOffset = TimeSpan.Zero Then
                                VoicedItemExtroStartPositionFromMediaStart = SegueItem.LogItem.ExtroLength
                            Else
                                ' Otherwise the extro position is how far the original relative
                                ' extro lies past the effective main length, floored at zero: an
                                ' extro at 3:20 with a main length of 3:05 gives 0:15, while a
                                ' main length of 3:25 gives zero.
                                VoicedItemExtroStartPositionFromMediaStart = Max(SegueItem.LogItem.GetOriginalRelativeExtro(PreVoiceOverMediaItem) -
                                                                    SegueItem.LogItem.GetEffectiveMainLength(PreVoiceOverMediaItem, True, IsCrossFadeProcessing, False), TimeSpan.Zero)
                            End If

                        End If

                        ' Marks this item as overhanging, so the previous-item step below ducks
                        ' the item before it at its extro rather than trimming it.
                        OverrunDetectedAndVoicedItemOverhanging = True

                    End If

                    'this prevents the fading of this item if it is the next item down.
                    SegueItem.ItemWillBeSwept = True

                ElseIf SegueItem.LogItem.ChainType = LogItemChainTypeEnum.Voiceover AndAlso
                            SweeperPosition <> StationSettings.SweeperPositionEnum.DoNotSweepToStartOfVoiceTrack Then
                    'we need to handle a VO'd item that has the vo cart as a sweeper.
                    ' OK, so then we need to look for the next item in the segue that has anything to do with sweeping.
                    ' look from here onwards.
                    Dim Index2 As Integer
                    ' Scans forward from the next entry for the first item this voiceover could
                    ' sweep over; an entry that is Nothing ends the scan.
                    Index2 = Index + 1
                    Dim StartItemFound As Boolean = False
                    Dim StartSegueItem As SegueEditorItem = Nothing
                    While Index2 < segItems.Count
                        StartSegueItem = segItems(Index2)
                        If StartSegueItem Is Nothing Then
                            Exit While
                        ElseIf StartSegueItem.LogItem Is Nothing Then
                            'entries without a log item are skipped, as in the main loop.
                        Else
                            Dim StartLogItem2 As LogItem = StartSegueItem.LogItem
                            ' Only scheduled items count; sweepers and live-assist items without
                            ' media are treated like unscheduled ones and passed over.
                            If (StartLogItem2.ItemStatus = LogItemStatusEnum.Scheduled) And
                                Not (StartLogItem2.ItemType = MyriadItemTypes.Sweeper) And
                                Not (StartLogItem2.ItemType = MyriadItemTypes.LiveAssist And
                                StartLogItem2.MediaItem Is Nothing) Then
                                ' The first counting item decides the search: it must be
                                ' sweepable-over, have media and not itself be voiced over,
                                ' otherwise the search stops without a match.
                                If ((MediaEngCoreShared.IsMyriadTypeSweepableOver(StartLogItem2.ItemType, True) And
                                    StartLogItem2.MediaItem IsNot Nothing) And
                                    (StartLogItem2.ChainType <> LogItemChainTypeEnum.Voiceover)) Then
                                    ' Even a suitable item is used only when its media has a
                                    ' length; a lengthless one ends the search with no match.
                                    If StartLogItem2.MediaItem.HasLength = True Then
                                        StartItemFound = True
                                        Exit While
                                    Else
                                        Exit While

                                    End If
                                Else
                                    'item found, just not of the right type to sweep over. Have to start over VO begin point item.
                                    Exit While

                                End If

                            Else
                                'so this means we have an item that is not becoming part of the segue.
                                StartLogItem2 = Nothing
                            End If
                        End If

                        ' Unscheduled and log-less entries fall through to here and the scan moves
                        ' on.
                        Index2 += 1

                    End While

                    ' With a match, the sweeper impact is computed from the previous extro length
                    ' and the timings of the matched item's media and this voiceover's media;
                    ' without one the item keeps its effective main length and only
                    ' PreviousExtroLength is refreshed.
                    If StartItemFound = True Then
                        Dim PostItemMediaStartSample As New LogItemTiming.MediaItemTimingClass(VoiceOverMediaItem, AttributesStationId)
                        Dim PreItemMediaStartSample As New LogItemTiming.MediaItemTimingClass(StartSegueItem.LogItem.MediaItem,
                                                                                               AttributesStationId)
                        Dim PostVoImpact As MyriadLog.GetSweeperImpactResult =
                                            MyriadLog.GetSweeperImpact(PreviousExtroLength, PreItemMediaStartSample,
                                                                        PostItemMediaStartSample)
                        ' A Nothing result leaves the item at the running total with its effective
                        ' main length and does not set VoiceOverDetected.
                        If PostVoImpact IsNot Nothing Then

                            'now we need to test the location of the sweeper relative to the VO item and proceed accordingly.
                            ' we also need to set the items position in the segue from here.

                            VoiceOverDetected = True

                            Select Case PostVoImpact.SweeperStyle
                                ' ToBeVoiced only pins the start; the item keeps its effective
                                ' main length and the voiced flag still passes to the next item.
                                Case MyriadLog.GetSweeperImpactResult.SweeperStyleEnum.ToBeVoiced
                                    'we can't do anything with this item until we find the logitem it relates to.
                                    SegueItem.StartTimeInSegue = TotalTime

                                ' WillOverRun makes the sweeper impact this item's contribution to
                                ' the total, uses the oversweep duration as the extro position for
                                ' ducking, and ducks the previous item as well.
                                Case MyriadLog.GetSweeperImpactResult.SweeperStyleEnum.WillOverRun
                                    SegueItem.StartTimeInSegue = TotalTime
                                    PreCurrentItemLength = PostVoImpact.SweeperImpact
                                    VoiceOverDetected = True
                                    VoicedItemVoiceStartPositionFromMediaStart = TimeSpan.FromSeconds(-1)
                                    VoicedItemExtroStartPositionFromMediaStart = PostVoImpact.SweeperOversweepDuration

                                    OverrunDetectedAndVoicedItemOverhanging = True
                                    SegueItem.ItemWillBeSwept = True

                                ' ExtroToStartOfNextItem places the voiceover against the matched
                                ' item's intro and contributes zero length, so later items start
                                ' from the unchanged running total.
                                Case MyriadLog.GetSweeperImpactResult.SweeperStyleEnum.ExtroToStartOfNextItem
                                    VoiceOverDetected = True

                                    Select Case SweeperPosition
                                        ' Ends the voiceover as the intro ends. Example: total
                                        ' 10:00, intro end 0:12 after media start and a voiceover
                                        ' main length of 0:04 give a start of 10:08, a voice start
                                        ' of 0:08 and an extro position of 0:04.
                                        Case StationSettings.SweeperPositionEnum.SweepToEndOfIntro
                                            SegueItem.StartTimeInSegue = TotalTime +
                                                                                (PreItemMediaStartSample.IntroEnd -
                                                                                 PreItemMediaStartSample.MediaStart) -
                                                                                 PostItemMediaStartSample.GetMainLength()
                                            VoicedItemVoiceStartPositionFromMediaStart = PreItemMediaStartSample.IntroEnd -
                                                                                        PreItemMediaStartSample.MediaStart -
                                                                                        PostItemMediaStartSample.GetMainLength()
                                            VoicedItemExtroStartPositionFromMediaStart = PostItemMediaStartSample.GetMainLength()

                                        ' Starts the voiceover where the intro starts; with intro
                                        ' start 0:03 after media start and a total of 10:00 the
                                        ' start is 10:03.
                                        Case StationSettings.SweeperPositionEnum.SweepToStartOfIntro
                                            SegueItem.StartTimeInSegue = TotalTime + PreItemMediaStartSample.IntroStart -
                                                                            PreItemMediaStartSample.MediaStart
                                            VoicedItemVoiceStartPositionFromMediaStart = PreItemMediaStartSample.IntroStart -
                                                                                            PreItemMediaStartSample.MediaStart

                                            VoicedItemExtroStartPositionFromMediaStart = PostItemMediaStartSample.GetMainLength()

                                    End Select
                                    ' A sweeper position not listed above leaves the start at the
                                    ' running total and the voice positions as they were; either
                                    ' way the item is not treated as overhanging.
                                    OverrunDetectedAndVoicedItemOverhanging = False
                                    PreCurrentItemLength = TimeSpan.Zero
                                    SegueItem.ItemWillBeSwept = True

                            End Select

                        End If
                    ElseIf VoiceOverMediaItem?.Extro IsNot Nothing Then
                        ' Extro length is the span from extro start to media end: end 3:30 and
                        ' extro start 3:15 give 0:15, ready for a voiceover item that follows.
                        PreviousExtroLength = VoiceOverMediaItem.MediaLength.End - VoiceOverMediaItem.Extro.Start
                    Else
                        PreviousExtroLength = TimeSpan.Zero
                    End If

                Else

                    ' Ordinary media item: its extro length is recorded for the next item, then
                    ' its own in and out points are prepared.
                    If VoiceOverMediaItem?.Extro IsNot Nothing Then
                        'need to calculate the extro of this item.
                        PreviousExtroLength = VoiceOverMediaItem.MediaLength.End - VoiceOverMediaItem.Extro.Start
                    Else
                        PreviousExtroLength = TimeSpan.Zero
                    End If

                    ' The semaphore serialises access to this item's volume point list; the
                    ' Finally releases it even when a step throws, and such exceptions are
                    ' swallowed.
                    Await SegueItem.VolumeInstructionPointSemaphore.WaitAsync
                    Try
                        ' An item following a voiced item gets in and out points created with the
                        ' inverse of the user-edit flag, and duck points under the voiceover only
                        ' when no fade-start points were edited.
                        If VoiceOverDetected Then
                            'If the volume instruction set has any edited points, all new points must be created, not just in the absence of volume instruction points.
                            'This should stop the auto-changing of the old vo fades
                            Dim UserEditedVolumePoints As Boolean = SegueItem.HasAnyEditedVolumeInstructionPointsByType _
                                                                        (MediaVolumePoint.PointTypeEnum.FadeStart)

                            ' If the item has no fade points then add them
                            If Not SegueItem.HasVolumePoint(MediaVolumePoint.ReferenceEnum.InstructionIn) Then
                                ' Set in point
                                SegueItem.VolumeInstructionPoints.Insert(0, New MediaVolumePoint(MediaVolumePoint.ReferenceEnum.InstructionIn,
                                                                                        SegueItem.LogItem.EffectiveAbsoluteMediaStart,
                                                                                        100, MediaVolumePoint.PointTypeEnum.FadeStart,
                                                                                        Not UserEditedVolumePoints))

                                ' Set out point
                                SegueItem.VolumeInstructionPoints.Add(New MediaVolumePoint(MediaVolumePoint.ReferenceEnum.InstructionOut,
                                                                                        SegueItem.LogItem.EffectiveAbsoluteMediaEnd, 100,
                                                                                        MediaVolumePoint.PointTypeEnum.FadeEnd,
                                                                                        Not UserEditedVolumePoints))

                            End If

                            If UserEditedVolumePoints = False Then
                                ' The positions recorded from the voiced item tell the helper
                                ' where its voice and its extro fall.
                                Await AddPostSweptItemDuckPoints(SegueItem, VoicedItemVoiceStartPositionFromMediaStart,
                                                                VoicedItemExtroStartPositionFromMediaStart, True)
                            End If
                        Else
                            ' If the item has no fade points then add them
                            If SegueItem.LogItem.HasLength Then
                                ' Default in and out points at full level are added only when the
                                ' item has a length, has no in point yet and already has a point
                                ' list.
                                If SegueItem.HasVolumePoint(MediaVolumePoint.ReferenceEnum.InstructionIn) = False AndAlso
                                                            SegueItem.VolumeInstructionPoints IsNot Nothing Then
                                    ' Set in point
                                    SegueItem.VolumeInstructionPoints.Insert(0, New MediaVolumePoint(MediaVolumePoint.ReferenceEnum.InstructionIn,
                                                                                            SegueItem.LogItem.EffectiveAbsoluteMediaStart,
                                                                                            100, MediaVolumePoint.PointTypeEnum.FadeStart, True))

                                    ' Set out point
                                    SegueItem.VolumeInstructionPoints.Add(New MediaVolumePoint(MediaVolumePoint.ReferenceEnum.InstructionOut,
                                                                                            SegueItem.LogItem.EffectiveAbsoluteMediaEnd, 100,
                                                                                            MediaVolumePoint.PointTypeEnum.FadeEnd, True))

                                End If
                            End If

                            ' The point list is pushed into the log item first, and the volume
                            ' instructions are then rebuilt from those points.
                            Await SegueItem.SetVolumePointsIntoLogItemAsync

                            SegueItem.CreateVolumeInstructionsFromPoints()

                        End If
                    Catch ex As Exception
                    Finally
                        SegueItem.VolumeInstructionPointSemaphore.Release()

                    End Try

                    ' Cleared so the voiced treatment applies only to the first ordinary item
                    ' after a voiced one.
                    VoiceOverDetected = False
                    VoicedSplitVoiceTrackFirstItemIsOverrun = False

                End If

                'set the fades of the previous item
                If Index > 0 Then
                    ' The previous entry is read even when it had no log item; the
                    ' null-conditional check below then skips the fade step for it.
                    PreSegueItem = segItems(Index - 1)

                    ' Previous-item fades are rebuilt only when it has media, no user-edited
                    ' fade-end points, and timing is editable.
                    If PreSegueItem.LogItem?.MediaItem IsNot Nothing AndAlso
                            PreSegueItem.HasAnyEditedVolumeInstructionPointsByType(MediaVolumePoint.PointTypeEnum.FadeEnd) = False AndAlso
                            IsTimingEditable = True Then
                        PreSegueMediaItem = PreSegueItem.LogItem.MediaItem

                        ' Locks the previous item's point list while its points are replaced.
                        Await PreSegueItem.VolumeInstructionPointSemaphore.WaitAsync
                        Try
                            ' Missing in and out points are created at the general player volume,
                            ' so the inserts below have a last point to go before.
                            If PreSegueItem.HasVolumePoint(MediaVolumePoint.ReferenceEnum.InstructionIn) = False Then
                                ' There seems to be no instruction for fade in, so put one on
                                PreSegueItem.VolumeInstructionPoints.Insert(0, New MediaVolumePoint(MediaVolumePoint.ReferenceEnum.InstructionIn,
                                                                        PreSegueItem.LogItem.EffectiveAbsoluteMediaStart,
                                                                        _MyriadDatabase.DatabaseSettings.PlayerVolumes _
                                      .GetGeneralVolumeAsPercent, MediaVolumePoint.PointTypeEnum.FadeStart, True))

                            End If

                            If PreSegueItem.HasVolumePoint(MediaVolumePoint.ReferenceEnum.InstructionOut) = False Then
                                ' There seems to be no instruction for fade out, so put one on
                                PreSegueItem.VolumeInstructionPoints.Add(New MediaVolumePoint(MediaVolumePoint.ReferenceEnum.InstructionOut,
                                                                        PreSegueItem.LogItem.EffectiveAbsoluteMediaEnd,
                                                                        _MyriadDatabase.DatabaseSettings.PlayerVolumes _
                                      .GetGeneralVolumeAsPercent, MediaVolumePoint.PointTypeEnum.FadeEnd, True))

                            End If

                            ' Existing duck points are taken out so they can be placed again at
                            ' fresh positions; the removed objects are reused below when present,
                            ' otherwise new ones are made.
                            Dim PreSegueItemStartVoPoint As MediaVolumePoint = PreSegueItem.RemoveVolumeInstructionPoint(MediaVolumePoint.ReferenceEnum.OppositeSegueEndDuck)
                            Dim PreSegueItemEndVoPoint As MediaVolumePoint = PreSegueItem.RemoveVolumeInstructionPoint(MediaVolumePoint.ReferenceEnum.OppositeSegueEndDuckExt)

                            Dim StandTrimOutPoint As MediaVolumePoint = PreSegueItem.GetVolumePoint(MediaVolumePoint.ReferenceEnum.InstructionOut)
                            If (StandTrimOutPoint IsNot Nothing AndAlso StandTrimOutPoint.IsAutoGenerated = True) _
                                                        And PreSegueItem.LogItem.HasFadeOut = False Then
                                StandTrimOutPoint.Volume = _MyriadDatabase.DatabaseSettings.PlayerVolumes.GetGeneralVolumeAsPercent
                            End If

                            Dim DoAutoTrimFade As Boolean = False

                            ' Now review circumstances which will confirm it should happen
                            Dim AutoTrimRule As StationSettings.AutoTrimRulesEnum = _Log.StationSettings.AutoTrim.AutoTrimRules
                            ' A fade-down on the previous item is considered only for voice
                            ' tracks, and is then vetoed by edited fade ends, the item's own
                            ' fade-out, or a split voice track Link overrun while recording.
                            Dim DoFadeDownVp As Boolean = PreSegueItem.LogItem.ItemType = MyriadItemTypes.Voicetrack
                            ' Is there noone already dealing with the fade down edit?
                            If PreSegueItem.HasAnyEditedVolumeInstructionPointsByType _
                                                        (MediaVolumePoint.PointTypeEnum.FadeEnd) = True Then DoFadeDownVp = False

                            If PreSegueItem.LogItem.HasFadeOut = True Then DoFadeDownVp = False

                            If VoicedSplitVoiceTrackFirstItemIsOverrun = True AndAlso Status = StatusEnum.Recording AndAlso
                                                        IsInRange(_RecordingSegueItemIndex, 0, SegueItems.Count - 1) _
                                                        Then DoFadeDownVp = False

                            ' The item's own auto-trim fade flag forces the trim fade regardless
                            ' of the station rule and cancels any overhang duck.
                            If PreSegueItem.LogItem.HasAutoTrimFade Then
                                DoFadeDownVp = False
                                DoAutoTrimFade = True
                                OverrunDetectedAndVoicedItemOverhanging = False
                            End If

                            ' Check for rules that require a fade
                            If DoFadeDownVp Then
                                ' Each rule that fires requests the trim fade and cancels the
                                ' overhang duck, so a trim fade wins over a duck for the same
                                ' item.
                                Select Case AutoTrimRule
                                    Case StationSettings.AutoTrimRulesEnum.None
                                        ' We don't want to automatically fade down ever
                                    Case StationSettings.AutoTrimRulesEnum.All
                                        'do all trims on all items
                                        DoAutoTrimFade = True
                                        OverrunDetectedAndVoicedItemOverhanging = False
                                    ' EOM or InfinityIntro endings qualify under this rule.
                                    Case StationSettings.AutoTrimRulesEnum.ResumeClosingEomItems
                                        If PreSegueItem.LogItem.MediaItem.Ending = MediaEndingEnum.Eom Or
                                                PreSegueItem.LogItem.MediaItem.Ending = MediaEndingEnum.InfinityIntro Then
                                            DoAutoTrimFade = True
                                            OverrunDetectedAndVoicedItemOverhanging = False
                                        End If

                                    ' Items whose parent section is in hour-end mode qualify.
                                    Case StationSettings.AutoTrimRulesEnum.CloseOnHourItems
                                        If PreSegueItem.LogItem.ParentSectionHourMode = DbCoreShared.QaeModeEnum.HourEnd Then
                                            DoAutoTrimFade = True
                                            OverrunDetectedAndVoicedItemOverhanging = False
                                        End If

                                    ' Requires both hour-end mode and an EOM or InfinityIntro
                                    ' ending.
                                    Case StationSettings.AutoTrimRulesEnum.EomItems
                                        'now look to see if this is an hourend (otherwise short item will be trimmed incorrectly)
                                        If PreSegueItem.LogItem.ParentSectionHourMode = DbCoreShared.QaeModeEnum.HourEnd And
                                                (PreSegueItem.LogItem.MediaItem.Ending = MediaEndingEnum.Eom Or
                                                PreSegueItem.LogItem.MediaItem.Ending = MediaEndingEnum.InfinityIntro) Then
                                            DoAutoTrimFade = True
                                            OverrunDetectedAndVoicedItemOverhanging = False
                                        End If

                                End Select

                            End If

                            ' Duck branch: two points go just before the previous item's current
                            ' last point, one at general volume half a second before its extro and
                            ' one at ducked volume at the extro; an extro at 3:20 gives full level
                            ' at 3:19.5 and ducked from 3:20.
                            If OverrunDetectedAndVoicedItemOverhanging Then
                                ' The insert index is fixed before inserting and then advanced,
                                ' which keeps the two points in order ahead of the last point.
                                Dim VoVolumeInstructionIndex As Integer = PreSegueItem.VolumeInstructionPoints.Count - 1
                                Dim IsAutoGenerated As Boolean = True

                                If Status = StatusEnum.Recording AndAlso IsInRange(_RecordingSegueItemIndex, 0, SegueItems.Count - 1) Then
                                    If SegueItems(_RecordingSegueItemIndex).HasStarted Then
                                        IsAutoGenerated = False
                                    End If
                                    DoAutoTrimFade = False
                                End If

                                Dim VoOppositePoint As MediaVolumePoint = If(PreSegueItemStartVoPoint,
                                                New MediaVolumePoint(MediaVolumePoint.ReferenceEnum.OppositeSegueEndDuck, IsAutoGenerated))
                                VoOppositePoint.IsAutoGenerated = IsAutoGenerated
                                VoOppositePoint.Position = PreSegueItem.LogItem.GetEffectiveAbsoluteExtro(PreSegueMediaItem) - TimeSpan.FromSeconds(0.5)
                                VoOppositePoint.Volume = _MyriadDatabase.DatabaseSettings.PlayerVolumes.GetGeneralVolumeAsPercent
                                PreSegueItem.VolumeInstructionPoints.Insert(VoVolumeInstructionIndex, VoOppositePoint)

                                VoVolumeInstructionIndex += 1
                                Dim OppositeVpExt As MediaVolumePoint = If(PreSegueItemEndVoPoint,
                                                New MediaVolumePoint(MediaVolumePoint.ReferenceEnum.OppositeSegueEndDuckExt, IsAutoGenerated))
                                'add the actual new segue vp to the new pre item.
                                OppositeVpExt.IsAutoGenerated = IsAutoGenerated
                                OppositeVpExt.Position = PreSegueItem.LogItem.GetEffectiveAbsoluteExtro(PreSegueMediaItem)
                                'need to duck from startvolume to target volume
                                OppositeVpExt.Volume = _MyriadDatabase.DatabaseSettings.PlayerVolumes.GetDuckedVolumeAsPercent
                                PreSegueItem.VolumeInstructionPoints.Insert(VoVolumeInstructionIndex, OppositeVpExt)

                                ' The last point is lowered too, so the previous item stays ducked
                                ' to its end.
                                PreSegueItem.VolumeInstructionPoints.Last.Volume = _MyriadDatabase.DatabaseSettings.PlayerVolumes.GetDuckedVolumeAsPercent

                            ElseIf VoicedSplitVoiceTrackFirstItemIsOverrun = False OrElse
                                            (VoicedSplitVoiceTrackFirstItemIsOverrun AndAlso _Log.StationSettings _
                                                             .AutoTrim.GetFadePreVoiceLinksByItemType(PreSegueItem.LogItem.ItemType) = True) Then
                                'here we want to fade down if the item requires it.

                                If DoAutoTrimFade Or PreSegueItem.LogItem.HasAutoTrim Then

                                    'add the new fade.
                                    Dim VoVolumeInstructionIndex As Integer = PreSegueItem.VolumeInstructionPoints.Count - 1

                                    ' The trim fade starts early by the pre-offset from
                                    ' GetFadePreOffset, worked out from the normal fade duration
                                    ' and the general and fire volumes, and falls to silence over
                                    ' the normal fade duration.
                                    Dim VoInstructionStart As MediaVolumePoint = If(PreSegueItemStartVoPoint,
                                                New MediaVolumePoint(MediaVolumePoint.ReferenceEnum.OppositeSegueEndDuck, True))

                                    VoInstructionStart.IsAutoGenerated = True
                                    Dim VoMusicTrimDuration As TimeSpan = TimeSpan.Zero
                                    Dim dm = _MyriadDatabase.DatabaseSettings
                                    VoMusicTrimDuration = dm.PlayerVolumes.GetFadePreOffset(_Log.StationSettings.AutoTrim.AudioNormalFadeDuration,
                                                                                            dm.PlayerVolumes.GetGeneralVolumeAsPercent,
                                                                                            dm.PlayerVolumes.GetFadeFireVolumeAsPercent)
                                    dm = Nothing
                                    VoInstructionStart.Position = PreSegueItem.LogItem.GetEffectiveAbsoluteExtro(PreSegueMediaItem) - VoMusicTrimDuration
                                    VoInstructionStart.Volume = _MyriadDatabase.DatabaseSettings.PlayerVolumes.GetGeneralVolumeAsPercent
                                    PreSegueItem.VolumeInstructionPoints.Insert(VoVolumeInstructionIndex, VoInstructionStart)
                                    VoVolumeInstructionIndex += 1

                                    Dim VoInstructionEnd As MediaVolumePoint = If(PreSegueItemEndVoPoint,
                                                New MediaVolumePoint(MediaVolumePoint.ReferenceEnum.OppositeSegueEndDuckExt, True))

                                    'add the actual new segue vp to the new pre item.
                                    VoInstructionEnd.IsAutoGenerated = True
                                    ' Example: extro 3:20, pre-offset 0:02 and fade duration 0:05
                                    ' give a start of 3:18 and an end of 3:23, pulled back to the
                                    ' media end if that comes first, such as 3:22.
                                    VoInstructionEnd.Position = VoInstructionStart.Position + _Log.StationSettings.AutoTrim.
                                                                                                                AudioNormalFadeDuration
                                    VoInstructionEnd.Volume = 0

                                    If VoInstructionEnd.Position > PreSegueItem.LogItem.EffectiveAbsoluteMediaEnd Then _
                                                                        VoInstructionEnd.Position = PreSegueItem.LogItem.EffectiveAbsoluteMediaEnd

                                    PreSegueItem.VolumeInstructionPoints.Insert(VoVolumeInstructionIndex, VoInstructionEnd)
                                    ' Silences the final point so nothing is heard after the fade
                                    ' ends.
                                    PreSegueItem.VolumeInstructionPoints.Last.Volume = 0

                                End If

                            End If

                            ' Points are written back and instructions rebuilt even when no fade
                            ' or duck was added, so duck points removed above without replacement
                            ' are dropped there too.
                            Await PreSegueItem.SetVolumePointsIntoLogItemAsync

                            PreSegueItem.CreateVolumeInstructionsFromPoints()
                        Catch ex As Exception
                            'ignore problem.
                        Finally
                            PreSegueItem.VolumeInstructionPointSemaphore.Release()

                        End Try

                    End If

                End If

                ' The last entry also gets an auto-trim fade of its own, since no later item
                ' handles it as a previous item.
                If Index = segItems.Count - 1 Then
                    'we need to add the fade for the last item in the segue.
                    Dim DoFadeUp As Boolean = False

                    Dim AutoTrimRule As StationSettings.AutoTrimRulesEnum =
                                            _Log.StationSettings.AutoTrim.AutoTrimRules

                    ' Only voice tracks without their own fade-out are considered; the rule cases
                    ' match those used for previous items above.
                    If Not SegueItem.LogItem.HasFadeOut And SegueItem.LogItem.ItemType = MyriadItemTypes.Voicetrack Then
                        ' now selectively add fades
                        Select Case AutoTrimRule
                            Case StationSettings.AutoTrimRulesEnum.None
                                ' No preferences to apply
                            Case StationSettings.AutoTrimRulesEnum.All
                                'do all trims on all items
                                DoFadeUp = True
                            Case StationSettings.AutoTrimRulesEnum.ResumeClosingEomItems
                                If SegueItem.LogItem.MediaItem.Ending = MediaEndingEnum.Eom Or
                                                    SegueItem.LogItem.MediaItem.Ending = MediaEndingEnum.InfinityIntro Then DoFadeUp = True
                            Case StationSettings.AutoTrimRulesEnum.CloseOnHourItems
                                If SegueItem.LogItem.ParentSectionHourMode = DbCoreShared.QaeModeEnum.HourEnd Then DoFadeUp = True
                            Case StationSettings.AutoTrimRulesEnum.EomItems
                                'now look to see if this is an hourend (otherwise short item will be trimmed incorrectly)
                                If SegueItem.LogItem.ParentSectionHourMode = DbCoreShared.QaeModeEnum.HourEnd And
                                                                    (SegueItem.LogItem.MediaItem.Ending = MediaEndingEnum.Eom Or
                                                                   SegueItem.LogItem.MediaItem.Ending = MediaEndingEnum.InfinityIntro) Then DoFadeUp = True

                        End Select

                    End If

                    ' The point list is locked, and it is written back even when no fade is added.
                    Await SegueItem.VolumeInstructionPointSemaphore.WaitAsync
                    Try
                        If DoFadeUp = True Then
                            'we are going to add both fade points here.
                            Dim SegueMediaItem As MediaItem = SegueItem.LogItem.MediaItem
                            ' Old trim points are taken out and reused, then reinserted before the
                            ' last point: general volume at the extro less the pre-offset, silence
                            ' one fade duration later, capped at the media end.
                            Dim VoVpPlaylength As MediaVolumePoint = SegueItem.RemoveVolumeInstructionPoint(MediaVolumePoint.ReferenceEnum.OppositeSegueEndDuck)
                            Dim VoVpFadeDown As MediaVolumePoint = SegueItem.RemoveVolumeInstructionPoint(MediaVolumePoint.ReferenceEnum.OppositeSegueEndDuckExt)

                            VoVpPlaylength = If(VoVpPlaylength, New MediaVolumePoint(MediaVolumePoint.ReferenceEnum.OppositeSegueEndDuck, True))
                            VoVpPlaylength.IsAutoGenerated = True
                            Dim VoMusicTrimDuration As TimeSpan = TimeSpan.Zero
                            Dim dm = _MyriadDatabase.DatabaseSettings
                            VoMusicTrimDuration = dm.PlayerVolumes.GetFadePreOffset(_Log.StationSettings.AutoTrim.AudioNormalFadeDuration,
                                                                                    dm.PlayerVolumes.GetGeneralVolumeAsPercent,
                                                                                    dm.PlayerVolumes.GetFadeFireVolumeAsPercent)
                            dm = Nothing
                            VoVpPlaylength.Position = SegueItem.LogItem.GetEffectiveAbsoluteExtro(SegueMediaItem) - VoMusicTrimDuration
                            VoVpPlaylength.Volume = _MyriadDatabase.DatabaseSettings.PlayerVolumes.GetGeneralVolumeAsPercent
                            Dim VoVpIndex As Integer = SegueItem.VolumeInstructionPoints.Count - 1
                            SegueItem.VolumeInstructionPoints.Insert(VoVpIndex, VoVpPlaylength)

                            VoVpIndex += 1

                            If VoVpFadeDown Is Nothing Then
                                VoVpFadeDown = New MediaVolumePoint(MediaVolumePoint.ReferenceEnum.OppositeSegueEndDuckExt, True)
                            End If

                            VoVpFadeDown.IsAutoGenerated = True
                            VoVpFadeDown.Position = VoVpPlaylength.Position + _Log.StationSettings.AutoTrim.AudioNormalFadeDuration

                            VoVpFadeDown.Volume = 0
                            If VoVpFadeDown.Position > SegueItem.LogItem.EffectiveAbsoluteMediaEnd Then _
                                                                VoVpFadeDown.Position = SegueItem.LogItem.EffectiveAbsoluteMediaEnd
                            SegueItem.VolumeInstructionPoints.Insert(VoVpIndex, VoVpFadeDown)

                            ' The final point is silenced as well so the item ends quietly after
                            ' the fade.
                            SegueItem.VolumeInstructionPoints.Last.Volume = 0

                        End If

                        'this sets the volume points and enters them into the editing stream.
                        Await SegueItem.SetVolumePointsIntoLogItemAsync

                        SegueItem.CreateVolumeInstructionsFromPoints()
                    Catch ex As Exception
                    Finally
                        SegueItem.VolumeInstructionPointSemaphore.Release()

                    End Try

                End If

            End If

            ' Listed audio-like types keep the display length already set, cart-style types and
            ' automation show a fixed one second, and any other type clears PreviousExtroLength so
            ' a later voiceover is not measured against an extro from before it.
            Select Case SegueItem.LogItem.ItemType
                Case MyriadItemTypes.Segue, MyriadItemTypes.LiveAssist, MyriadItemTypes.TrackSegue,
                        MyriadItemTypes.Voicetrack, MyriadItemTypes.Link, MyriadItemTypes.Audio,
                        MyriadItemTypes.Madventure, MyriadItemTypes.Announce, MyriadItemTypes.AnnounceOverTrackSegue,
                        MyriadItemTypes.Screen, MyriadItemTypes.PlayDial
                Case MyriadItemTypes.TopAndTail, MyriadItemTypes.PlayDialTopAndTail, MyriadItemTypes.ClosedCaptionRecording
                    SegueItem.DisplayLength = TimeSpan.FromSeconds(1)
                Case MyriadItemTypes.Automation
                    SegueItem.DisplayLength = TimeSpan.FromSeconds(1)

                Case Else
                    PreviousExtroLength = TimeSpan.Zero
            End Select
            ' An item directly after a sweeper shows no first action time.
            If Index > 0 AndAlso segItems(Index - 1).IsSweeper = True Then
                'no point seeing the length of the cart.
                SegueItem.FirstActionTime = TimeSpan.Zero
            Else
                ' Otherwise the first action time is the effective main length measured on the
                ' media chosen for this item, per-station when applicable.
                SegueItem.FirstActionTime = SegueItem.LogItem.GetEffectiveMainLength(VoiceOverMediaItem, True, False, False)

            End If

            ' The item's extro sits at the running total plus its length, and the total then moves
            ' on by the same amount: total 10:00 and length 3:00 give an extro time of 13:00, and
            ' the next item starts at 13:00.
            SegueItem.ExtroTimeInSegue = TotalTime + PreCurrentItemLength
            TotalTime += PreCurrentItemLength
        Next

        'required to make the toolstrip buttons update correctly.
        Me.NotifyPropertyChanged("HasEdits")
        ' Raised once after the whole pass, including for an empty list, rather than once per
        ' item.
        Me.NotifyPropertyChanged("IsDeletable")

        Finally
            ' The flag is cleared after the pass, even one that ends early, so later calls can run again.
            _UpdateSegueItemTimingsInProgress = False
        End Try

    End Function

#End Region

End Class
