Option Strict On

Imports System.Threading
Imports System.Collections.Concurrent
Imports System.ComponentModel
Imports System.Globalization
Imports Newtonsoft.Json
Imports GaldeLio.Common6.DialogCommon
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadMediaEngineCore6.MediaItem
Imports GaldeLio.MyriadDatabaseCore6.StationSettings
Imports GaldeLio.MyriadDatabaseCore6.QaeState
Imports System.Diagnostics

Partial Public Class MyriadLog
    Implements ILog
    Implements INotifyPropertyChanged

#Region "Private Variables"

#End Region '  Private Variables


#Region "Properties"

    Public Event PreviewHourStartTimesUpdated As PreviewHourStartTimesUpdatedEventHandler
    Public Event HourStartTimesUpdated As HourStartTimesUpdatedEventHandler

#End Region '  Properties


#Region "Methods"

    '  Local versions of interface functions
    Public Function UpdateHourStartTimes(ByRef params As ILog.UpdateStartTimesStructure, silentMode As Boolean) As Boolean Implements ILog.UpdateHourStartTimes

        ' Nothing in a Boolean function returns False, so a zero sequence base reports failure
        ' without any recalculation.
        If params.StartSequenceBase = 0 Then Return Nothing
        ' And does not short-circuit, so NotifyIfCurrentHourEdited runs even when
        ' WriteTimingChanges is False. When both are True, this returns True and skips
        ' recalculating here.
        If params.WriteTimingChanges And NotifyIfCurrentHourEdited(params.StartSequenceBase) Then Return True
        Return PrvUpdateHourStartTimes(params, silentMode)
    End Function

    ''' <summary>
    ''' Recalculates start times and lengths from the start position to the end of the base hour,
    ''' saves the changes if requested, and fills in the next time event and the remaining durations
    ''' in params.
    ''' </summary>
    Private Function PrvUpdateHourStartTimes(ByRef params As ILog.UpdateStartTimesStructure, silentMode As Boolean) As Boolean

        Dim debugString As String = $"StationId:{_StationId}.SequenceBase:{params.StartSequenceBase},SequenceIndex:{params.StartSequenceIndex},UseAutoFadeInfo:{params.UseAutoFadeInfo},WriteTimingChanges:{params.WriteTimingChanges}"
        EnterMethod(debugString)

        ' This is reset before any early exit, so a reused params never carries True over from an
        ' earlier call.
        params.RetChangesMade = False
        If params.StartSequenceBase = 0 Then
            ExitMethod("Failed - No SequenceBase Specified")
            Return Nothing
        End If

        '  OK, make the public versions throw the events if they are being masked.
        Dim evArgs As New HourStartTimesUpdatedEventArgs() With {.Params = params, .Handled = False}
        RaiseEvent PreviewHourStartTimesUpdated(Me, evArgs)
        ' A preview handler that sets Handled takes over completely. True is returned with no
        ' timings read or written.
        If evArgs.Handled Then
            ExitMethod("Handled elsewhere")
            Return True
        End If

        '  First, let's get the sequence and length of the base hour.
        Dim baseStartDateTimeUtc As DateTime = LogItemSequence.GetUtcDateTimeFromSequenceBase(params.StartSequenceBase)
        ' This defaults to index 0 of the base hour and is replaced by the hour's section head if
        ' one is read.
        Dim hourStartSequence As New LogItemSequence(params.StartSequenceBase, 0)
        '  Calc start index
        Dim startIndex As Integer = params.StartSequenceIndex
        ' Reading from index 0 makes the overall hour duration cover the whole hour.
        If params.RecalculateEntireHourDuration Then startIndex = 0

        '  Get an ordered dictionary of all the items in the log, starting with startSequenceBase, to the end of the playlist.
        Dim logItemTimings As List(Of LogItemTiming) = ReadItemsTiming(params.StartSequenceBase, startIndex, params.StartSequenceBase, SequenceLastHourIndex(), True)
        ' Nothing means the read failed. An empty list is not a failure and ends up with the
        ' hour-end defaults.
        If logItemTimings Is Nothing Then
            ExitMethod("failed - Couldn't retrieve Log Items from Database")
            Return Nothing
        End If
        params.LogItemTimings = logItemTimings

        Dim nextTimeFound As Boolean = False
        ' The timeline starts from the caller's start time, not from the time derived from the
        ' sequence base.
        Dim rollingStartTimeUtc As DateTime = params.BaseStartDateTimeUtc  '    This keeps track of when the current hour is now ending.
        Dim logItemStartTimeUtc As DateTime = rollingStartTimeUtc  '    This is the start time of the last log item.
        Dim incrementAmount As TimeSpan
        Dim totalItemDurationUntilNextTime As TimeSpan = TimeSpan.Zero  '    This tracks everything that happens between now and next time (or hour end).
        Dim totalItemDurationUntilNextHourStart As TimeSpan = TimeSpan.Zero  '    This tracks everything from here to next calendar event
        Dim totalItemDurationTracking As TimeSpan = TimeSpan.Zero  '    This tracks similar to above, but does NOT stop at next time.
        Dim firstSoftTimeOriginalDurationAfterNext As Boolean = False
        Dim durationToNextHourHit As TimeSpan = TimeSpan.Zero

        ' These are cleared so the returned values describe only this pass.
        params.RetNextTimeEventSequence = Nothing
        params.RetNextTimeItemType = QaeState.NextTimeItemTypeEnum.Unknown
        params.WriteTimingParams = Nothing

        '  Let us test if this is the current hour.
        Dim currentHour As Boolean = False
        Dim lastCurrentItem = False
        ___BRDebug.Append("Checking for Current hour", DebugMode.Flow, DebugIndent.None)
        ' Current-hour handling needs both the QAE state and the on-air control. Otherwise every
        ' hour is treated as not current.
        If _QaeState IsNot Nothing And _OnAirControl IsNot Nothing Then

            '  OK, we are interested in the current hour.
            If _QaeState.CurrentHourDateTimeUtc.Equals(baseStartDateTimeUtc) Then
                ' When the current hour is being run without on-air control, this returns False
                ' and leaves the timings untouched.
                If _OnAirControl.IsController Then
                    '  It is the current hour, and WE are in charge of updating the times.
                    currentHour = True
                    lastCurrentItem = True
                    Dim mainItemEndDateTimeUtc As DateTime = _QaeState.MainItemEndDateTimeUtc
                Else
                    ExitMethod("failed - log is running current hour, but don't have OAC")
                    Return Nothing
                End If

            End If
        End If

        ' Elapsed milliseconds at checkpoints. Each auto-hook adds keys ending in its sequence
        ' reference.
        Dim filteredTimings As New Dictionary(Of String, Double)
        Dim timer As Stopwatch = Stopwatch.StartNew

        '  Update sweeper end items if soft deleted
        '  (may require reloading .Items)
        If StationSettings.Scheduling.SoftDeleteLinksBeforeBreaks OrElse StationSettings.Scheduling.SoftDeleteLinksAfterBreaks Then
            For index As Integer = 0 To logItemTimings.Count - 1
                Dim logItemTiming As LogItemTiming = logItemTimings(index)
                Select Case logItemTiming.ItemType
                    Case MyriadItemTypes.OutCue
                        Dim wasBad As Boolean = False
                        ' This is an equality test, not a flag test. An out cue counts as bad only
                        ' when its status is exactly Bad.
                        wasBad = logItemTiming.ItemStatus = LogItemStatusEnum.Bad
                        If index > 0 Then
                            If StationSettings.Scheduling.SoftDeleteLinksBeforeBreaks Then
                                ' Non-playable items between the out cue and the link are passed
                                ' over.
                                For bckIndex As Integer = index - 1 To 0 Step -1
                                    Dim nextLogItemTiming As LogItemTiming = logItemTimings(bckIndex)
                                    Select Case nextLogItemTiming.ItemType
                                        Case MyriadItemTypes.SectionHead
                                            Exit For
                                        Case Else
                                            If MyriadMediaEngineCore6.MediaEngCoreShared.IsMyriadTypePlayable(nextLogItemTiming.ItemType, True) Then
                                                If nextLogItemTiming.ItemType <> MyriadItemTypes.IntroOutroLink OrElse Not nextLogItemTiming.IsDroppable OrElse (nextLogItemTiming.ItemStatus And LogItemStatusEnum.Good) = 0 Then
                                                    Exit For
                                                End If
                                                If wasBad Then
                                                    '  This out cue is bad - Set item to soft-deleted then exit
                                                    If (nextLogItemTiming.ItemStatus And LogItemStatusEnum.SoftDeleted) <> 0 Then Exit For
                                                    nextLogItemTiming.ItemStatus = nextLogItemTiming.ItemStatus Or LogItemStatusEnum.SoftDeleted
                                                    nextLogItemTiming.SaveStatus = LogItemTiming.SaveStatusEnum.SaveNeeded
                                                    params.RetChangesMade = True
                                                    Exit For
                                                Else
                                                    '  This out cue is Good - Undelete a previously deleted intro/outro to exit
                                                    If (nextLogItemTiming.ItemStatus And LogItemStatusEnum.SoftDeleted) = 0 Then Exit For
                                                    nextLogItemTiming.ItemStatus = nextLogItemTiming.ItemStatus And Not LogItemStatusEnum.SoftDeleted
                                                    nextLogItemTiming.SaveStatus = LogItemTiming.SaveStatusEnum.SaveNeeded
                                                    params.RetChangesMade = True
                                                    Exit For
                                                End If
                                            End If
                                    End Select
                                Next
                            End If
                        End If
                        If StationSettings.Scheduling.SoftDeleteLinksAfterBreaks Then
                            For fwdIndex As Integer = index + 1 To logItemTimings.Count - 1
                                Dim nextLogItemTiming As LogItemTiming = logItemTimings(fwdIndex)
                                Select Case nextLogItemTiming.ItemType
                                    Case MyriadItemTypes.SectionHead
                                        Exit For
                                    Case Else
                                        If MyriadMediaEngineCore6.MediaEngCoreShared.IsMyriadTypePlayable(nextLogItemTiming.ItemType, True) Then
                                            If nextLogItemTiming.ItemType <> MyriadItemTypes.IntroOutroLink OrElse Not nextLogItemTiming.IsDroppable OrElse (nextLogItemTiming.ItemStatus And LogItemStatusEnum.Good) = 0 Then
                                                Exit For
                                            End If
                                            If wasBad Then
                                                '  This out cue is bad - Set item to soft-deleted then exit
                                                If (nextLogItemTiming.ItemStatus And LogItemStatusEnum.SoftDeleted) <> 0 Then Exit For
                                                nextLogItemTiming.ItemStatus = nextLogItemTiming.ItemStatus Or LogItemStatusEnum.SoftDeleted
                                                nextLogItemTiming.SaveStatus = LogItemTiming.SaveStatusEnum.SaveNeeded
                                                params.RetChangesMade = True
                                                Exit For
                                            Else
                                                '  This out cue is Good - Undelete a previously deleted intro/outro to exit
                                                If (nextLogItemTiming.ItemStatus And LogItemStatusEnum.SoftDeleted) = 0 Then Exit For
                                                nextLogItemTiming.ItemStatus = nextLogItemTiming.ItemStatus And Not LogItemStatusEnum.SoftDeleted
                                                nextLogItemTiming.SaveStatus = LogItemTiming.SaveStatusEnum.SaveNeeded
                                                params.RetChangesMade = True
                                                Exit For
                                            End If
                                        End If
                                End Select
                            Next
                        End If
                End Select
            Next
        End If

        filteredTimings("start") = timer.ElapsedMilliseconds
        '  Iterate through items
        ___BRDebug.Append("Iterate through Log", DebugMode.Flow, DebugIndent.None)
        '  Initializations
        Dim itemIndex As Integer
        Dim itemTiming As LogItemTiming
        Dim relativeExtroLength As TimeSpan
        Dim mainTrackLength As TimeSpan
        Dim sweeperOffset As TimeSpan
        Dim status As LogItemStatusEnum
        Dim sweeperLogItemTiming As LogItemTiming = Nothing
        Dim sweeperStartTimeUtc As DateTime
        Dim itemImpactsNextTime As Boolean
        Dim itemWillPlay As Boolean
        ' itemIndex is declared outside the loop because it is advanced at the sweeper look-ahead and
        ' read after the loop.
        For itemIndex = 0 To logItemTimings.Count - 1
            itemTiming = logItemTimings(itemIndex)
            '  Initializations for each item
            relativeExtroLength = TimeSpan.Zero
            mainTrackLength = itemTiming.ActualLength
            sweeperOffset = TimeSpan.Zero
            status = itemTiming.ItemStatus
            sweeperLogItemTiming = Nothing
            sweeperStartTimeUtc = rollingStartTimeUtc
            logItemStartTimeUtc = rollingStartTimeUtc
            itemImpactsNextTime = True

            '  Pre-hook-check - Is this item skipped in this method?
            If itemTiming.ItemType = MyriadItemTypes.SectionHead Then

                '  Section Heads do not trigger hook reads
                itemImpactsNextTime = True
                ' The base hour's section head becomes the hour start sequence written with the
                ' overall duration.
                If itemTiming.ItemSequence.SequenceBase = params.StartSequenceBase Then
                    '  grab first hour start if this is the first hour
                    hourStartSequence = itemTiming.ItemSequence
                End If

            Else

                '  Pre-hook-check
                If (itemTiming.ItemStatus And LogItemStatusEnum.Bad) <> 0 Then
                    itemImpactsNextTime = False
                End If
                If (itemTiming.ItemStatus And LogItemStatusEnum.SoftDeleted) <> 0 Then
                    itemImpactsNextTime = False
                End If
                If (itemTiming.ItemStatus And LogItemStatusEnum.Dropped) <> 0 And params.UseAutoFadeInfo Then
                    itemImpactsNextTime = False
                End If
                If itemTiming.MediaItemTiming IsNot Nothing Then
                    '  Check for Item Scheduling
                    If Not itemTiming.MediaItemTiming.IsValidForDateTime(logItemStartTimeUtc) Then
                        itemImpactsNextTime = False
                    Else
                        '  Ignoring an item with Start/End Hour restrictions
                        If StationSettings.Qae.SkipHourRestrictedItems AndAlso itemTiming.MediaItemTiming.ItemScheduling IsNot Nothing AndAlso
                                itemTiming.MediaItemTiming.ItemScheduling.IsHourRestricted(logItemStartTimeUtc) Then
                            itemImpactsNextTime = False
                        End If
                    End If
                End If

                '  If the Item has already played, it'll have a PlayedLength, and therefore impacts an up coming post.
                If itemImpactsNextTime AndAlso itemTiming.HasPlayed Then
                    '  OK, This item has already played, or started playing, so does not impact the Next Post.
                    itemImpactsNextTime = False
                    logItemStartTimeUtc = itemTiming.EstimatedStartDateTimeUtc
                    rollingStartTimeUtc = logItemStartTimeUtc   '    This keeps track of when the current hour is now ending.
                    relativeExtroLength = itemTiming.PlayedLength
                    mainTrackLength = relativeExtroLength
                End If
            End If

            '  Do the work if this Impacts Next Post, and is in the primary playlist......
            If itemImpactsNextTime Then
                '  Do the work......
                '  Get Length tweaked.
                If itemTiming.SpecificLength IsNot Nothing Then
                    '  Check for a cut length, set from last play on a continium length track.
                    '  This timer represents the log item length
                    mainTrackLength = CType(itemTiming.SpecificLength, TimeSpan)
                ElseIf itemTiming.MediaItemTiming IsNot Nothing Then
                    '  Get Length from Embedded info.
                    mainTrackLength = itemTiming.MediaItemTiming.GetMainLength()
                End If

                Select Case itemTiming.ItemType
                    Case MyriadItemTypes.SectionHead
                        '  End of primary playlist reached here
                        mainTrackLength = TimeSpan.Zero
                        ' A section head after the start position is the next hour boundary, so it
                        ' is reported as HourEnd and the scan stops there. The hour's own section
                        ' head, at or before the start, is passed over.
                        If itemTiming.ItemSequence.IsAfter(params.StartSequenceBase, params.StartSequenceIndex) Then
                            If nextTimeFound = False Then
                                params.RetNextTimeEventSequence = itemTiming.ItemSequence
                                params.RetNextTimeEventDateTimeUtc = itemTiming.SequenceBaseDateTimeUtc
                                params.RetNextTimeItemType = QaeState.NextTimeItemTypeEnum.HourEnd
                                nextTimeFound = True
                            End If
                            Exit For
                        End If
                        Exit Select
                    Case MyriadItemTypes.AbsoluteTime
                        '  Special log item for time
                        mainTrackLength = TimeSpan.Zero
                        ' Only the first time marker after the start position becomes the next
                        ' time event. Scanning continues so that durations to the hour end are
                        ' still summed.
                        If itemTiming.ItemSequence.IsAfter(params.StartSequenceBase, params.StartSequenceIndex) Then
                            If nextTimeFound = False Then
                                params.RetNextTimeEventSequence = itemTiming.ItemSequence
                                params.RetNextTimeItemType = QaeState.NextTimeItemTypeEnum.AbsoluteTime
                                params.RetNextTimeEventDateTimeUtc = itemTiming.ReferenceDateTimeUtc
                                nextTimeFound = True
                            End If
                        End If
                        Exit Select
                    Case MyriadItemTypes.RelativeTime
                        '  Special log item for time
                        mainTrackLength = TimeSpan.Zero
                        If itemTiming.ItemSequence.IsAfter(params.StartSequenceBase, params.StartSequenceIndex) Then
                            If nextTimeFound = False Then
                                params.RetNextTimeEventSequence = itemTiming.ItemSequence
                                params.RetNextTimeItemType = QaeState.NextTimeItemTypeEnum.SoftTime
                                ' FirstInformation is read as the number of seconds the soft time
                                ' may be hit early. For example, 30 gives 00:00:30.
                                params.RetNextTimeEarlyDuration = TimeSpan.FromSeconds(CDbl(itemTiming.FirstInformation))
                                params.RetNextTimeEventDateTimeUtc = itemTiming.ReferenceDateTimeUtc
                                nextTimeFound = True
                            End If
                        End If
                        Exit Select
                    Case MyriadItemTypes.CustomCommand
                        sweeperOffset = TimeSpan.Zero
                        Exit Select
                    Case MyriadItemTypes.HourTime
                        mainTrackLength = TimeSpan.Zero
                        Exit Select
                    Case MyriadItemTypes.Silence
                        relativeExtroLength = itemTiming.ReferenceLength
                        mainTrackLength = relativeExtroLength
                        Exit Select
                    Case MyriadItemTypes.Track, MyriadItemTypes.IntroOutroLink, MyriadItemTypes.OutCue,
                                MyriadItemTypes.Bumper, MyriadItemTypes.PreRoll, MyriadItemTypes.VoiceTrack, MyriadItemTypes.CountIn,
                                MyriadItemTypes.ArtistLink, MyriadItemTypes.SectionLink
                        '  Determine if Extro changes are enabled
                        Dim applyExtroChanges As Boolean = True
                        ' And binds tighter than AndAlso here. In the current hour, once the main
                        ' item has been passed, a count-in or voice track whose status is not
                        ' exactly Good takes no time.
                        If itemTiming.ItemType = MyriadItemTypes.CountIn OrElse itemTiming.ItemType = MyriadItemTypes.VoiceTrack Then
                            If currentHour And Not lastCurrentItem AndAlso itemTiming.ItemStatus <> LogItemStatusEnum.Good Then
                                relativeExtroLength = TimeSpan.Zero
                                mainTrackLength = TimeSpan.Zero
                                applyExtroChanges = False
                            End If
                            If applyExtroChanges Then
                                ' Without WaitUntilComplete, count-ins and voice tracks take no
                                ' time.
                                If Not StationSettings.Split.WaitUntilComplete Then
                                    relativeExtroLength = TimeSpan.Zero
                                    mainTrackLength = TimeSpan.Zero
                                    applyExtroChanges = False
                                End If
                                ' This replaces any existing media timing, even when extro changes
                                ' were just disabled. MediaEnd equal to ExtroStart gives a zero
                                ' sweeper offset in the standard calculation.
                                itemTiming.MediaItemTiming = New LogItemTiming.MediaItemTimingClass() With {
                                        .ContentType = MediaContentTypesEnum.VoiceTrack,
                                        .MediaEnd = itemTiming.ActualLength,
                                        .ExtroStart = itemTiming.ActualLength
                                    }
                            End If
                        End If

                        ' Items without media timing or without a length get no extro here, so
                        ' they add nothing to the rolling time.
                        If applyExtroChanges AndAlso itemTiming.MediaItemTiming IsNot Nothing AndAlso itemTiming.MediaItemTiming.HasLength Then

                            '  Do custom cases first
                            Dim extroLengthSet As Boolean = False
                            Dim retSweeperInfo As GetSweeperImpactResult

                            '  We are in abbreviated impact mode.....
                            If itemTiming.ChainType = LogItemChainTypeEnum.Sweep AndAlso itemTiming.StartOffset IsNot Nothing Then
                                '  OK.  We have Custom extro settings......

                                extroLengthSet = True

                                ' Set Relative Extro length
                                If itemTiming.StartOffset > TimeSpan.Zero Then
                                    '  Item is going to end after the following sweeper begins.
                                    logItemStartTimeUtc = rollingStartTimeUtc + If(itemTiming.StartOffset Is Nothing, TimeSpan.Zero, CType(itemTiming.StartOffset, TimeSpan))
                                    relativeExtroLength = TimeSpan.Zero
                                Else
                                    '  Item stops before the following sweeper begins.
                                    logItemStartTimeUtc = rollingStartTimeUtc
                                    relativeExtroLength = itemTiming.GetEffectiveRelativeExtro(True)
                                End If

                            ElseIf itemTiming.ChainType = LogItemChainTypeEnum.Sweep Then
                                '  OK.  We have an End of Hour sweeper, but need to check for abbreviate mode.

                                If StationSettings.Qae.SweeperPosition <> StationSettings.SweeperPositionEnum.Dry Then
                                    '  Loop forward to the end of the hour
                                    Dim lookAheadIndex As Integer = itemIndex + 1
                                    Dim foundSweeper As Boolean = False
                                    Dim followingItemTiming As LogItemTiming = Nothing
                                    ' Look ahead from the sweep-chained item. Items whose status
                                    ' is not exactly Good, album spots, and intro/outro links
                                    ' without media timing are passed over. The first other item
                                    ' decides the result.
                                    While lookAheadIndex < logItemTimings.Count

                                        '  Get the Item Status.
                                        followingItemTiming = logItemTimings(lookAheadIndex)
                                        ' A Nothing entry ends the look-ahead with no sweeper
                                        ' found.
                                        If followingItemTiming Is Nothing Then
                                            Exit While
                                        End If

                                        '  Check the Item status
                                        If followingItemTiming.ItemStatus = LogItemStatusEnum.Good AndAlso followingItemTiming.ItemType <> MyriadItemTypes.AlbumSpot Then
                                            If followingItemTiming.ItemType <> MyriadItemTypes.IntroOutroLink OrElse followingItemTiming.MediaItemTiming IsNot Nothing Then
                                                ' The deciding item must be sweepable over, have
                                                ' media timing, not be sweep-chained itself, have a
                                                ' length and have a positive intro end. Otherwise no
                                                ' sweeper is applied and the default extro
                                                ' calculation below is used.
                                                If Not (MyriadMediaEngineCore6.MediaEngCoreShared.IsMyriadTypeSweepableOver(followingItemTiming.ItemType, True) And followingItemTiming.MediaItemTiming IsNot Nothing And followingItemTiming.ChainType <> LogItemChainTypeEnum.Sweep) OrElse
                                                        Not followingItemTiming.MediaItemTiming.HasLength OrElse Not followingItemTiming.MediaItemTiming.IntroEnd > TimeSpan.Zero Then
                                                    Exit While
                                                End If
                                                foundSweeper = True
                                                Exit While
                                            End If
                                        End If

                                        lookAheadIndex += 1
                                    End While

                                    ' The two references swap here: sweeperLogItemTiming becomes
                                    ' the sweep-chained item, which starts at the rolling time.
                                    ' itemTiming becomes the following item, which is
                                    ' processed for the rest of this pass, and its start is pushed
                                    ' back by the sweeper impact.
                                    If foundSweeper Then
                                        sweeperStartTimeUtc = rollingStartTimeUtc
                                        sweeperLogItemTiming = itemTiming       '  This is the main log item, not the following sweeper
                                        itemTiming = followingItemTiming                          '  This is the following sweeper
                                        status = itemTiming.ItemStatus
                                        mainTrackLength = itemTiming.MediaItemTiming.GetMainLength()
                                        relativeExtroLength = TimeSpan.Zero

                                        '  OK, Maintain current index to the End of Hour sweeper is dealt with correctly.
                                        itemIndex = lookAheadIndex

                                        retSweeperInfo = GetSweeperImpact(sweeperOffset, itemTiming.MediaItemTiming, sweeperLogItemTiming.MediaItemTiming)
                                        If retSweeperInfo IsNot Nothing Then
                                            incrementAmount = retSweeperInfo.SweeperImpact
                                        Else
                                            incrementAmount = TimeSpan.Zero
                                        End If

                                        If itemTiming.ItemSequence.IsAfter(params.StartSequenceBase, params.StartSequenceIndex) Then
                                            '  This is a following sweeper, but is also later than the Next Post.
                                            '  Increment the rolling start time by longest impact of this impacting sweeper only....
                                            logItemStartTimeUtc = rollingStartTimeUtc + incrementAmount
                                            rollingStartTimeUtc = logItemStartTimeUtc
                                            If Not nextTimeFound Then
                                                ___BRDebug.Append($"incrementing totalItemDurationUntilNextTime ({totalItemDurationUntilNextTime}) by sweeperOffset {incrementAmount}", DebugMode.FlowDetail, DebugIndent.None)
                                                totalItemDurationUntilNextTime += incrementAmount
                                            End If
                                            totalItemDurationUntilNextHourStart += incrementAmount
                                        End If

                                        ' Increment the tracking variable
                                        totalItemDurationTracking += incrementAmount
                                    End If
                                End If
                            End If

                            ' The auto-fade path needs UseAutoFadeInfo, media engine settings and
                            ' an item with auto trim fade. The sweeper offset then becomes the
                            ' player fade post duration.
                            If Not extroLengthSet Then

                                '  The default calculation code.
                                If params.UseAutoFadeInfo And _MyriadDatabase.MediaEngineSettings IsNot Nothing Then
                                    If itemTiming.HasAutoTrimFade Then
                                        relativeExtroLength += itemTiming.GetEffectiveRelativeExtro(True)
                                        sweeperOffset = _MyriadDatabase.DatabaseSettings.PlayerVolumes.GetFadePostDuration(StationSettings.Qae.PlayerFadeDuration)
                                        extroLengthSet = True
                                    End If
                                End If
                            End If

                            If Not extroLengthSet Then
                                '  Standard Extro Calc.....
                                relativeExtroLength += itemTiming.GetEffectiveRelativeExtro(True)
                                ' Example: a media end of 3:30 and an extro start of 3:20 give a
                                ' 10 second sweeper offset.
                                sweeperOffset = itemTiming.MediaItemTiming.MediaEnd - itemTiming.MediaItemTiming.ExtroStart
                            End If
                        End If

                    Case MyriadItemTypes.Autohook
                        Dim item As LogItemTiming = itemTiming
                        Dim autoHookFormat As AutoHookParams = StationSettings.AutoHooks.Defaults
                        If item.FirstInformationString > "" Then
                            ' JSON that cannot be parsed, or that yields Nothing, leaves the
                            ' station's default auto-hook settings in use.
                            Try
                                Dim testJson As AutoHookParams = JsonConvert.DeserializeObject(Of AutoHookParams)(item.FirstInformationString)
                                If testJson IsNot Nothing Then autoHookFormat = testJson
                            Catch ex As Exception
                            End Try
                        End If
                        If autoHookFormat IsNot Nothing Then
                            '  No specific hook, so resolve the auto hook.
                            Dim testList As MediaList = Nothing
                            ' Live mode builds the hook list from the item's stored JSON. Media
                            ' that cannot be read is skipped. If parsing fails, testList stays
                            ' Nothing and the item keeps the lengths set above, with no extro.
                            If autoHookFormat.LiveMode AndAlso item.Settings > "" Then
                                '  Deserialize AutoHook Live list.
                                Try
                                    Dim testListItems As List(Of AutoHookListItem) = JsonConvert.DeserializeObject(Of List(Of AutoHookListItem))(itemTiming.Settings)
                                    If HasItems(testListItems) Then
                                        testList = New MediaList
                                        For Each testListItem As AutoHookListItem In testListItems
                                            Dim listItemMedia As MyriadMediaEngineCore6.MediaItem = _MyriadDatabase.Media.ReadItem(testListItem.MediaId, True)
                                            If listItemMedia IsNot Nothing Then
                                                Dim testListItemSection As MyriadMediaEngineCore6.MediaTiming = Nothing
                                                ' A section start or end in seconds trims the
                                                ' media's hook to that range.
                                                If testListItem.SectionStartSeconds > 0 OrElse testListItem.SectionEndSeconds > 0 Then
                                                    testListItemSection = New MyriadMediaEngineCore6.MediaTiming(TimeSpan.FromSeconds(testListItem.SectionStartSeconds), TimeSpan.FromSeconds(testListItem.SectionEndSeconds))
                                                    listItemMedia.Hook.SetStartAndEnd(testListItemSection)
                                                End If
                                                Dim newTestListItem As New MyriadMediaEngineCore6.MediaListItem(testListItem.ListItemType, listItemMedia, testListItemSection) With {
                                                    .VolumeChanges = testListItem.VolumeChanges
                                                }

                                                testList.AddItem(newTestListItem)
                                            End If
                                        Next
                                    End If
                                Catch ex As Exception
                                End Try
                            Else
                                '  Pre hook call logging for performance monitoring.
                                filteredTimings("PreHookRead" & itemTiming.ItemSequence.Reference) = timer.ElapsedMilliseconds

                                '  Use all info from the log to build the hook list.
                                Dim hookItems As MediaList = ReadItemsWithHooks(itemTiming.ItemSequence.SequenceBase, itemTiming.ItemSequence.SequenceIndex, autoHookFormat.StopAtNextHook, CType(autoHookFormat.NumberHours, Integer), silentMode)

                                '  Post hook call logging for performance monitoring.
                                filteredTimings("PostHookRead" & itemTiming.ItemSequence.Reference) = timer.ElapsedMilliseconds

                                ' With no hook items, the alternate media item supplies the
                                ' timing. If it cannot be set, any existing media timing is kept.
                                ' The effective extro then becomes both the length and the
                                ' advance.
                                If hookItems Is Nothing Then
                                    Dim newMediaItemTiming = New LogItemTiming.MediaItemTimingClass()
                                    If newMediaItemTiming.SetFromMediaItem(_MyriadDatabase.Media.ReadItem(autoHookFormat.AlternateMediaId, True), Nothing) Then
                                        itemTiming.MediaItemTiming = newMediaItemTiming
                                    End If
                                    If itemTiming.MediaItemTiming IsNot Nothing Then
                                        relativeExtroLength = itemTiming.GetEffectiveRelativeExtro(True)
                                        mainTrackLength = relativeExtroLength
                                    Else
                                        relativeExtroLength = TimeSpan.Zero
                                        mainTrackLength = relativeExtroLength
                                    End If
                                Else
                                    ' The list is built for the item's stored estimated start, not
                                    ' the start being computed in this pass.
                                    testList = _MyriadDatabase.Media.CreateAutoHookList(hookItems, autoHookFormat, StationId, AttributesStationId, itemTiming.ItemSequence.SequenceBase, itemTiming.EstimatedStartDateTimeUtc, silentMode)
                                End If
                            End If
                            If testList IsNot Nothing Then
                                Dim newMediaItemTiming = New LogItemTiming.MediaItemTimingClass()
                                ' The list's summary media item defines the hook's timing. Its
                                ' full effective extro is used as both the length and the advance.
                                If newMediaItemTiming.SetFromMediaItem(testList.SummaryMediaItem(), AttributesStationId) Then
                                    itemTiming.MediaItemTiming = newMediaItemTiming
                                End If
                                relativeExtroLength = itemTiming.GetEffectiveRelativeExtro(True)
                                mainTrackLength = relativeExtroLength
                            End If
                        End If
                        item = Nothing
                    Case Else
                        sweeperOffset = TimeSpan.Zero
                End Select


                '  Start section only applies if is in primary playlist, after the start, but there was no change during started items.
                '  Write the new start time in the database if it changed, and has not gone to air yet., and is not hour rolling over hour.
                itemWillPlay = True
                ' Items up to and including the main item keep their stored start times
                ' (itemWillPlay is False). Their length and status are still compared and saved.
                ' The flag clears at the first item after MainItemSequence.
                If lastCurrentItem Then
                    '  This is the current hour, and we are the controllers.
                    Dim isBeyondLastCurrentItem = False
                    If _QaeState IsNot Nothing Then
                        If itemTiming.ItemSequence.IsAfter(_QaeState.MainItemSequence) Then
                            isBeyondLastCurrentItem = True
                        End If
                    End If
                    If isBeyondLastCurrentItem Then
                        lastCurrentItem = False
                    Else
                        '  We have not yet reached the last current item
                        itemWillPlay = False    '  Is an item in the primary playlist which will not play
                    End If
                End If
                ' Only items after the start position can be saved or advance the rolling time
                ' here. Items at or before it move the timeline only through the played-item path
                ' and the main-item reset.
                If itemTiming.ItemSequence.IsAfter(params.StartSequenceBase, params.StartSequenceIndex) Then
                    ' A change in start time, length or status marks the item for saving and
                    ' reports changes made.
                    If Not itemTiming.EstimatedStartDateTimeUtc.Equals(logItemStartTimeUtc) Or itemTiming.ActualLength <> mainTrackLength Or itemTiming.ItemStatus <> status Then
                        itemTiming.SaveStatus = LogItemTiming.SaveStatusEnum.SaveNeeded
                        ' An item that will not play keeps its stored start time but still takes
                        ' the new length and status.
                        If itemWillPlay Then itemTiming.EstimatedStartDateTimeUtc = logItemStartTimeUtc
                        itemTiming.ItemStatus = status
                        itemTiming.ActualLength = mainTrackLength
                        params.RetChangesMade = True
                    End If

                    '  Update the sweeper time too, if applicable.
                    If sweeperLogItemTiming IsNot Nothing AndAlso Not sweeperLogItemTiming.EstimatedStartDateTimeUtc.Equals(sweeperStartTimeUtc) Then
                        sweeperLogItemTiming.SaveStatus = LogItemTiming.SaveStatusEnum.SaveNeeded
                        ' The sweep item's start is written only when it will play and lies after
                        ' the start position. Its length is always refreshed from its media
                        ' timing.
                        If itemWillPlay And sweeperLogItemTiming.ItemSequence.IsAfter(params.StartSequenceBase, params.StartSequenceIndex) Then sweeperLogItemTiming.EstimatedStartDateTimeUtc = sweeperStartTimeUtc
                        If sweeperLogItemTiming.MediaItemTiming IsNot Nothing Then sweeperLogItemTiming.ActualLength = sweeperLogItemTiming.MediaItemTiming.GetMainLength()
                        ___BRDebug.Append($"Updating Sweeper Log Item {params.ToString()} start to {sweeperLogItemTiming.EstimatedStartDateTimeUtc.ToLocalTime.ToString()}", DebugMode.FlowDetail, DebugIndent.None)
                        params.RetChangesMade = True
                    End If

                    ' The rolling time advances by relativeExtroLength, the time until the next
                    ' item starts, not by the item's full length.
                    rollingStartTimeUtc += relativeExtroLength

                    ' Time markers pin the rolling time to their reference time whatever the items
                    ' before them summed to. Items after a 10:30 marker start at 10:30 even if
                    ' earlier items ran over or short.
                    If itemTiming.ItemType = MyriadItemTypes.AbsoluteTime Then
                        rollingStartTimeUtc = itemTiming.ReferenceDateTimeUtc
                    ElseIf itemTiming.ItemType = MyriadItemTypes.HourTime Then
                        rollingStartTimeUtc = itemTiming.ReferenceDateTimeUtc
                    End If


                End If

                '  Track the total length of time added up to the next current time posting.
                totalItemDurationTracking += relativeExtroLength

                '  OK, we have the start time of the next post, so check if we are after that, otherwise this won't work.
                '  The rollingStartTimeUTc needs to be accumulated after the next post set to correctly track next posting..
                If itemTiming.ItemSequence.IsAfter(params.StartSequenceBase, params.StartSequenceIndex) Then
                    '  OK, we have the start time of the next post.
                    If Not nextTimeFound Then
                        ___BRDebug.Append($"incrementing totalItemDurationUntilNextTime ({totalItemDurationUntilNextTime}) by impactLength {relativeExtroLength}", DebugMode.FlowDetail, DebugIndent.None)
                        totalItemDurationUntilNextTime += relativeExtroLength
                    End If
                    totalItemDurationUntilNextHourStart += relativeExtroLength
                End If

                '  When searching for the FIRST soft time following the impact of this post, still track the length of the item.
                If itemTiming.ItemSequence.IsAtLeast(params.StartSequenceBase, params.StartSequenceIndex) And Not firstSoftTimeOriginalDurationAfterNext Then
                    If itemTiming.ItemSequence.IsAfter(params.StartSequenceBase, params.StartSequenceIndex) Then
                        durationToNextHourHit += relativeExtroLength
                    End If
                    If itemTiming.ChainType = LogItemChainTypeEnum.Break Then
                        firstSoftTimeOriginalDurationAfterNext = True
                    End If
                End If

            Else

                '  OK, this Doesn't Impact Next Time
                ___BRDebug.Append($"DoWork=false, updating rollingStartTimeUtc ({rollingStartTimeUtc}) by impactLength {relativeExtroLength}", DebugMode.FlowDetail, DebugIndent.None)
                rollingStartTimeUtc += relativeExtroLength
            End If

            '  Do anything with a nasty if the last current item, reset the rolling start time to the main playlist.
            If _QaeState IsNot Nothing Then
                If itemTiming.ItemSequence.Reference = _QaeState.MainItemSequence.Reference Then ' NOTE: should only really get this far once
                    ___BRDebug.Append($"Force changing rollingStartTimeUtc from {rollingStartTimeUtc} back to current item end time {_QaeState.MainItemEndDateTimeUtc}.", DebugMode.FlowDetail, DebugIndent.None)
                    rollingStartTimeUtc = _QaeState.MainItemEndDateTimeUtc
                End If
            End If
        Next

        '  OK, we have started all the code to write all the changes of original times to the log.
        filteredTimings("preWrite") = timer.ElapsedMilliseconds

        '  Write changes to database
        Dim writeTimingChangesParams As New ILog.WriteLogItemTimingChangesStruct With {
                .Items = logItemTimings,
                .HourBaseStartDateTime = baseStartDateTimeUtc,
                .HourStartSequence = hourStartSequence,
                .OverallHourDuration = totalItemDurationTracking,
                .WriteOverallHourDuration = (params.StartSequenceIndex = 0) Or params.RecalculateEntireHourDuration
            }
        params.WriteTimingParams = writeTimingChangesParams

        ' Writing the overall duration always counts as a change, so a write happens even when no
        ' item moved.
        If writeTimingChangesParams.WriteOverallHourDuration Then params.RetChangesMade = True

        '  Write the timing changes
        If params.WriteTimingChanges And params.RetChangesMade Then WriteItemTimingChanges(writeTimingChangesParams, silentMode)

        filteredTimings("postWriteMs") = timer.ElapsedMilliseconds

        '  Are we at the end of the playlist?
        If itemIndex >= logItemTimings.Count And Not nextTimeFound Then
            '  Yes, so set next time to the next hour.
            params.RetNextTimeEventDateTimeUtc = baseStartDateTimeUtc.AddHours(1)
            params.RetNextTimeEventSequence = New LogItemSequence(LogItemSequence.GetSequenceBaseFromUtcDateTime(params.RetNextTimeEventDateTimeUtc), 0)
            params.RetNextTimeItemType = QaeState.NextTimeItemTypeEnum.HourEnd
        End If

        '  Set default if soft time was not found.
        If Not firstSoftTimeOriginalDurationAfterNext Then
            durationToNextHourHit = TimeSpan.FromSeconds(-1)
        End If

        params.RetTotalItemDurationUntilNextStop = durationToNextHourHit

        params.RetDurationUntilNextHourStart = totalItemDurationUntilNextHourStart

        params.RetTotalItemDurationUntilNextTime = totalItemDurationUntilNextTime

        ' Handled is set before the final event so listeners can tell the recalculation completed
        ' here.
        evArgs.Handled = True
        RaiseEvent HourStartTimesUpdated(Me, evArgs)

        ExitMethod("Finished")
        ' True means the pass ran, and RetChangesMade tells whether anything changed.
        Return True
    End Function

#End Region
    ''' <summary>
    ''' The media of the coming log items that have a hook, from the item after the given one to the
    ''' end of the given number of hours; with stopAtNextHook the list ends at the next auto hook.
    ''' Nothing when no item has a hook.
    ''' </summary>
    Private Function ReadItemsWithHooks(sequenceBase As Integer, sequenceIndex As Integer, stopAtNextHook As Boolean, numberHours As Integer, silentMode As Boolean) As MediaList
        Dim lastHourUtc = LogItemSequence.GetUtcDateTimeFromSequenceBase(sequenceBase).AddHours(Math.Max(numberHours, 1) - 1)
        Dim items = ReadItems(New LogItemSequence(sequenceBase, sequenceIndex + 1), GetSequenceWithLastIndex(lastHourUtc), LogItemAdditionalInfoEnum.MediaItem, "", silentMode)
        If items Is Nothing Then Return Nothing
        Dim hookList As New MediaList
        For Each logItem As LogItem In items
            If stopAtNextHook AndAlso logItem.ItemType = MyriadItemTypes.Autohook Then Exit For
            Dim media = logItem.MediaItem
            If media?.Hook IsNot Nothing AndAlso media.Hook.End > media.Hook.Start Then hookList.AddItem(media, MediaListItem.ListItemTypeEnum.Hook)
        Next
        Return If(hookList.Items.Count > 0, hookList, Nothing)
    End Function

End Class
