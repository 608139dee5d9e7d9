' Decides whether a candidate category item may be placed at a test time under one separation
' rule. It finds the nearest earlier and later plays of the same media, title or album and
' compares their distance with the rule's separation. CheckItemAgainstHistoryAsync first maps the
' rule to a history id, a set of test times and an optional per-type cache. It then fills an
' ItemHistoryStruct from that cache, from plays already in the related scheduling hours, or from
' the database through ReadNearestPlaysAsync when the scheduling hours do not settle both sides.
' AdjustedTimeSeparationSeconds ranks in-memory plays by absolute distance, and the three history
' caches are shared class fields, so a read made for one candidate is reused by later checks of
' the same id near the same time.
Imports System.ComponentModel
Imports System.Runtime.Caching
Imports GaldeLio.Common6
Imports GaldeLio.Common6.UpdateTrace
Imports GaldeLio.MyriadCore6

Namespace Schedule
    Partial Public Class Scheduler
        Implements INotifyPropertyChanged

        ''' <summary>
        ''' Checks one separation rule for a candidate item and returns False when an earlier or
        ''' later play of the same media, title or album falls within the separation. It returns
        ''' True when the rule does not apply or nothing is known. On rejection it may add a
        ''' RejectedItem and set AlreadyHardRejected. It can also update the per-type history cache
        ''' and clamp the rule's NearestPlayCount.
        ''' </summary>
        ''' <summary>
        ''' Seconds between a scheduled play's estimated start and the time being tested, either way round.
        ''' </summary>
        Private Shared Function AdjustedTimeSeparationSeconds(itemPlay As LogItem, testDateTimeUtc As Date) As Double
            ' Taking the absolute value makes earlier and later plays comparable: with a test time
            ' of 10:00, a play at 09:15 gives 2700 seconds and one at 10:30 gives 1800, so the
            ' later play ranks as nearer.
            Return Math.Abs((testDateTimeUtc - itemPlay.EstimatedStartDateTimeUtc).TotalSeconds)
        End Function

        ''' <summary>
        ''' Returns True to allow the item and False to reject it. passNumber is only carried into
        ''' any RejectedItem. schedulePlusMode must be True for album separation and for the
        ''' adjacent-day, weekday, weekend and nearest-play rules; otherwise those rules pass at
        ''' once.
        ''' </summary>
        Private Async Function CheckItemAgainstHistoryAsync(sepRule As Rules.SeparationRule,
                                                      selectedCatItem As CategoryItem,
                                                      itemType As MyriadItemTypes,
                                                      chooseItemParams As ChooseItemsParams,
                                                      rejectedItems As List(Of RejectedItem),
                                                      schedulingTestTimeUtc As Date,
                                                      schedulePlusMode As Boolean,
                                                      passNumber As Integer) As Task(Of Boolean)

            ' Starts as a pass. Every early return below leaves the item allowed, and the value
            ' only becomes False right before a rejection is returned.
            Dim checkPassed As Boolean = True
            Dim separation As TimeSpan = sepRule.Settings.Separation
            Dim baseSeparationSeconds As Double = separation.TotalSeconds
            ' A zero or negative separation disables the rule, which also keeps the halved
            ' tolerance used for the cache age test positive.
            If separation <= TimeSpan.Zero Then
                Return checkPassed
            End If

            ' use selected history item, unless it is a playlist...

            Dim testHistoryPlayItem As SchedulingMediaPacketItemInfo = Nothing
            ' A negative MediaId with packet items means the candidate stands for a packet. Its
            ' next packet item is tested instead, so the history ids come from that item rather
            ' than from the packet itself.
            If selectedCatItem.MediaInfo.MediaId < 0 AndAlso
                        selectedCatItem.MediaPacket?.Items.HasItems = True Then
                Dim index = selectedCatItem.MediaPacket.GetNextPacketItemIndex()
                testHistoryPlayItem = selectedCatItem.MediaPacket.Items(index)
            End If

            ' If() picks the packet item when one was chosen above and otherwise the candidate's
            ' own media info; all three ids below come from the same object.
            Dim testMediaInfo As MediaItemInfo = If(testHistoryPlayItem, selectedCatItem.MediaInfo)

            Dim selectedItemMediaId As Integer = testMediaInfo.MediaId
            Dim selectedItemTitleIdForHistory As Integer = testMediaInfo.ItemTitleId
            Dim selectedItemMediaAlbumIdForHistory As Integer = testMediaInfo.AlbumId

            ' For the plain separation rules both lists hold just the test time. The day-based
            ' rules below clear them and fill in their own previous and next test times, and the
            ' nearest-play rules leave them empty.
            Dim listOfPreviousChecksToRun As List(Of Date) = New List(Of Date) From {schedulingTestTimeUtc}
            Dim listOfNextChecksToRun As List(Of Date) = New List(Of Date) From {schedulingTestTimeUtc}
            ' Stays Nothing unless the rule is link, song, title or album separation, so only
            ' those four rules read or write a shared history cache.
            Dim itemHistoryCache As Dictionary(Of Integer, ItemHistoryStruct) = Nothing

            Dim selectedItemHistoryId As Integer = 0

            ' Picks the history id from the rule's area. An album rule on an item with AlbumId 0
            ' passes at once because there is no album to separate. The rule-number Select below
            ' sets the id again for most rules.
            Select Case Rules.RuleBase.GetRuleArea(sepRule.RuleNumber)
                Case Rules.RuleBase.RuleAreaEnum.LinkRules, Rules.RuleBase.RuleAreaEnum.SongRules
                    selectedItemHistoryId = selectedItemMediaId

                Case Rules.RuleBase.RuleAreaEnum.SongTitleRules
                    selectedItemHistoryId = selectedItemTitleIdForHistory

                Case Rules.RuleBase.RuleAreaEnum.SongAlbumRules
                    selectedItemHistoryId = selectedItemMediaAlbumIdForHistory
                    If selectedItemMediaAlbumIdForHistory = 0 Then
                        Return checkPassed
                    End If
            End Select

            Dim localScheduleDate As Date

            ' Chooses the cache, the history id and the test times for each rule number. It
            ' returns a pass early where the rule does not apply in this mode or on this day.
            Select Case sepRule.RuleNumber
                Case Rules.RuleBase.RuleNumberEnum.LinkSeparation, Rules.RuleBase.RuleNumberEnum.SongSeparation
                    itemHistoryCache = _MediaItemHistoryCache
                    selectedItemHistoryId = selectedItemMediaId

                Case Rules.RuleBase.RuleNumberEnum.SongTitleSeparation
                    itemHistoryCache = _ItemTitleHistoryCache
                    selectedItemHistoryId = selectedItemTitleIdForHistory

                Case Rules.RuleBase.RuleNumberEnum.SongAlbumSeparation
                    If schedulePlusMode = False Then
                        Return checkPassed
                    End If
                    itemHistoryCache = _ItemAlbumHistoryCache
                    selectedItemHistoryId = selectedItemMediaAlbumIdForHistory

                Case Rules.RuleBase.RuleNumberEnum.LinkAdjacentDaySeparation,
                Rules.RuleBase.RuleNumberEnum.SongAdjacentDaySeparation,
                Rules.RuleBase.RuleNumberEnum.SongTitleAdjacentDaySeparation,
                Rules.RuleBase.RuleNumberEnum.SongAlbumAdjacentDaySeparation

                    If schedulePlusMode = False Then
                        Return checkPassed
                    End If

                    itemHistoryCache = Nothing

                    listOfPreviousChecksToRun.Clear()
                    listOfNextChecksToRun.Clear()

                    ' Both ends are raised to at least 1, so the test day itself is never added.
                    ' With StartNumberOfDays 0 and EndNumberOfDays 3, the previous list gets the
                    ' test time minus 1, 2 and 3 days and the next list gets plus 1, 2 and 3 days.
                    ' If the end is below the start, both lists stay empty.
                    Dim minDays As Integer = ModGeneral.Max(sepRule.Settings.StartNumberOfDays, 1)

                    For dayNumber As Integer = minDays To ModGeneral.Max(sepRule.Settings.EndNumberOfDays, 1)
                        listOfPreviousChecksToRun.Add(schedulingTestTimeUtc.AddDays(-1 * dayNumber))
                        listOfNextChecksToRun.Add(schedulingTestTimeUtc.AddDays(dayNumber))
                    Next

                Case Rules.RuleBase.RuleNumberEnum.LinkLastNextWeekdaySeparation,
                Rules.RuleBase.RuleNumberEnum.SongLastNextWeekdaySeparation,
                Rules.RuleBase.RuleNumberEnum.SongTitleLastNextWeekdaySeparation,
                Rules.RuleBase.RuleNumberEnum.SongAlbumLastNextWeekdaySeparation

                    If schedulePlusMode = False Then
                        Return checkPassed
                    End If

                    ' The weekday or weekend decision uses the local date of the test time, while
                    ' the previous and next weekday times are computed from the UTC value.
                    localScheduleDate = schedulingTestTimeUtc.ToLocalTime

                    ' A test time whose local day IsWeekend reports as a weekend passes this
                    ' weekday rule straight away.
                    If localScheduleDate.DayOfWeek.IsWeekend Then
                        Return checkPassed
                    End If

                    itemHistoryCache = Nothing

                    Select Case sepRule.RuleNumber
                        Case Rules.RuleBase.RuleNumberEnum.LinkLastNextWeekdaySeparation, Rules.RuleBase.RuleNumberEnum.SongLastNextWeekdaySeparation
                            selectedItemHistoryId = selectedItemMediaId

                        Case Rules.RuleBase.RuleNumberEnum.SongTitleLastNextWeekdaySeparation
                            selectedItemHistoryId = selectedItemTitleIdForHistory

                        Case Rules.RuleBase.RuleNumberEnum.SongAlbumLastNextWeekdaySeparation
                            selectedItemHistoryId = selectedItemMediaAlbumIdForHistory
                    End Select

                    listOfPreviousChecksToRun.Clear()
                    listOfNextChecksToRun.Clear()

                    ' One previous and one next test time each: the neighbouring weekday before
                    ' and after the test time, as GetPreviousWeekday and GetNextWeekday return
                    ' them.
                    listOfPreviousChecksToRun.Add(schedulingTestTimeUtc.GetPreviousWeekday)
                    listOfNextChecksToRun.Add(schedulingTestTimeUtc.GetNextWeekday)

                Case Rules.RuleBase.RuleNumberEnum.LinkLastNextWeekendSeparation,
                Rules.RuleBase.RuleNumberEnum.SongLastNextWeekendSeparation,
                Rules.RuleBase.RuleNumberEnum.SongTitleLastNextWeekendSeparation,
                Rules.RuleBase.RuleNumberEnum.SongAlbumLastNextWeekendSeparation

                    If schedulePlusMode = False Then
                        Return checkPassed
                    End If

                    localScheduleDate = schedulingTestTimeUtc.ToLocalTime
                    ' The reverse of the weekday rule: a test time on a local weekday passes this
                    ' weekend rule straight away.
                    If localScheduleDate.DayOfWeek.IsWeekend = False Then
                        Return checkPassed
                    End If

                    Select Case sepRule.RuleNumber
                        Case Rules.RuleBase.RuleNumberEnum.LinkLastNextWeekendSeparation, Rules.RuleBase.RuleNumberEnum.SongLastNextWeekendSeparation
                            selectedItemHistoryId = selectedItemMediaId

                        Case Rules.RuleBase.RuleNumberEnum.SongTitleLastNextWeekendSeparation
                            selectedItemHistoryId = selectedItemTitleIdForHistory

                        Case Rules.RuleBase.RuleNumberEnum.SongAlbumLastNextWeekendSeparation
                            selectedItemHistoryId = selectedItemMediaAlbumIdForHistory
                    End Select

                    itemHistoryCache = Nothing

                    listOfPreviousChecksToRun.Clear()
                    listOfNextChecksToRun.Clear()

                    ' One previous and one next test time each: the neighbouring weekend day
                    ' before and after the test time.
                    listOfPreviousChecksToRun.Add(schedulingTestTimeUtc.GetPreviousWeekendDay)
                    listOfNextChecksToRun.Add(schedulingTestTimeUtc.GetNextWeekendDay)

                Case Rules.RuleBase.RuleNumberEnum.LinkNearestPlaySeparation,
                Rules.RuleBase.RuleNumberEnum.SongNearestPlaySeparation,
                Rules.RuleBase.RuleNumberEnum.SongTitleNearestPlaySeparation,
                Rules.RuleBase.RuleNumberEnum.SongAlbumNearestPlaySeparation

                    If schedulePlusMode = False Then
                        Return checkPassed
                    End If
                    itemHistoryCache = Nothing

                    Select Case sepRule.RuleNumber
                        Case Rules.RuleBase.RuleNumberEnum.LinkNearestPlaySeparation, Rules.RuleBase.RuleNumberEnum.SongNearestPlaySeparation
                            selectedItemHistoryId = selectedItemMediaId

                        Case Rules.RuleBase.RuleNumberEnum.SongTitleNearestPlaySeparation
                            selectedItemHistoryId = selectedItemTitleIdForHistory

                        Case Rules.RuleBase.RuleNumberEnum.SongAlbumNearestPlaySeparation
                            selectedItemHistoryId = selectedItemMediaAlbumIdForHistory
                    End Select

                    ' The clamp is written back into the rule's settings, so the rule object keeps
                    ' a count of at least 1 for later checks. The Take calls further down rely on
                    ' this value.
                    sepRule.Settings.NearestPlayCount = ModGeneral.Max(sepRule.Settings.NearestPlayCount, 1)

                    ' Nearest-play rules work from relative play separations rather than fixed
                    ' test times, so both lists are emptied and the fixed-time loops later in the
                    ' method do nothing for them.
                    listOfPreviousChecksToRun.Clear()
                    listOfNextChecksToRun.Clear()

                ' Any other rule number keeps the test time in both lists and has no cache, so its
                ' history is always read fresh.
                Case Else
                    itemHistoryCache = Nothing
            End Select

            Dim relatedSchedulingHoursHandler As ChooseItemsParams = chooseItemParams
            Dim itemHistory As ItemHistoryStruct = Nothing
            Dim historyNeedsReading As Boolean = False

            ' A cache entry is reused only when IsDateNear finds its last check within half the
            ' separation of the test time; with a 4-hour separation, that tolerance is 7200
            ' seconds. A stale entry is reset and history is read again.
            If itemHistoryCache Is Nothing OrElse itemHistoryCache.ContainsKey(selectedItemHistoryId) = False Then
                historyNeedsReading = True
            Else
                itemHistory = itemHistoryCache(selectedItemHistoryId)
                If ModGeneral.IsDateNear(itemHistory.HistoryLastCheckedDateUtc,
                                         schedulingTestTimeUtc, CSng(separation.TotalSeconds / 2)) = False Then
                    historyNeedsReading = True
                    itemHistory = Nothing
                Else
                    ' Marks the reused entry so that the metrics call at the end counts a cache
                    ' hit.
                    itemHistory.HistorySource = HistorySourceEnum.FromCache
                End If
            End If

            If historyNeedsReading = True Then
                ' The first two flags say whether the scheduling hours fully settled the previous
                ' and the next side; if either stays False, the database is read. The third flag
                ' says the scheduling hours produced history worth caching.
                Dim hasHistorySeparationCheckFromSchedulingHours As Boolean = False
                Dim hasNextHistorySeparationCheckFromSchedulingHours As Boolean = False
                Dim hasHistorySeparationFromSchedulingHours As Boolean = False

                ' check schedule data (if any) first

                Dim readNearestParams As New ReadNearestPlaysParams(HistoryTypeEnum.MediaItemHistory,
                                                                   itemType,
                                                                   _ScheduleStorage.MyriadDatabase,
                                                                   relatedSchedulingHoursHandler.StationId,
                                                                   schedulingTestTimeUtc, separation, 1)

                Dim hasSchedulingHoursChecks As Boolean = False
                Dim useNearestPlaysFromDatabase As Boolean = False
                Dim relatedItemFinder As ChooseItemsParams.RelatedItemFinder = Nothing

                Select Case sepRule.RuleNumber
                    Case Rules.RuleBase.RuleNumberEnum.LinkSeparation,
                        Rules.RuleBase.RuleNumberEnum.SongSeparation
                        readNearestParams.HistoryType = HistoryTypeEnum.MediaItemHistory
                        readNearestParams.MediaId = selectedItemHistoryId
                        ' Matches a play in the scheduling hours to the candidate by the same id
                        ' field that the history type uses, and by the same item type.
                        relatedItemFinder = Function(itemPlay) itemPlay.MediaId = selectedItemHistoryId AndAlso itemPlay.ItemType = itemType
                        hasSchedulingHoursChecks = True

                    Case Rules.RuleBase.RuleNumberEnum.SongTitleSeparation
                        readNearestParams.HistoryType = HistoryTypeEnum.ItemTitleHistory
                        readNearestParams.ItemTitleId = selectedItemHistoryId
                        relatedItemFinder = Function(itemPlay) itemPlay.ItemTitleId = selectedItemHistoryId AndAlso itemPlay.ItemType = itemType
                        hasSchedulingHoursChecks = True

                    Case Rules.RuleBase.RuleNumberEnum.SongAlbumSeparation
                        readNearestParams.HistoryType = HistoryTypeEnum.ItemAlbumHistory
                        readNearestParams.ItemAlbumId = selectedItemHistoryId
                        ' A play with no MediaItem is treated as album 0 when compared with the
                        ' album history id.
                        relatedItemFinder = Function(itemPlay) If(itemPlay.MediaItem?.AlbumId, 0) = selectedItemHistoryId AndAlso itemPlay.ItemType = itemType
                        hasSchedulingHoursChecks = True

                    Case Rules.RuleBase.RuleNumberEnum.LinkAdjacentDaySeparation,
                        Rules.RuleBase.RuleNumberEnum.LinkLastNextWeekdaySeparation,
                        Rules.RuleBase.RuleNumberEnum.LinkLastNextWeekendSeparation,
                        Rules.RuleBase.RuleNumberEnum.SongAdjacentDaySeparation,
                        Rules.RuleBase.RuleNumberEnum.SongLastNextWeekdaySeparation,
                        Rules.RuleBase.RuleNumberEnum.SongLastNextWeekendSeparation,
                        Rules.RuleBase.RuleNumberEnum.SongTitleAdjacentDaySeparation,
                        Rules.RuleBase.RuleNumberEnum.SongTitleLastNextWeekdaySeparation,
                        Rules.RuleBase.RuleNumberEnum.SongTitleLastNextWeekendSeparation,
                        Rules.RuleBase.RuleNumberEnum.SongAlbumAdjacentDaySeparation,
                        Rules.RuleBase.RuleNumberEnum.SongAlbumLastNextWeekdaySeparation,
                        Rules.RuleBase.RuleNumberEnum.SongAlbumLastNextWeekendSeparation

                        Select Case sepRule.RuleNumber
                            Case Rules.RuleBase.RuleNumberEnum.SongTitleAdjacentDaySeparation,
                                Rules.RuleBase.RuleNumberEnum.SongTitleLastNextWeekdaySeparation,
                                Rules.RuleBase.RuleNumberEnum.SongTitleLastNextWeekendSeparation
                                readNearestParams.HistoryType = HistoryTypeEnum.ItemTitleAdjacentDayHistory
                                readNearestParams.ItemTitleId = selectedItemHistoryId
                                relatedItemFinder = Function(itemPlay) itemPlay.ItemTitleId = selectedItemHistoryId AndAlso itemPlay.ItemType = itemType

                            Case Rules.RuleBase.RuleNumberEnum.SongAlbumAdjacentDaySeparation,
                                Rules.RuleBase.RuleNumberEnum.SongAlbumLastNextWeekdaySeparation,
                                Rules.RuleBase.RuleNumberEnum.SongAlbumLastNextWeekendSeparation
                                readNearestParams.HistoryType = HistoryTypeEnum.ItemAlbumAdjacentDayHistory
                                readNearestParams.ItemAlbumId = selectedItemHistoryId
                                relatedItemFinder = Function(itemPlay) If(itemPlay.MediaItem?.AlbumId, 0) = selectedItemHistoryId AndAlso itemPlay.ItemType = itemType

                            Case Rules.RuleBase.RuleNumberEnum.LinkAdjacentDaySeparation,
                                Rules.RuleBase.RuleNumberEnum.LinkLastNextWeekdaySeparation,
                                Rules.RuleBase.RuleNumberEnum.LinkLastNextWeekendSeparation,
                                Rules.RuleBase.RuleNumberEnum.SongAdjacentDaySeparation,
                                Rules.RuleBase.RuleNumberEnum.SongLastNextWeekdaySeparation,
                                Rules.RuleBase.RuleNumberEnum.SongLastNextWeekendSeparation
                                readNearestParams.HistoryType = HistoryTypeEnum.MediaItemAdjacentDayHistory
                                readNearestParams.MediaId = selectedItemHistoryId
                                relatedItemFinder = Function(itemPlay) itemPlay.MediaId = selectedItemHistoryId AndAlso itemPlay.ItemType = itemType
                        End Select

                        ' The database reader receives every previous and next test time, so one
                        ' read covers all adjacent days or the neighbouring weekday or weekend
                        ' day.
                        readNearestParams.AdditionalTestDateTimesUtc = New List(Of Date)
                        readNearestParams.AdditionalTestDateTimesUtc.AddRange(listOfPreviousChecksToRun)
                        readNearestParams.AdditionalTestDateTimesUtc.AddRange(listOfNextChecksToRun)

                        itemHistory = Nothing

                    Case Rules.RuleBase.RuleNumberEnum.LinkNearestPlaySeparation,
                        Rules.RuleBase.RuleNumberEnum.SongNearestPlaySeparation,
                        Rules.RuleBase.RuleNumberEnum.SongTitleNearestPlaySeparation,
                        Rules.RuleBase.RuleNumberEnum.SongAlbumNearestPlaySeparation

                        Select Case sepRule.RuleNumber
                            Case Rules.RuleBase.RuleNumberEnum.LinkNearestPlaySeparation, Rules.RuleBase.RuleNumberEnum.SongNearestPlaySeparation
                                readNearestParams.HistoryType = HistoryTypeEnum.MediaItemNearestPlayHistory
                                readNearestParams.MediaId = selectedItemHistoryId
                                relatedItemFinder = Function(itemPlay) itemPlay.MediaId = selectedItemHistoryId AndAlso itemPlay.ItemType = itemType

                            Case Rules.RuleBase.RuleNumberEnum.SongTitleNearestPlaySeparation
                                readNearestParams.HistoryType = HistoryTypeEnum.ItemTitleNearestPlayHistory
                                readNearestParams.ItemTitleId = selectedItemHistoryId
                                relatedItemFinder = Function(itemPlay) itemPlay.ItemTitleId = selectedItemHistoryId AndAlso itemPlay.ItemType = itemType

                            Case Rules.RuleBase.RuleNumberEnum.SongAlbumNearestPlaySeparation
                                readNearestParams.HistoryType = HistoryTypeEnum.ItemAlbumNearestPlayHistory
                                readNearestParams.ItemAlbumId = selectedItemHistoryId
                                relatedItemFinder = Function(itemPlay) If(itemPlay.MediaItem?.AlbumId, 0) = selectedItemHistoryId AndAlso itemPlay.ItemType = itemType
                        End Select

                        ' The reader is asked for as many nearest plays as the clamped rule count,
                        ' instead of the single play used by the other rules.
                        readNearestParams.NearestCount = ModGeneral.Max(sepRule.Settings.NearestPlayCount, 1)
                        itemHistory = Nothing
                        useNearestPlaysFromDatabase = True

                End Select

                ' Only the four plain separation rules take this path. It looks in the scheduling
                ' hours already built for the window running from one separation before to one
                ' separation after the test time.
                If hasSchedulingHoursChecks = True Then
                    ' Example: a test time of 12:00 with a 3-hour separation gives sequence bases
                    ' for 09:00 and 15:00. Both must lie in the related scheduling hours;
                    ' otherwise the window is only partly known, the flags stay False and the
                    ' database is read.
                    Dim previousSequenceLowerLimit As Integer = LogItemSequence.GetSequenceBaseFromUtcDateTime(schedulingTestTimeUtc.Subtract(separation))
                    Dim nextSequenceUpperLimit As Integer = LogItemSequence.GetSequenceBaseFromUtcDateTime(schedulingTestTimeUtc.Add(separation))

                    If chooseItemParams.RelatedSchedulingHours IsNot Nothing AndAlso
                            chooseItemParams.RelatedSchedulingHoursContainsSequence(previousSequenceLowerLimit) = True AndAlso
                            chooseItemParams.RelatedSchedulingHoursContainsSequence(nextSequenceUpperLimit) = True Then

                        ' Once the whole window is covered, both sides count as checked even if no
                        ' play is found, so a fully covered window with no plays skips the
                        ' database read.
                        hasHistorySeparationCheckFromSchedulingHours = True
                        hasNextHistorySeparationCheckFromSchedulingHours = True

                        ' check for a history run within the separation that is not the same playout event
                        Dim listOfPlays As List(Of LogItem) = chooseItemParams.GetItemPlaysFromRelatedSchedulingHours(
                            previousSequenceLowerLimit,
                            nextSequenceUpperLimit, itemType, relatedItemFinder)

                        If listOfPlays IsNot Nothing AndAlso listOfPlays.Count <> 0 Then

                            ' Finds the nearest play at or before the test time, ranked by
                            ' absolute distance. FirstOrDefault gives Nothing when all matching
                            ' plays are later.
                            Dim itemHistoryInSeparation = (From itemPlay In listOfPlays
                                                           Where itemPlay.EstimatedStartDateTimeUtc <= schedulingTestTimeUtc
                                                           Select item = itemPlay,
                                                               itemSeparationSeconds = AdjustedTimeSeparationSeconds(itemPlay, schedulingTestTimeUtc)).
                                OrderBy(Function(a) a.itemSeparationSeconds).
                                Select(Function(a) New With {a.item, a.itemSeparationSeconds}).FirstOrDefault

                            If itemHistoryInSeparation?.item IsNot Nothing Then
                                hasHistorySeparationCheckFromSchedulingHours = True
                                hasHistorySeparationFromSchedulingHours = True

                                itemHistory.HistoryLastCheckedDateUtc = schedulingTestTimeUtc
                                itemHistory.HistorySource = HistorySourceEnum.FromSchedulingHours
                                ' For these rules the list holds only the test time, so this loop
                                ' runs once and stores the nearest earlier play.
                                For Each scheduleTestDateUtc In listOfPreviousChecksToRun
                                    If itemHistory.PreviousPlayUtc = Nothing OrElse
                                        itemHistoryInSeparation.itemSeparationSeconds < itemHistory.PreviousSeparationSecondsFrom(scheduleTestDateUtc) Then
                                        itemHistory.PreviousPlayUtc = itemHistoryInSeparation.item.EstimatedStartDateTimeUtc
                                    End If
                                Next
                            End If

                            ' Uses the same ranking for plays strictly after the test time, so a
                            ' play exactly at the test time counts only as a previous play.
                            Dim itemHistoryAdjacentInSeparation = (From itemPlay In listOfPlays
                                                                   Where itemPlay.EstimatedStartDateTimeUtc > schedulingTestTimeUtc
                                                                   Select item = itemPlay,
                                                                       itemSeparationSeconds = AdjustedTimeSeparationSeconds(itemPlay, schedulingTestTimeUtc)).
                                OrderBy(Function(a) a.itemSeparationSeconds).
                                Select(Function(a) New With {a.item, a.itemSeparationSeconds}).FirstOrDefault

                            If itemHistoryAdjacentInSeparation?.item IsNot Nothing Then
                                hasNextHistorySeparationCheckFromSchedulingHours = True
                                hasHistorySeparationFromSchedulingHours = True

                                itemHistory.HistoryLastCheckedDateUtc = schedulingTestTimeUtc
                                itemHistory.HistorySource = HistorySourceEnum.FromSchedulingHours
                                For Each scheduleTestDateUtc In listOfNextChecksToRun
                                    If itemHistory.NextPlayUtc = Nothing OrElse
                                        itemHistoryAdjacentInSeparation.itemSeparationSeconds < itemHistory.NextSeparationSecondsFrom(scheduleTestDateUtc) Then
                                        itemHistory.NextPlayUtc = itemHistoryAdjacentInSeparation.item.EstimatedStartDateTimeUtc
                                    End If
                                Next
                            End If
                        Else
                            ' A covered window with no matching plays clears the history,
                            ' including HistoryLastCheckedDateUtc, so the check further down
                            ' passes the item. Nothing is cached because the caching flag stays
                            ' False.
                            itemHistory.HistoryLastCheckedDateUtc = Nothing
                            itemHistory.HistorySource = HistorySourceEnum.FromSchedulingHours
                            itemHistory.PreviousPlayUtc = Nothing
                            itemHistory.NextPlayUtc = Nothing
                        End If
                    End If

                ElseIf useNearestPlaysFromDatabase = True Then
                    ' Nearest-play rules use all matching plays in the scheduling hours rather
                    ' than a fixed window, then keep up to NearestPlayCount on each side.
                    If chooseItemParams.RelatedSchedulingHours IsNot Nothing Then
                        ' not checking against historical playout breaks... check the last item play (if any)...
                        Dim itemPlaysForStartTime As List(Of LogItem) = chooseItemParams.GetItemPlaysFromRelatedSchedulingHours(itemType, relatedItemFinder)
                        If itemPlaysForStartTime IsNot Nothing AndAlso itemPlaysForStartTime.Count <> 0 Then
                            ' checkDateUtc holds the local time of the test, and
                            ' GetNearestPlaySeparationSeconds receives it along with each play's
                            ' UTC start.
                            Dim checkDateUtc = schedulingTestTimeUtc.ToLocalTime

                            ' Sorted newest first, so Take keeps the plays closest before the test
                            ' time. With NearestPlayCount 2 and earlier plays at 08:00, 10:00 and
                            ' 11:00 for a 12:00 test, the 11:00 and 10:00 plays are examined.
                            Dim previousItemPlayList =
                                (From itemPlay In itemPlaysForStartTime Where itemPlay.EstimatedStartDateTimeUtc <= schedulingTestTimeUtc Order By itemPlay.EstimatedStartDateTimeUtc Descending).
                                Take(sepRule.Settings.NearestPlayCount).
                                ToList

                            For Each itemPlay In previousItemPlayList
                                Dim seconds As Integer = GetNearestPlaySeparationSeconds(itemPlay.EstimatedStartDateTimeUtc, checkDateUtc)
                                ' Keeps the play whose relative separation is smallest. The
                                ' nullable value is Nothing until the first play is stored.
                                If itemHistory.PreviousPlayRelativeSeparationSeconds Is Nothing OrElse
                                            seconds < itemHistory.PreviousPlayRelativeSeparationSeconds Then
                                    itemHistory.HistoryLastCheckedDateUtc = schedulingTestTimeUtc
                                    itemHistory.HistorySource = HistorySourceEnum.FromSchedulingHours
                                    itemHistory.PreviousPlayUtc = itemPlay.EstimatedStartDateTimeUtc
                                    itemHistory.PreviousPlayRelativeSeparationSeconds = seconds
                                End If
                            Next

                            ' The previous side counts as checked only when the scheduling hours
                            ' held at least NearestPlayCount earlier plays. Fewer than that means
                            ' older plays may exist, so the database is read.
                            If previousItemPlayList.Count >= sepRule.Settings.NearestPlayCount Then
                                hasHistorySeparationCheckFromSchedulingHours = True
                            End If

                            ' Sorted oldest first, so Take keeps the plays closest after the test
                            ' time, mirroring the previous side.
                            Dim nextItemPlayList =
                                (From itemPlay In itemPlaysForStartTime Where itemPlay.EstimatedStartDateTimeUtc > schedulingTestTimeUtc Order By itemPlay.EstimatedStartDateTimeUtc).
                                Take(sepRule.Settings.NearestPlayCount).
                                ToList

                            For Each itemPlay In nextItemPlayList
                                Dim seconds As Integer = GetNearestPlaySeparationSeconds(itemPlay.EstimatedStartDateTimeUtc, checkDateUtc)
                                If itemHistory.NextPlayRelativeSeparationSeconds Is Nothing OrElse
                                            seconds < itemHistory.NextPlayRelativeSeparationSeconds Then
                                    itemHistory.HistoryLastCheckedDateUtc = schedulingTestTimeUtc
                                    itemHistory.HistorySource = HistorySourceEnum.FromSchedulingHours
                                    itemHistory.NextPlayUtc = itemPlay.EstimatedStartDateTimeUtc
                                    itemHistory.NextPlayRelativeSeparationSeconds = seconds
                                End If
                            Next

                            ' As on the previous side, fewer than NearestPlayCount later plays
                            ' leaves this side unsettled and sends the check to the database.
                            If nextItemPlayList.Count >= sepRule.Settings.NearestPlayCount Then
                                hasNextHistorySeparationCheckFromSchedulingHours = True
                            End If
                        End If
                    End If
                Else
                    ' Adjacent-day, weekday, weekend and other rule numbers test a separation
                    ' window around each test time. A side counts as checked as soon as any one of
                    ' its windows is fully covered.
                    For Each scheduleTestDateUtc In listOfPreviousChecksToRun
                        Dim lowerReferenceSequence As Integer = LogItemSequence.GetSequenceBaseFromUtcDateTime(scheduleTestDateUtc.Subtract(separation))
                        Dim upperReferenceSequence As Integer = LogItemSequence.GetSequenceBaseFromUtcDateTime(scheduleTestDateUtc.Add(separation))

                        If chooseItemParams.RelatedSchedulingHours IsNot Nothing AndAlso
                                chooseItemParams.RelatedSchedulingHoursContainsSequence(lowerReferenceSequence) = True AndAlso
                                chooseItemParams.RelatedSchedulingHoursContainsSequence(upperReferenceSequence) = True Then

                            hasHistorySeparationCheckFromSchedulingHours = True
                            hasHistorySeparationFromSchedulingHours = True

                            ' check for a history run (previous or next day) within the separation that is not the same playout event
                            Dim itemHistoryPlaysInSeparationScheduled As List(Of LogItem) = chooseItemParams.GetItemPlaysFromRelatedSchedulingHours(
                                lowerReferenceSequence,
                                upperReferenceSequence, itemType, relatedItemFinder)

                            If itemHistoryPlaysInSeparationScheduled IsNot Nothing AndAlso itemHistoryPlaysInSeparationScheduled.Count <> 0 Then
                                ' Unlike the plain separation path, no before-or-after filter is
                                ' applied here, so the nearest play on either side of a previous
                                ' test time is stored as the previous play.
                                Dim itemHistoryInSeparation = (From itemPlay In itemHistoryPlaysInSeparationScheduled
                                                               Select item = itemPlay,
                                                                   itemSeparationSeconds = AdjustedTimeSeparationSeconds(itemPlay, scheduleTestDateUtc)).
                                    OrderBy(Function(a) a.itemSeparationSeconds).
                                    Select(Function(a) New With {a.item, a.itemSeparationSeconds}).FirstOrDefault
                                If itemHistoryInSeparation?.item IsNot Nothing Then
                                    hasHistorySeparationCheckFromSchedulingHours = True
                                    itemHistory.HistoryLastCheckedDateUtc = schedulingTestTimeUtc
                                    itemHistory.HistorySource = HistorySourceEnum.FromSchedulingHours
                                    ' A play replaces the stored one only if it is closer to this
                                    ' test time than the stored play is, so across several days
                                    ' the closest match wins.
                                    If itemHistory.PreviousPlayUtc = Nothing OrElse
                                        itemHistoryInSeparation.itemSeparationSeconds < itemHistory.PreviousSeparationSecondsFrom(scheduleTestDateUtc) Then
                                        itemHistory.PreviousPlayUtc = itemHistoryInSeparation.item.EstimatedStartDateTimeUtc
                                    End If
                                End If
                            End If

                        End If
                    Next

                    For Each scheduleTestDateUtc In listOfNextChecksToRun
                        Dim lowerReferenceSequence As Integer = LogItemSequence.GetSequenceBaseFromUtcDateTime(scheduleTestDateUtc.Subtract(separation))
                        Dim upperReferenceSequence As Integer = LogItemSequence.GetSequenceBaseFromUtcDateTime(scheduleTestDateUtc.Add(separation))

                        If chooseItemParams.RelatedSchedulingHours IsNot Nothing AndAlso
                                chooseItemParams.RelatedSchedulingHoursContainsSequence(lowerReferenceSequence) = True AndAlso
                                chooseItemParams.RelatedSchedulingHoursContainsSequence(upperReferenceSequence) = True Then

                            hasNextHistorySeparationCheckFromSchedulingHours = True
                            hasHistorySeparationFromSchedulingHours = True

                            ' check for a history run (previous or next day) within the separation that is not the same playout event
                            Dim itemHistoryPlaysInSeparationScheduled As List(Of LogItem) = chooseItemParams.GetItemPlaysFromRelatedSchedulingHours(
                                lowerReferenceSequence,
                                upperReferenceSequence, itemType, relatedItemFinder)

                            If itemHistoryPlaysInSeparationScheduled IsNot Nothing AndAlso itemHistoryPlaysInSeparationScheduled.Count <> 0 Then
                                ' Mirrors the previous-side search for each next test time, again
                                ' taking the nearest play on either side of it.
                                Dim itemHistoryInSeparation = (From itemPlay In itemHistoryPlaysInSeparationScheduled
                                                               Select item = itemPlay,
                                                                   itemSeparationSeconds = AdjustedTimeSeparationSeconds(itemPlay, scheduleTestDateUtc)).
                                    OrderBy(Function(a) a.itemSeparationSeconds).
                                    Select(Function(a) New With {a.item, a.itemSeparationSeconds}).FirstOrDefault
                                If itemHistoryInSeparation?.item IsNot Nothing Then
                                    hasNextHistorySeparationCheckFromSchedulingHours = True
                                    itemHistory.HistoryLastCheckedDateUtc = schedulingTestTimeUtc
                                    itemHistory.HistorySource = HistorySourceEnum.FromSchedulingHours
                                    If itemHistory.NextPlayUtc = Nothing OrElse
                                        itemHistoryInSeparation.itemSeparationSeconds < itemHistory.NextSeparationSecondsFrom(scheduleTestDateUtc) Then
                                        itemHistory.NextPlayUtc = itemHistoryInSeparation.item.EstimatedStartDateTimeUtc
                                    End If
                                End If
                            End If

                        End If
                    Next
                End If

                ' Only the plain separation rules have a cache, and only scheduling-hours results
                ' that found a play are stored here. Remove before Add avoids the duplicate-key
                ' exception that Dictionary.Add would throw.
                If itemHistoryCache IsNot Nothing Then
                    If hasHistorySeparationFromSchedulingHours = True Then
                        itemHistoryCache.Remove(selectedItemHistoryId)
                        itemHistoryCache.Add(selectedItemHistoryId, itemHistory)
                    End If
                End If

                ' Or evaluates both sides. The database is read when either side was not fully
                ' settled by the scheduling hours, and its results are merged into what was
                ' already found.
                If hasHistorySeparationCheckFromSchedulingHours = False Or
                            hasNextHistorySeparationCheckFromSchedulingHours = False Then
                    ' Set before the read, so the metrics record a database source even if the
                    ' reader returns Nothing.
                    itemHistory.HistorySource = HistorySourceEnum.FromDatabase
                    Dim readNearestResults As ReadNearestResults = Await ReadNearestPlaysAsync(readNearestParams, relatedSchedulingHoursHandler.SilentMode)

                    ' When the reader returns Nothing, the history keeps whatever the scheduling
                    ' hours supplied, which may be empty.
                    If readNearestResults IsNot Nothing Then
                        ' we've found item histories
                        itemHistory.HistoryLastCheckedDateUtc = schedulingTestTimeUtc

                        Select Case readNearestResults.HistoryType
                            Case HistoryTypeEnum.ItemAlbumNearestPlayHistory, HistoryTypeEnum.MediaItemNearestPlayHistory, HistoryTypeEnum.ItemTitleNearestPlayHistory
                                ' These readers catch the next available play from the test date, even if looking backwards, as most nearest history search options
                                ' will be dealing with artist repeat
                                ' If a song by a band is played, then the band should not have e.g. 2 songs played within the minimum tract play separation, even though with 
                                ' the nearest play option three or more plays by the band should happen every two hours if the separation is four hours.
                                ' So the nearest history previous play, which will include the next day's last play will be excluded if it is within the minimum separation requirement
                                ' This will happen two hours later.
                                Dim testDateTimeUtc = schedulingTestTimeUtc.ToLocalTime

                                If readNearestResults.PreviousPlaysUtc.HasItems Then
                                    For Each previousPlayUtc In readNearestResults.PreviousPlaysUtc
                                        ' The smallest relative separation wins, including against
                                        ' any value already taken from the scheduling hours.
                                        Dim seconds As Integer = GetNearestPlaySeparationSeconds(previousPlayUtc, testDateTimeUtc)
                                        If itemHistory.PreviousPlayRelativeSeparationSeconds Is Nothing OrElse seconds < itemHistory.PreviousPlayRelativeSeparationSeconds Then
                                            itemHistory.PreviousPlayUtc = previousPlayUtc
                                            itemHistory.PreviousPlayRelativeSeparationSeconds = seconds
                                        End If
                                    Next
                                End If
                                If readNearestResults.NextPlaysUtc.HasItems Then
                                    For Each nextPlayUtc In readNearestResults.NextPlaysUtc
                                        Dim seconds As Integer = GetNearestPlaySeparationSeconds(nextPlayUtc, testDateTimeUtc)
                                        If itemHistory.NextPlayRelativeSeparationSeconds Is Nothing OrElse seconds < itemHistory.NextPlayRelativeSeparationSeconds Then
                                            itemHistory.NextPlayUtc = nextPlayUtc
                                            itemHistory.NextPlayRelativeSeparationSeconds = seconds
                                        End If
                                    Next
                                End If

                            Case Else
                                ' for other options check against the closest date to test
                                For Each previousPlayMultiUtc In readNearestResults.PreviousPlaysUtc
                                    For Each scheduleTestDateUtc In listOfPreviousChecksToRun
                                        If previousPlayMultiUtc > Nothing Then
                                            If itemHistory.PreviousPlayUtc = Nothing OrElse
                                                Math.Abs((previousPlayMultiUtc - scheduleTestDateUtc).TotalSeconds) <
                                                itemHistory.PreviousSeparationSecondsFrom(scheduleTestDateUtc) Then
                                                itemHistory.PreviousPlayUtc = previousPlayMultiUtc
                                            End If
                                        End If
                                    Next
                                Next

                                For Each nextPlayMultiUtc In readNearestResults.NextPlaysUtc
                                    For Each scheduleTestDateUtc In listOfNextChecksToRun
                                        If nextPlayMultiUtc > Nothing Then
                                            If itemHistory.NextPlayUtc = Nothing OrElse
                                                Math.Abs((nextPlayMultiUtc - scheduleTestDateUtc).TotalSeconds) <
                                                itemHistory.NextSeparationSecondsFrom(scheduleTestDateUtc) Then
                                                itemHistory.NextPlayUtc = nextPlayMultiUtc
                                            End If
                                        End If
                                    Next
                                Next
                        End Select

                        ' Database results are cached for the plain separation rules, so later
                        ' candidates with the same id near this time skip the read.
                        If itemHistoryCache IsNot Nothing Then
                            itemHistoryCache.Remove(selectedItemHistoryId)
                            itemHistoryCache.Add(selectedItemHistoryId, itemHistory)
                        End If
                    End If
                End If
            End If

            ' Counts the check by rule and history source before any rejection or early return, so
            ' passes and rejections are both recorded.
            SchedulingMetrics.AddCheckedItemSeparationToMetrics(sepRule.RuleNumber, itemHistory.HistorySource)

            ' No history was found, or the history was cleared, so nothing can conflict and the
            ' item passes.
            If itemHistory.HistoryLastCheckedDateUtc = Nothing Then
                Return checkPassed
            End If

            ' The previous side is checked before the next side, so only the first conflict found
            ' is reported.
            If itemHistory.PreviousPlayUtc > Nothing Then
                Select Case sepRule.RuleNumber
                    Case Rules.RuleBase.RuleNumberEnum.LinkNearestPlaySeparation,
                    Rules.RuleBase.RuleNumberEnum.SongNearestPlaySeparation,
                    Rules.RuleBase.RuleNumberEnum.SongTitleNearestPlaySeparation,
                    Rules.RuleBase.RuleNumberEnum.SongAlbumNearestPlaySeparation
                        ' Nearest-play rules reject when the relative separation is strictly below
                        ' the rule's separation; with a 3600-second separation, a value of exactly
                        ' 3600 passes.
                        If itemHistory.PreviousPlayRelativeSeparationSeconds IsNot Nothing AndAlso
                            itemHistory.PreviousPlayRelativeSeparationSeconds < baseSeparationSeconds Then
                            ' too close - reject
                            If chooseItemParams.ReturnRejectedItems = True Then
                                ' The rejection carries the previous play time, so a caller can
                                ' see which play caused it. It is only recorded when the caller
                                ' asked for rejected items.
                                AddToRejectedItems(rejectedItems,
                                   New RejectedItem(chooseItemParams.StationId, itemType, selectedItemMediaId, sepRule.RuleNumber, passNumber, selectedItemHistoryId, itemHistory.PreviousPlayUtc))
                            End If
                            If ___BRDebug.DebugMode >= DebugMode.Low Then
                                ___BRDebug.Append2(DebugMode.Low, $"Rejected {selectedCatItem.ToString} on {sepRule.RuleNumber} (Previous Nearest Play) {itemHistory.PreviousPlayUtc.ToLocalTime}")
                            End If
                            ' A rule that cannot be broken marks the candidate as hard rejected,
                            ' and the candidate keeps that flag after this call.
                            If sepRule.IsBreakable = False Then
                                selectedCatItem.AlreadyHardRejected = True
                            End If
                            checkPassed = False
                            Return checkPassed
                        End If

                    Case Else
                        For Each scheduleTestDateUtc In listOfPreviousChecksToRun
                            ' Other rules reject at or below the separation, so the limit is
                            ' inclusive: with a 3600-second separation, a play exactly 3600
                            ' seconds from any previous test time rejects the item.
                            If itemHistory.PreviousSeparationSecondsFrom(scheduleTestDateUtc) <= baseSeparationSeconds Then
                                ' too close - reject
                                If chooseItemParams.ReturnRejectedItems = True Then
                                    AddToRejectedItems(rejectedItems,
                                       New RejectedItem(chooseItemParams.StationId, itemType, selectedItemMediaId, sepRule.RuleNumber, passNumber, selectedItemHistoryId, itemHistory.PreviousPlayUtc))
                                End If
                                If ___BRDebug.DebugMode >= DebugMode.Low Then
                                    ___BRDebug.Append2(DebugMode.Low, $"Rejected {selectedCatItem.ToString} on {sepRule.RuleNumber} (Previous Play) {itemHistory.PreviousPlayUtc.ToLocalTime}")
                                End If
                                If sepRule.IsBreakable = False Then
                                    selectedCatItem.AlreadyHardRejected = True
                                End If
                                checkPassed = False
                                Return checkPassed
                            End If
                        Next

                End Select
            End If

            ' The next side mirrors the previous side, using NextPlayUtc,
            ' NextPlayRelativeSeparationSeconds and the next test times.
            If itemHistory.NextPlayUtc > Nothing Then
                Select Case sepRule.RuleNumber
                    Case Rules.RuleBase.RuleNumberEnum.LinkNearestPlaySeparation,
                    Rules.RuleBase.RuleNumberEnum.SongNearestPlaySeparation,
                    Rules.RuleBase.RuleNumberEnum.SongTitleNearestPlaySeparation,
                    Rules.RuleBase.RuleNumberEnum.SongAlbumNearestPlaySeparation
                        If itemHistory.NextPlayRelativeSeparationSeconds IsNot Nothing AndAlso
                            itemHistory.NextPlayRelativeSeparationSeconds < baseSeparationSeconds Then
                            ' too close - reject
                            If chooseItemParams.ReturnRejectedItems = True Then
                                AddToRejectedItems(rejectedItems,
                                   New RejectedItem(chooseItemParams.StationId, itemType, selectedItemMediaId, sepRule.RuleNumber, passNumber, selectedItemHistoryId, itemHistory.NextPlayUtc))
                            End If
                            If ___BRDebug.DebugMode >= DebugMode.Low Then
                                ___BRDebug.Append2(DebugMode.Low, $"Rejected {selectedCatItem.ToString} on {sepRule.RuleNumber} (Next Nearest Play) {itemHistory.NextPlayUtc.ToLocalTime}")
                            End If
                            If sepRule.IsBreakable = False Then
                                selectedCatItem.AlreadyHardRejected = True
                            End If
                            checkPassed = False
                            Return checkPassed
                        End If

                    Case Else
                        For Each scheduleTestDateUtc In listOfNextChecksToRun
                            ' As on the previous side, a next play at or within the separation
                            ' from any next test time rejects the item.
                            If itemHistory.NextSeparationSecondsFrom(scheduleTestDateUtc) <= baseSeparationSeconds Then
                                ' too close - reject
                                If chooseItemParams.ReturnRejectedItems = True Then
                                    AddToRejectedItems(rejectedItems,
                                       New RejectedItem(chooseItemParams.StationId, itemType, selectedItemMediaId, sepRule.RuleNumber, passNumber, selectedItemHistoryId, itemHistory.NextPlayUtc))
                                End If
                                If ___BRDebug.DebugMode >= DebugMode.Low Then
                                    ___BRDebug.Append2(DebugMode.Low, $"Rejected {selectedCatItem.ToString} on {sepRule.RuleNumber} (Next Play) {itemHistory.NextPlayUtc.ToLocalTime}")
                                End If
                                If sepRule.IsBreakable = False Then
                                    selectedCatItem.AlreadyHardRejected = True
                                End If
                                checkPassed = False
                                Return checkPassed
                            End If
                        Next
                End Select
            End If

            relatedSchedulingHoursHandler = Nothing

            ' Reached only when neither side conflicts, so checkPassed is still True here.
            Return checkPassed
        End Function
    End Class
End Namespace
