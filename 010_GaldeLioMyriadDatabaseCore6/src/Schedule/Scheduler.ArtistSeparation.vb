' Finds, for one artist and one candidate time, the nearest earlier and later plays that a
' separation rule needs, and returns them in an ItemHistoryStruct. A cached history for the artist
' is reused when it was last checked close enough to the test time. Otherwise the plays in the
' scheduling hours already held in chooseItemParams are scanned, with the rule number choosing the
' method: a window around the test time, windows around adjacent-day dates, or a count of nearest
' plays. When the held hours answer both the earlier and the later side, the method returns
' without reading the database. Otherwise it reads nearest plays through ReadNearestPlaysAsync,
' using parameters built alongside the scan, keeps whichever play is closer, and stores the result
' in the per-artist cache dictionary that persists across calls.
Imports System.ComponentModel
Imports System.Runtime.CompilerServices
Imports GaldeLio.Common6
Imports GaldeLio.MyriadDatabaseCore6.Schedule.Rules
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadMediaEngineCore6

Namespace Schedule
Partial Public Class Scheduler
    Implements INotifyPropertyChanged

    ''' <summary>
    ''' Returns the artist's history with PreviousPlayUtc and NextPlayUtc set to the closest plays
    ''' found, plus relative separations for nearest-play rules. artistHistoryCache may be Nothing,
    ''' which turns off both the cache lookup and the cache writes.
    ''' </summary>
    Private Async Function CheckArtistSeparationAsync(
        sepRule As Rules.SeparationRule,
        artistId As Integer,
        itemType As MyriadItemTypes,
        chooseItemParams As ChooseItemsParams,
        schedulingTestTimeUtc As Date,
        previousDayConsiderationsUtc As List(Of Date),
        nextDayConsiderationsUtc As List(Of Date),
        artistHistoryCache As Dictionary(Of Integer, ItemHistoryStruct)) As Task(Of ItemHistoryStruct)

        ' The rule's separation sets both the scan window (test time minus sep to test time plus
        ' sep) and the tolerance used to decide whether a cached entry is still fresh.
        Dim sep As TimeSpan = sepRule.Settings.Separation

        '### CACHE
        Dim artistHistory As ItemHistoryStruct = Nothing
        ' True means the history must be rebuilt. It starts False, so only a fresh cache hit skips
        ' the work below.
        Dim notInCache As Boolean = False

        If artistHistoryCache Is Nothing Then
            notInCache = True
        ElseIf artistHistoryCache.ContainsKey(artistId) Then
            artistHistory = artistHistoryCache(artistId)
            ' A cached entry is reused only when it was last checked near this test time, with
            ' half the separation in seconds passed as the tolerance; a 2 hour separation gives
            ' 7200 / 2 = 3600 seconds.
            If Not ModGeneral.IsDateNear(artistHistory.HistoryLastCheckedDateUtc, schedulingTestTimeUtc, sep.TotalSeconds / 2) Then
                notInCache = True
                ' A stale entry is discarded rather than updated, so its old plays cannot win the
                ' closest-play comparisons made below.
                artistHistory = Nothing
            Else
                ' Marks the returned value as coming from the cache.
                artistHistory.HistorySource = HistorySourceEnum.FromCache
            End If
        Else
            notInCache = True
        End If

        If Not notInCache Then
            Return artistHistory
        End If

        ' These flags record whether the held scheduling hours fully answer one side: separation
        ' covers earlier plays and target covers later plays. Both must be True to skip the
        ' database read.
        Dim artistSeparationSatisfied As Boolean = False
        Dim artistTargetSatisfied As Boolean = False
        ' The cache is written before the database fallback only when this is set.
        Dim historyChanged As Boolean = False


        '##### READ NEAREST PLAYS FROM MYRIAD DATABASE #####
        Dim readParams As ReadNearestPlaysParams = New ReadNearestPlaysParams(HistoryTypeEnum.ArtistHistory, itemType, _ScheduleStorage.MyriadDatabase, chooseItemParams.StationId, schedulingTestTimeUtc, sep, 1)
        ' readParams is keyed by artist and its HistoryType is switched per rule below. It is sent
        ' to the database only if the held hours cannot answer both sides.
        readParams.ArtistId = artistId

        ' Rule numbers not listed here leave both flags False. They therefore always go to the
        ' database read, using the ArtistHistory type given when readParams was built.
        Select Case sepRule.RuleNumber

            Case Rules.RuleBase.RuleNumberEnum.SongArtistSeparation,
                Rules.RuleBase.RuleNumberEnum.SongArtistGroupSeparation

                '##### READ CURRENT SCHEDULING HOURS #####
                readParams.HistoryType = HistoryTypeEnum.ArtistHistory

                ' Sequence bases for both ends of the window. For example, a 14:00 test time with
                ' a 1 hour separation gives ends at 13:00 and 15:00.
                Dim previousSequenceBase As Integer = LogItemSequence.GetSequenceBaseFromUtcDateTime(schedulingTestTimeUtc.Subtract(sep))
                Dim nextSequenceBase As Integer = LogItemSequence.GetSequenceBaseFromUtcDateTime(schedulingTestTimeUtc.Add(sep))

                ' Both window ends must lie inside the held scheduling hours, because only then
                ' does finding no play mean there is none. That is why both flags are set before
                ' any play is examined.
                If chooseItemParams.RelatedSchedulingHours IsNot Nothing AndAlso chooseItemParams.RelatedSchedulingHoursContainsSequence(previousSequenceBase) AndAlso chooseItemParams.RelatedSchedulingHoursContainsSequence(nextSequenceBase) Then

                    artistSeparationSatisfied = True
                    artistTargetSatisfied = True

                    Dim artistPlays As List(Of LogItem) =
                        chooseItemParams.GetArtistPlaysFromRelatedSchedulingHours(previousSequenceBase, nextSequenceBase, itemType, artistId)

                    If Not artistPlays Is Nothing AndAlso artistPlays.Count <> 0 Then

                        ' PREVIOUS PLAY
                        Dim nearestPreviousPlay =
                            (From item In artistPlays
                             Where item.EstimatedStartDateTimeUtc < schedulingTestTimeUtc
                             Let itemSeparationSeconds = (schedulingTestTimeUtc - item.EstimatedStartDateTimeUtc).
                                TotalSeconds
                             Order By itemSeparationSeconds
                             Select item, itemSeparationSeconds).
                            FirstOrDefault

                        ' Only plays strictly before the test time count as previous, and only
                        ' plays strictly after it count as next, so a play exactly at the test
                        ' time is on neither side.
                        If nearestPreviousPlay?.item IsNot Nothing Then
                            artistSeparationSatisfied = True
                            historyChanged = True
                            artistHistory.HistoryLastCheckedDateUtc = schedulingTestTimeUtc
                            artistHistory.HistorySource = HistorySourceEnum.FromSchedulingHours

                            ' The found previous play replaces the stored one only when none is
                            ' stored or the found one is closer to the test time.
                            If artistHistory.PreviousPlayUtc = Nothing OrElse nearestPreviousPlay.itemSeparationSeconds < artistHistory.PreviousSeparationSecondsFrom(schedulingTestTimeUtc) Then
                                artistHistory.PreviousPlayUtc = nearestPreviousPlay.item.EstimatedStartDateTimeUtc
                            End If
                        End If

                        ' NEXT PLAY
                        Dim nearestNextPlay =
                            (From item In artistPlays
                             Where item.EstimatedStartDateTimeUtc > schedulingTestTimeUtc
                             Let itemSeparationSeconds = (item.EstimatedStartDateTimeUtc - schedulingTestTimeUtc).
                                TotalSeconds
                             Order By itemSeparationSeconds
                             Select item, itemSeparationSeconds).
                            FirstOrDefault

                        ' Mirrors the previous side for the later play, setting NextPlayUtc and
                        ' the history source.
                        If nearestNextPlay?.item IsNot Nothing Then
                            artistTargetSatisfied = True
                            historyChanged = True
                            artistHistory.HistoryLastCheckedDateUtc = schedulingTestTimeUtc
                            artistHistory.HistorySource = HistorySourceEnum.FromSchedulingHours

                            If artistHistory.NextPlayUtc = Nothing OrElse nearestNextPlay.itemSeparationSeconds < artistHistory.NextSeparationSecondsFrom(schedulingTestTimeUtc) Then
                                artistHistory.NextPlayUtc = nearestNextPlay.item.EstimatedStartDateTimeUtc
                            End If
                        End If
                    End If
                End If

            ' Adjacent-day rules repeat the window check around each caller-supplied consideration
            ' date instead of around the test time itself.
            Case Rules.RuleBase.RuleNumberEnum.SongArtistAdjacentDaySeparation,
                Rules.RuleBase.RuleNumberEnum.SongArtistLastNextWeekdaySeparation,
                Rules.RuleBase.RuleNumberEnum.SongArtistLastNextWeekendSeparation,
                Rules.RuleBase.RuleNumberEnum.SongArtistGroupAdjacentDaySeparation,
                Rules.RuleBase.RuleNumberEnum.SongArtistGroupLastNextWeekdaySeparation,
                Rules.RuleBase.RuleNumberEnum.SongArtistGroupLastNextWeekendSeparation

                '##### READ CURRENT SCHEDULING HOURS #####
                readParams.HistoryType = HistoryTypeEnum.ArtistAdjacentDayHistory

                ' The database read receives every consideration date, earlier and later days
                ' together, so the fallback covers the same dates as the scan.
                readParams.AdditionalTestDateTimesUtc = New List(Of Date)
                readParams.AdditionalTestDateTimesUtc.AddRange(previousDayConsiderationsUtc)
                readParams.AdditionalTestDateTimesUtc.AddRange(nextDayConsiderationsUtc)

                '## PREVIOUS DAYS
                For Each previousDayTestDate As Date In previousDayConsiderationsUtc

                    ' The window spans sep on either side of this earlier-day date.
                    Dim previousSequenceBase As Integer = LogItemSequence.GetSequenceBaseFromUtcDateTime(previousDayTestDate.Subtract(sep))
                    Dim nextSequenceBase As Integer = LogItemSequence.GetSequenceBaseFromUtcDateTime(previousDayTestDate.Add(sep))

                    If chooseItemParams.RelatedSchedulingHours IsNot Nothing AndAlso chooseItemParams.RelatedSchedulingHoursContainsSequence(previousSequenceBase) AndAlso chooseItemParams.RelatedSchedulingHoursContainsSequence(nextSequenceBase) Then

                        ' One covered earlier-day date is enough to mark the earlier side answered
                        ' and the history changed, even when no play is found inside that window.
                        artistSeparationSatisfied = True
                        historyChanged = True

                        Dim artistPlays As List(Of LogItem) =
                            chooseItemParams.GetArtistPlaysFromRelatedSchedulingHours(previousSequenceBase, nextSequenceBase, itemType, artistId)

                        If Not artistPlays Is Nothing AndAlso artistPlays.Count <> 0 Then
                            ' Seconds are absolute, so a play 600 seconds before previousDayTestDate gives
                            ' 600 and the first item is the play nearest previousDayTestDate on either
                            ' side.
                            Dim nearestPlay =
                                (From item In artistPlays
                                 Let itemSeparationSeconds = Math.Abs((item.EstimatedStartDateTimeUtc - previousDayTestDate).TotalSeconds)
                                 Order By itemSeparationSeconds
                                 Select item, itemSeparationSeconds).
                                FirstOrDefault

                            ' HistoryLastCheckedDateUtc stays the real test time rather than the
                            ' day date, so the cache freshness check still compares against the
                            ' candidate time.
                            If nearestPlay?.item IsNot Nothing Then
                                artistSeparationSatisfied = True
                                artistHistory.HistoryLastCheckedDateUtc = schedulingTestTimeUtc
                                artistHistory.HistorySource = HistorySourceEnum.FromSchedulingHours

                                ' With several earlier-day dates, a play replaces the stored one
                                ' only when it is closer to the current date than the stored play
                                ' is to that same date.
                                If artistHistory.PreviousPlayUtc = Nothing OrElse nearestPlay.itemSeparationSeconds < artistHistory.PreviousSeparationSecondsFrom(previousDayTestDate) Then
                                    artistHistory.PreviousPlayUtc = nearestPlay.item.EstimatedStartDateTimeUtc
                                End If
                            End If
                        End If
                    End If
                Next


                '## NEXT DAYS
                For Each nextDayTestDate As Date In nextDayConsiderationsUtc

                    Dim previousSequenceBase As Integer = LogItemSequence.GetSequenceBaseFromUtcDateTime(nextDayTestDate.Subtract(sep))
                    Dim nextSequenceBase As Integer = LogItemSequence.GetSequenceBaseFromUtcDateTime(nextDayTestDate.Add(sep))

                    ' The later-day side mirrors the earlier one, setting the target flag and
                    ' NextPlayUtc instead.
                    If chooseItemParams.RelatedSchedulingHours IsNot Nothing AndAlso chooseItemParams.RelatedSchedulingHoursContainsSequence(previousSequenceBase) AndAlso chooseItemParams.RelatedSchedulingHoursContainsSequence(nextSequenceBase) Then

                        artistTargetSatisfied = True
                        historyChanged = True

                        Dim artistPlays As List(Of LogItem) =
                            chooseItemParams.GetArtistPlaysFromRelatedSchedulingHours(previousSequenceBase, nextSequenceBase, itemType, artistId)

                        If Not artistPlays Is Nothing AndAlso artistPlays.Count <> 0 Then

                            Dim nearestPlay =
                                (From item In artistPlays
                                 Let itemSeparationSeconds = Math.Abs((item.EstimatedStartDateTimeUtc - nextDayTestDate).TotalSeconds)
                                 Order By itemSeparationSeconds
                                 Select item, itemSeparationSeconds).
                                FirstOrDefault

                            If nearestPlay?.item IsNot Nothing Then
                                artistTargetSatisfied = True
                                artistHistory.HistoryLastCheckedDateUtc = schedulingTestTimeUtc
                                artistHistory.HistorySource = HistorySourceEnum.FromSchedulingHours

                                ' The stored next play is replaced only when none is stored or the
                                ' new play is strictly closer to this next-day date.
                                If artistHistory.NextPlayUtc = Nothing OrElse nearestPlay.itemSeparationSeconds < artistHistory.NextSeparationSecondsFrom(nextDayTestDate) Then
                                    artistHistory.NextPlayUtc = nearestPlay.item.EstimatedStartDateTimeUtc
                                End If
                            End If
                        End If
                    End If
                Next

            Case Rules.RuleBase.RuleNumberEnum.SongArtistNearestPlaySeparation,
                Rules.RuleBase.RuleNumberEnum.SongArtistGroupNearestPlaySeparation
                '##### READ NEAREST PLAYS FROM SCHEDULING HOURS #####
                readParams.HistoryType = HistoryTypeEnum.ArtistNearestPlayHistory


                ' Nearest-play rules use the artist's plays across all held scheduling hours
                ' rather than a time window, so any held hours are enough to begin.
                If chooseItemParams.RelatedSchedulingHours IsNot Nothing Then
                    Dim foundPlays As List(Of LogItem) =
                        chooseItemParams.GetArtistPlaysFromRelatedSchedulingHours(itemType, artistId)

                    If foundPlays IsNot Nothing AndAlso foundPlays.Count <> 0 Then

                        ' GetNearestPlaySeparationSeconds receives play times in UTC and the test
                        ' time in local time.
                        Dim schedulingTestTime As Date = schedulingTestTimeUtc.ToLocalTime

                        '1) PREVIOUS TEST
                        Dim previousPlays As List(Of LogItem) =
                            (From itemPlay In foundPlays
                             Where itemPlay.EstimatedStartDateTimeUtc < schedulingTestTimeUtc
                             Order By itemPlay.EstimatedStartDateTimeUtc Descending
                             Select itemPlay).
                            Take(sepRule.Settings.NearestPlayCount).
                            ToList

                        ' Up to NearestPlayCount previous plays are compared, taken latest first.
                        For Each itemPlay In previousPlays
                            Dim relativeSeparationSeconds As Integer = GetNearestPlaySeparationSeconds(itemPlay.EstimatedStartDateTimeUtc, schedulingTestTime)
                            ' Keeps the smallest relative separation across the plays.
                            If Not artistHistory.PreviousPlayRelativeSeparationSeconds.HasValue OrElse relativeSeparationSeconds < artistHistory.PreviousPlayRelativeSeparationSeconds.Value Then

                                artistHistory.HistoryLastCheckedDateUtc = schedulingTestTimeUtc
                                artistHistory.HistorySource = HistorySourceEnum.FromSchedulingHours

                                artistHistory.PreviousPlayUtc = itemPlay.EstimatedStartDateTimeUtc
                                artistHistory.PreviousPlayRelativeSeparationSeconds = relativeSeparationSeconds
                            End If
                        Next

                        ' The earlier side counts as answered only when the held hours contain at
                        ' least NearestPlayCount previous plays. With a count of 3 and only 2
                        ' found, the database is still read. A count of 0 is satisfied with no
                        ' plays at all.
                        If previousPlays.Count >= sepRule.Settings.NearestPlayCount Then
                            artistSeparationSatisfied = True
                        End If

                        '2) NEXT TEST
                        Dim nextPlays As List(Of LogItem) =
                            (From itemPlay In foundPlays
                             Where itemPlay.EstimatedStartDateTimeUtc > schedulingTestTimeUtc
                             Order By itemPlay.EstimatedStartDateTimeUtc Ascending
                             Select itemPlay).
                            Take(sepRule.Settings.NearestPlayCount).
                            ToList

                        ' Up to NearestPlayCount next plays are compared, taken earliest first.
                        For Each itemPlay In nextPlays
                            Dim relativeSeparationSeconds As Integer = GetNearestPlaySeparationSeconds(itemPlay.EstimatedStartDateTimeUtc, schedulingTestTime)
                            ' Same rule for the next side: the smallest relative separation wins.
                            If Not artistHistory.NextPlayRelativeSeparationSeconds.HasValue OrElse relativeSeparationSeconds < artistHistory.NextPlayRelativeSeparationSeconds.Value Then

                                artistHistory.HistoryLastCheckedDateUtc = schedulingTestTimeUtc
                                artistHistory.HistorySource = HistorySourceEnum.FromSchedulingHours

                                artistHistory.NextPlayUtc = itemPlay.EstimatedStartDateTimeUtc
                                artistHistory.NextPlayRelativeSeparationSeconds = relativeSeparationSeconds
                            End If
                        Next

                        ' Same threshold as the earlier side, applied to the later plays.
                        If nextPlays.Count >= sepRule.Settings.NearestPlayCount Then
                            artistTargetSatisfied = True
                        End If

                    End If
                End If

            ' The frequency rules do no in-memory check, so both flags stay False and the database
            ' read always runs.
            Case Rules.RuleBase.RuleNumberEnum.SongMinFrequency

            Case Rules.RuleBase.RuleNumberEnum.SongMaxFrequency

        End Select


        '### UPDATE CACHE
        If (Not artistHistoryCache Is Nothing) AndAlso historyChanged Then
            ' Removing before adding replaces the entry, since Dictionary.Add throws on a key that
            ' already exists. The values stored here also seed the database merge below.
            artistHistoryCache.Remove(artistId)
            artistHistoryCache.Add(artistId, artistHistory)
        End If

        '### REMEMBER: This function may be called multiple times from the same scheduling hours
        If artistSeparationSatisfied AndAlso artistTargetSatisfied Then
            ' Both sides were answered from the held hours, so the database is not read.
            Return artistHistory
        End If


        '### KEEP TRACK OF SOURCE OF HISTORY ###
        'It's only from db once "checked"
        artistHistory.HistorySource = HistorySourceEnum.FromDatabase

        '##### READ NEAREST PLAYS FROM MYRIAD DATABASE #####
        Dim chooseArtistReadTask As Task(Of ReadNearestResults) =
            ReadNearestPlaysAsync(readParams, chooseItemParams.SilentMode)

        ' Both sides are merged from the database even when one side was already answered from the
        ' held hours. A Nothing result leaves the history and the cache unchanged, apart from the
        ' source marked above.
        Dim chooseArtistReadResults As ReadNearestResults = Await chooseArtistReadTask
        If chooseArtistReadResults IsNot Nothing Then
            artistHistory.HistoryLastCheckedDateUtc = schedulingTestTimeUtc

            ' The merge method follows the history type carried by the results, which matches the
            ' type set on readParams for the rule.
            Select Case chooseArtistReadResults.HistoryType

                Case HistoryTypeEnum.ArtistNearestPlayHistory

                    Dim schedulingTestTime As Date = schedulingTestTimeUtc.ToLocalTime

                    If HasItems(chooseArtistReadResults.PreviousPlaysUtc) Then
                        For Each sourcePreviousPlayUtc In chooseArtistReadResults.PreviousPlaysUtc

                            Dim relativeSeparationSeconds As Integer = GetNearestPlaySeparationSeconds(sourcePreviousPlayUtc, schedulingTestTime)

                            ' Database plays compete with any plays from the held hours under the
                            ' same smallest-relative-separation rule, so the closer play from
                            ' either source is kept.
                            If Not artistHistory.PreviousPlayRelativeSeparationSeconds.HasValue OrElse
                            relativeSeparationSeconds < artistHistory.PreviousPlayRelativeSeparationSeconds.Value Then
                                artistHistory.PreviousPlayUtc = sourcePreviousPlayUtc
                                artistHistory.PreviousPlayRelativeSeparationSeconds = relativeSeparationSeconds
                            End If
                        Next
                    End If

                    If HasItems(chooseArtistReadResults.NextPlaysUtc) Then
                        For Each sourceNextPlayUtc In chooseArtistReadResults.NextPlaysUtc
                            Dim relativeSeparationSeconds As Integer = GetNearestPlaySeparationSeconds(sourceNextPlayUtc, schedulingTestTime)

                            If Not artistHistory.NextPlayRelativeSeparationSeconds.HasValue OrElse
                            relativeSeparationSeconds < artistHistory.NextPlayRelativeSeparationSeconds.Value Then
                                artistHistory.NextPlayUtc = sourceNextPlayUtc
                                artistHistory.NextPlayRelativeSeparationSeconds = relativeSeparationSeconds
                            End If
                        Next
                    End If

                ' All other history types measure absolute distance from each day consideration
                ' date and keep the play closest to any of those dates.
                Case Else
                    For Each previousDayTestDate In previousDayConsiderationsUtc

                        For Each playDate1 In chooseArtistReadResults.PreviousPlaysUtc

                            ' Nothing for a Date is its minimum value, so unset play dates are
                            ' skipped.
                            If playDate1 > Nothing Then
                                If artistHistory.PreviousPlayUtc <> Nothing Then
                                    ' Ties and farther plays keep the stored one; distance is
                                    ' absolute, so a play on either side of previousDayTestDate counts.
                                    If Math.Abs((playDate1 - previousDayTestDate).TotalSeconds) >=
                                    artistHistory.PreviousSeparationSecondsFrom(previousDayTestDate) Then
                                        Continue For
                                    End If
                                End If

                                artistHistory.PreviousPlayUtc = playDate1
                            End If
                        Next
                    Next

                    For Each nextDayTestDate In nextDayConsiderationsUtc

                        For Each playDate2 In chooseArtistReadResults.NextPlaysUtc

                            ' Same rule as the earlier side, written as one condition: a play
                            ' replaces the stored one only when it is strictly closer to the
                            ' current next-day date.
                            If playDate2 > Nothing AndAlso (artistHistory.NextPlayUtc = Nothing OrElse
                            Math.Abs((playDate2 - nextDayTestDate).TotalSeconds) < artistHistory.NextSeparationSecondsFrom(nextDayTestDate)) Then
                                artistHistory.NextPlayUtc = playDate2
                            End If
                        Next
                    Next

            End Select

            '### CACHE
            If Not artistHistoryCache Is Nothing Then
                ' Removing and then adding replaces any existing entry. This is written whenever
                ' the database returned results, even if the held hours changed nothing.
                artistHistoryCache.Remove(artistId)
            End If

            If Not artistHistoryCache Is Nothing Then
                artistHistoryCache.Add(artistId, artistHistory)
            End If
        End If

        ' Returns the history marked as coming from the database whether or not the read produced
        ' results.
        Return artistHistory

    End Function

End Class
End Namespace
