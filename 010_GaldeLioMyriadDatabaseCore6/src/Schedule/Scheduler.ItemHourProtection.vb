' Finds, for one candidate item and one hour-protection rule, the nearest play of that item (or of
' its title, album or artist) inside the protected hours, and returns it in an ItemHistoryStruct.
' The rule number decides the history type, which id field of the read parameters is filled, which
' of four history caches is used, and which sequence ranges the protected hours become. Answers
' are then sought in order: the cache, the hours being scheduled in the same run, and finally the
' database through ReadNearestPlaysAsync. Plays found in the scheduling hours or the database are
' written back into the cache, so later checks on the same item can be answered from memory.
Imports System.ComponentModel
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6.Schedule.Rules

Namespace Schedule

Partial Public Class Scheduler
    Implements INotifyPropertyChanged

    ''' <summary>
    ''' Returns a previous and/or next play and a HistorySource telling where the answer came from.
    ''' Returns Unknown without reading anything when a drive-time rule has other than two protected
    ''' hour ranges. The previous- and next-day lists are read only by the adjacent-day and
    ''' last/next weekday/weekend rules. The checker is passed through to the scheduling-hours
    ''' lookups.
    ''' </summary>
    Private Async Function CheckItemHourProtectionAsync(protectionRule As HourProtectionRule, itemId As Integer, itemType As MyriadItemTypes, chooseItemParams As ChooseItemsParams, schedulingTestTimeUtc As DateTime, previousDayConsiderationsUtc As List(Of DateTime), nextDayConsiderationsUtc As List(Of DateTime), protectAgainstHours As List(Of (hourStart As Integer, hourEnd As Integer)), checker As ChooseItemsParams.RelatedItemFinder) As Task(Of ItemHistoryStruct)
        Dim result As New ItemHistoryStruct
        ' Protected hours are local clock hours, so ranges are built from the local date and
        ' converted back to UTC only when turned into sequences.
        Dim schedulingTestTimeLocal = schedulingTestTimeUtc.ToLocalTime
        ' SequenceRanges starts as an empty list so the branches below can add to it. Nearest-play
        ' rules leave it empty and rely on NearestCount instead.
        Dim readParams = New ReadNearestPlaysParams(itemType, _ScheduleStorage.MyriadDatabase, chooseItemParams.StationId, schedulingTestTimeUtc, 1) With {.SequenceRanges = New List(Of (Integer, Integer))}
        ' For nearest-play rules, cache and history stay Nothing, so those rules never read or
        ' write any cache.
        Dim cache As Dictionary(Of Integer, HourProtectionHistory) = Nothing
        Dim history As HourProtectionHistory = Nothing
        ' Three rule families: fixed protected hours on the scheduling day (including drive-time
        ' variants), the same hours on anchor days before and after, and nearest-play rules.
        Select Case protectionRule.RuleNumber
            Case RuleBase.RuleNumberEnum.LinkHourProtection, RuleBase.RuleNumberEnum.SongHourProtection,
                 RuleBase.RuleNumberEnum.SongDriveTimeHourProtection, RuleBase.RuleNumberEnum.SongDriveTimeWeekdayHourProtection, RuleBase.RuleNumberEnum.SongDriveTimeWeekendHourProtection,
                 RuleBase.RuleNumberEnum.SongTitleHourProtection, RuleBase.RuleNumberEnum.SongTitleDriveTimeHourProtection,
                 RuleBase.RuleNumberEnum.SongTitleDriveTimeWeekdayHourProtection, RuleBase.RuleNumberEnum.SongTitleDriveTimeWeekendHourProtection,
                 RuleBase.RuleNumberEnum.SongArtistHourProtection, RuleBase.RuleNumberEnum.SongArtistDriveTimeHourProtection,
                 RuleBase.RuleNumberEnum.SongArtistDriveTimeWeekdayHourProtection, RuleBase.RuleNumberEnum.SongArtistDriveTimeWeekendHourProtection,
                 RuleBase.RuleNumberEnum.SongArtistGroupHourProtection, RuleBase.RuleNumberEnum.SongArtistGroupDriveTimeHourProtection,
                 RuleBase.RuleNumberEnum.SongArtistGroupDriveTimeWeekdayHourProtection, RuleBase.RuleNumberEnum.SongArtistGroupDriveTimeWeekendHourProtection,
                 RuleBase.RuleNumberEnum.SongAlbumHourProtection, RuleBase.RuleNumberEnum.SongAlbumDriveTimeHourProtection,
                 RuleBase.RuleNumberEnum.SongAlbumDriveTimeWeekdayHourProtection, RuleBase.RuleNumberEnum.SongAlbumDriveTimeWeekendHourProtection

                ' Link and song rules share the media item history; artist and artist-group rules
                ' share the artist history and cache.
                Select Case protectionRule.RuleNumber
                    Case RuleBase.RuleNumberEnum.LinkHourProtection, RuleBase.RuleNumberEnum.SongHourProtection, RuleBase.RuleNumberEnum.SongDriveTimeHourProtection, RuleBase.RuleNumberEnum.SongDriveTimeWeekdayHourProtection, RuleBase.RuleNumberEnum.SongDriveTimeWeekendHourProtection
                        readParams.HistoryType = HistoryTypeEnum.MediaItemHourProtection
                        readParams.MediaId = itemId
                        cache = _MediaItemHourProtectionHistoryCache
                        ' TryGetValue leaves history as Nothing when the id has no entry, which
                        ' later code uses to decide whether to create one.
                        cache.TryGetValue(itemId, history)

                    Case RuleBase.RuleNumberEnum.SongTitleHourProtection, RuleBase.RuleNumberEnum.SongTitleDriveTimeHourProtection,
                         RuleBase.RuleNumberEnum.SongTitleDriveTimeWeekdayHourProtection,
                         RuleBase.RuleNumberEnum.SongTitleDriveTimeWeekendHourProtection
                        readParams.HistoryType = HistoryTypeEnum.ItemTitleHourProtection
                        readParams.ItemTitleId = itemId
                        cache = _ItemTitleHourProtectionHistoryCache
                        cache.TryGetValue(itemId, history)

                    Case RuleBase.RuleNumberEnum.SongAlbumHourProtection, RuleBase.RuleNumberEnum.SongAlbumDriveTimeHourProtection,
                         RuleBase.RuleNumberEnum.SongAlbumDriveTimeWeekdayHourProtection,
                         RuleBase.RuleNumberEnum.SongAlbumDriveTimeWeekendHourProtection
                        readParams.HistoryType = HistoryTypeEnum.ItemAlbumHourProtection
                        readParams.ItemAlbumId = itemId
                        cache = _ItemAlbumHourProtectionHistoryCache
                        cache.TryGetValue(itemId, history)

                    Case RuleBase.RuleNumberEnum.SongArtistHourProtection, RuleBase.RuleNumberEnum.SongArtistDriveTimeHourProtection,
                         RuleBase.RuleNumberEnum.SongArtistDriveTimeWeekdayHourProtection,
                         RuleBase.RuleNumberEnum.SongArtistDriveTimeWeekendHourProtection,
                         RuleBase.RuleNumberEnum.SongArtistGroupHourProtection,
                         RuleBase.RuleNumberEnum.SongArtistGroupDriveTimeHourProtection,
                         RuleBase.RuleNumberEnum.SongArtistGroupDriveTimeWeekdayHourProtection,
                         RuleBase.RuleNumberEnum.SongArtistGroupDriveTimeWeekendHourProtection
                        readParams.HistoryType = HistoryTypeEnum.ArtistHourProtection
                        readParams.ArtistId = itemId
                        cache = _ArtistHourProtectionHistoryCache
                        cache.TryGetValue(itemId, history)
                End Select
                'If drivetim get 2 entries, else get hourexpiration
                Select Case protectionRule.RuleNumber
                    Case RuleBase.RuleNumberEnum.SongDriveTimeHourProtection, RuleBase.RuleNumberEnum.SongDriveTimeWeekdayHourProtection, RuleBase.RuleNumberEnum.SongDriveTimeWeekendHourProtection, RuleBase.RuleNumberEnum.SongTitleDriveTimeHourProtection, RuleBase.RuleNumberEnum.SongTitleDriveTimeWeekdayHourProtection, RuleBase.RuleNumberEnum.SongTitleDriveTimeWeekendHourProtection, RuleBase.RuleNumberEnum.SongArtistDriveTimeHourProtection, RuleBase.RuleNumberEnum.SongArtistDriveTimeWeekdayHourProtection, RuleBase.RuleNumberEnum.SongArtistDriveTimeWeekendHourProtection, RuleBase.RuleNumberEnum.SongArtistGroupDriveTimeHourProtection, RuleBase.RuleNumberEnum.SongArtistGroupDriveTimeWeekdayHourProtection, RuleBase.RuleNumberEnum.SongArtistGroupDriveTimeWeekendHourProtection, RuleBase.RuleNumberEnum.SongAlbumDriveTimeHourProtection, RuleBase.RuleNumberEnum.SongAlbumDriveTimeWeekdayHourProtection, RuleBase.RuleNumberEnum.SongAlbumDriveTimeWeekendHourProtection
                        ' A drive-time rule cannot be evaluated without both ranges, so nothing is
                        ' read and the cache is left untouched.
                        If protectAgainstHours.Count <> 2 Then
                            result.HistorySource = HistorySourceEnum.Unknown
                            Return result
                        End If 'atr not ready yet
                        ' The drive-time ranges are computed from the rule, both hour ranges and
                        ' the local test time, and replace the empty list.
                        readParams.SequenceRanges = GetDriveTimeSequenceRanges(protectionRule, protectAgainstHours, schedulingTestTimeLocal)

                    Case Else
                        ' One sequence range per protected hour range on the scheduling day
                        ' itself.
                        For Each drivetimeHourRange In protectAgainstHours
                            Dim startDateTimeLocal = schedulingTestTimeLocal.Date.AddHours(drivetimeHourRange.hourStart)
                            ' The end hour is inclusive: adding 3599 seconds reaches its last
                            ' second. Example: range 7 to 9 gives 07:00:00 to 09:59:59 local on
                            ' the test date.
                            Dim endDateTimeLocal = schedulingTestTimeLocal.Date.AddHours(drivetimeHourRange.hourEnd).AddSeconds(3599)
                            readParams.SequenceRanges.Add((LogItemSequence.GetSequenceBaseFromUtcDateTime(startDateTimeLocal.ToUniversalTime), LogItemSequence.GetSequenceBaseFromUtcDateTime(endDateTimeLocal.ToUniversalTime)))
                        Next
                End Select

            'second check for recurring after the selected date
            Case RuleBase.RuleNumberEnum.LinkAdjacentDayHourProtection, RuleBase.RuleNumberEnum.LinkLastNextWeekdayHourProtection, RuleBase.RuleNumberEnum.LinkLastNextWeekendHourProtection,
                 RuleBase.RuleNumberEnum.SongAdjacentDayHourProtection, RuleBase.RuleNumberEnum.SongLastNextWeekdayHourProtection, RuleBase.RuleNumberEnum.SongLastNextWeekendHourProtection,
                 RuleBase.RuleNumberEnum.SongTitleAdjacentDayHourProtection, RuleBase.RuleNumberEnum.SongTitleLastNextWeekdayHourProtection, RuleBase.RuleNumberEnum.SongTitleLastNextWeekendHourProtection,
                 RuleBase.RuleNumberEnum.SongArtistAdjacentDayHourProtection, RuleBase.RuleNumberEnum.SongArtistLastNextWeekdayHourProtection, RuleBase.RuleNumberEnum.SongArtistLastNextWeekendHourProtection,
                 RuleBase.RuleNumberEnum.SongArtistGroupAdjacentDayHourProtection, RuleBase.RuleNumberEnum.SongArtistGroupLastNextWeekdayHourProtection, RuleBase.RuleNumberEnum.SongArtistGroupLastNextWeekendHourProtection,
                 RuleBase.RuleNumberEnum.SongAlbumAdjacentDayHourProtection, RuleBase.RuleNumberEnum.SongAlbumLastNextWeekdayHourProtection, RuleBase.RuleNumberEnum.SongAlbumLastNextWeekendHourProtection

                ' Same id, history type and cache mapping as the first family, for the anchor-day
                ' rules.
                Select Case protectionRule.RuleNumber
                    Case RuleBase.RuleNumberEnum.LinkAdjacentDayHourProtection, RuleBase.RuleNumberEnum.LinkLastNextWeekdayHourProtection, RuleBase.RuleNumberEnum.LinkLastNextWeekendHourProtection,
                         RuleBase.RuleNumberEnum.SongAdjacentDayHourProtection, RuleBase.RuleNumberEnum.SongLastNextWeekdayHourProtection, RuleBase.RuleNumberEnum.SongLastNextWeekendHourProtection
                        readParams.HistoryType = HistoryTypeEnum.MediaItemHourProtection
                        readParams.MediaId = itemId
                        cache = _MediaItemHourProtectionHistoryCache
                        cache.TryGetValue(itemId, history)

                    Case RuleBase.RuleNumberEnum.SongTitleAdjacentDayHourProtection, RuleBase.RuleNumberEnum.SongTitleLastNextWeekdayHourProtection, RuleBase.RuleNumberEnum.SongTitleLastNextWeekendHourProtection
                        readParams.HistoryType = HistoryTypeEnum.ItemTitleHourProtection
                        readParams.ItemTitleId = itemId
                        cache = _ItemTitleHourProtectionHistoryCache
                        cache.TryGetValue(itemId, history)

                    Case RuleBase.RuleNumberEnum.SongAlbumAdjacentDayHourProtection, RuleBase.RuleNumberEnum.SongAlbumLastNextWeekdayHourProtection, RuleBase.RuleNumberEnum.SongAlbumLastNextWeekendHourProtection
                        readParams.HistoryType = HistoryTypeEnum.ItemAlbumHourProtection
                        readParams.ItemAlbumId = itemId
                        cache = _ItemAlbumHourProtectionHistoryCache
                        cache.TryGetValue(itemId, history)

                    Case RuleBase.RuleNumberEnum.SongArtistAdjacentDayHourProtection, RuleBase.RuleNumberEnum.SongArtistLastNextWeekdayHourProtection, RuleBase.RuleNumberEnum.SongArtistLastNextWeekendHourProtection,
                        RuleBase.RuleNumberEnum.SongArtistGroupAdjacentDayHourProtection, RuleBase.RuleNumberEnum.SongArtistGroupLastNextWeekdayHourProtection, RuleBase.RuleNumberEnum.SongArtistGroupLastNextWeekendHourProtection
                        readParams.HistoryType = HistoryTypeEnum.ArtistHourProtection
                        readParams.ArtistId = itemId
                        cache = _ArtistHourProtectionHistoryCache
                        cache.TryGetValue(itemId, history)

                End Select

                ' Union drops only exact duplicate DateTime values, so two different times on the
                ' same local day still add the same ranges twice. Each anchor gets one range per
                ' protected hour range, so two anchors and two ranges give four. The scheduling
                ' day itself is not added here.
                For Each anchorDate In previousDayConsiderationsUtc.Union(nextDayConsiderationsUtc).ToList

                    ' Anchors arrive in UTC. Converting first makes .Date the local calendar day
                    ' the protected hours belong to.
                    Dim anchorDateLocal = anchorDate.ToLocalTime
                    For Each drivetimeHourRange In protectAgainstHours
                        Dim startDateTimeLocal = anchorDateLocal.Date.AddHours(drivetimeHourRange.hourStart)
                        Dim endDateTimeLocal = anchorDateLocal.Date.AddHours(drivetimeHourRange.hourEnd).AddSeconds(3599)
                        readParams.SequenceRanges.Add((LogItemSequence.GetSequenceBaseFromUtcDateTime(startDateTimeLocal.ToUniversalTime), LogItemSequence.GetSequenceBaseFromUtcDateTime(endDateTimeLocal.ToUniversalTime)))
                    Next

                Next
            ' Nearest-play rules ask the database for the nearest plays regardless of hour, and
            ' filter them by protected hour afterwards.
            Case RuleBase.RuleNumberEnum.LinkNearestPlayHourProtection, RuleBase.RuleNumberEnum.SongNearestPlayHourProtection, RuleBase.RuleNumberEnum.SongTitleNearestPlayHourProtection,
                 RuleBase.RuleNumberEnum.SongArtistNearestPlayHourProtection, RuleBase.RuleNumberEnum.SongArtistGroupNearestPlayHourProtection, RuleBase.RuleNumberEnum.SongAlbumNearestPlayHourProtection

                Select Case protectionRule.RuleNumber
                    Case RuleBase.RuleNumberEnum.LinkNearestPlayHourProtection, RuleBase.RuleNumberEnum.SongNearestPlayHourProtection
                        readParams.HistoryType = HistoryTypeEnum.MediaItemNearestPlayHourProtection
                        readParams.MediaId = itemId
                    Case RuleBase.RuleNumberEnum.SongTitleNearestPlayHourProtection
                        readParams.HistoryType = HistoryTypeEnum.ItemTitleNearestPlayHourProtection
                        readParams.ItemTitleId = itemId
                    Case RuleBase.RuleNumberEnum.SongAlbumNearestPlayHourProtection
                        readParams.HistoryType = HistoryTypeEnum.ItemAlbumNearestPlayHourProtection
                        readParams.ItemAlbumId = itemId
                    Case RuleBase.RuleNumberEnum.SongArtistNearestPlayHourProtection, RuleBase.RuleNumberEnum.SongArtistGroupNearestPlayHourProtection
                        readParams.HistoryType = HistoryTypeEnum.ArtistNearestPlayHourProtection
                        readParams.ArtistId = itemId
                End Select
                ' At least one nearest play is requested, even when the setting is zero or
                ' negative.
                readParams.NearestCount = Max(protectionRule.Settings.NearestPlayCount, 1)
        End Select

        If cache IsNot Nothing AndAlso cache.ContainsKey(itemId) Then
            history = cache(itemId)
            'build a list of sequences contained in the sequence ranges
            If (From drivetimeHourRange In history.KnownHourSequences Select drivetimeHourRange).Any Then
                ' Walks every sequence value in every inclusive range, so the cost grows with
                ' range width. The first cached play found decides the result. A miss here does
                ' not prove there was no play: it falls through to the other sources.
                For Each record In readParams.SequenceRanges.ToList
                    For hourRecord = record.Item1 To record.Item2
                        Dim lastPlayDateUtcOfRecord = history.GetHourPlay(hourRecord)
                        ' Nothing is the default Date, so this tests that the cache holds a real
                        ' play for that hour sequence.
                        If lastPlayDateUtcOfRecord > Nothing Then
                            result.HistoryLastCheckedDateUtc = schedulingTestTimeUtc
                            result.HistorySource = HistorySourceEnum.FromCache
                            ' A play exactly at the test time is treated as a next play.
                            If lastPlayDateUtcOfRecord < schedulingTestTimeUtc Then
                                result.PreviousPlayUtc = lastPlayDateUtcOfRecord
                            Else
                                result.NextPlayUtc = lastPlayDateUtcOfRecord
                            End If
                            Return result
                        End If
                    Next
                Next
            End If
        End If

        ' Without related scheduling hours the method goes straight to the database read.
        If chooseItemParams.RelatedSchedulingHours IsNot Nothing Then
            ' Stays True only when every range is fully covered by the hours being scheduled.
            Dim allRemoved = True
            Select Case readParams.HistoryType
                ' Nearest-play rules have no ranges. Every play in the related hours is fetched
                ' and then filtered by the local hour of its sequence base.
                Case HistoryTypeEnum.MediaItemNearestPlayHourProtection, HistoryTypeEnum.ItemTitleNearestPlayHourProtection, HistoryTypeEnum.ArtistNearestPlayHourProtection, HistoryTypeEnum.ItemAlbumNearestPlayHourProtection
                    'so scheduled  hour prior to protected hour will block play
                    allRemoved = False
                    Dim playsInSameHourAsProtectionHour = chooseItemParams.GetItemPlaysFromRelatedSchedulingHours(itemType, checker)
                    If playsInSameHourAsProtectionHour.HasItems Then
                        If cache IsNot Nothing Then
                            If history Is Nothing Then
                                history = New HourProtectionHistory(itemId)
                                cache.Add(itemId, history)
                            End If
                            For Each pastPlay In playsInSameHourAsProtectionHour
                                history.AddOrUpdateHourPlay(pastPlay.EstimatedStartDateTimeUtc)
                            Next
                        End If
                        ' The first play whose local hour passes IsInRange for any protected range
                        ' decides the result and returns at once. If none pass, allRemoved is
                        ' False, so the database read follows.
                        For Each pastPlay In playsInSameHourAsProtectionHour
                            For Each hourRecord In protectAgainstHours
                                Dim pastPlayLocal As Date = pastPlay.SequenceBaseDateTimeUtc.ToLocalTime
                                ' The hour test uses the sequence base time, while previous/next
                                ' classification and the stored value use the estimated start.
                                If IsInRange(pastPlayLocal.Hour, hourRecord.hourStart, hourRecord.hourEnd) Then
                                    If pastPlay.EstimatedStartDateTimeUtc < schedulingTestTimeUtc Then 'issue whether this should be pastplay.sequencebase or pastplay.estimated start
                                        If result.PreviousPlayUtc = Nothing OrElse pastPlay.SequenceBaseDateTimeUtc > result.PreviousPlayUtc Then result.PreviousPlayUtc = pastPlay.EstimatedStartDateTimeUtc
                                    Else
                                        If result.NextPlayUtc = Nothing OrElse pastPlay.EstimatedStartDateTimeUtc < result.NextPlayUtc Then result.NextPlayUtc = pastPlay.EstimatedStartDateTimeUtc
                                    End If
                                    result.HistoryLastCheckedDateUtc = schedulingTestTimeUtc
                                    result.HistorySource = HistorySourceEnum.FromSchedulingHours
                                    Return result
                                End If
                            Next
                        Next
                    End If

                ' Range-based rules: ranges fully inside the hours being scheduled are dropped
                ' from the database read, because the scheduling run already knows their plays.
                Case Else
                    ' The loop runs over a copy because ranges are removed from the original while
                    ' it iterates.
                    Dim rangesCopy = readParams.SequenceRanges.ToList
                    For Each seqRange In rangesCopy
                        ' A range is removed only when both its first and last sequence lie in the
                        ' related hours. A partly covered range is kept for the database read.
                        If chooseItemParams.RelatedSchedulingHoursContainsSequence(seqRange.Item1) AndAlso chooseItemParams.RelatedSchedulingHoursContainsSequence(seqRange.Item2) Then
                            readParams.SequenceRanges.Remove(seqRange)
                        Else
                            allRemoved = False
                        End If
                        ' Plays are looked up for every range, whether or not it was removed.
                        Dim playsInScheduleRange = chooseItemParams.GetItemPlaysFromRelatedSchedulingHours(seqRange.Item1, seqRange.Item2, itemType, checker)
                        If playsInScheduleRange.HasItems Then
                            If cache IsNot Nothing Then
                                If history Is Nothing Then
                                    history = New HourProtectionHistory(itemId)
                                    cache.Add(itemId, history)
                                End If
                                For Each pastPlay In playsInScheduleRange
                                    history.AddOrUpdateHourPlay(pastPlay.EstimatedStartDateTimeUtc)
                                Next
                            End If

                            result.HistoryLastCheckedDateUtc = schedulingTestTimeUtc
                            result.HistorySource = HistorySourceEnum.FromSchedulingHours
                            ' Only the first play returned for the range is used. Which one that
                            ' is depends on the order GetItemPlaysFromRelatedSchedulingHours
                            ' returns.
                            Dim firstPlay = playsInScheduleRange.First
                            If firstPlay.EstimatedStartDateTimeUtc < schedulingTestTimeUtc Then 'issue whether this should be pastplay.sequencebase or pastplay.estimated start
                                result.PreviousPlayUtc = firstPlay.EstimatedStartDateTimeUtc
                            Else
                                result.NextPlayUtc = firstPlay.EstimatedStartDateTimeUtc
                            End If
                            Return result
                        End If
                    Next
                    ' Every range was covered and none held a play, so the scheduling hours answer
                    ' "no play" and no database read is made.
                    If Not readParams.SequenceRanges.HasItems Then
                        result.HistoryLastCheckedDateUtc = schedulingTestTimeUtc
                        result.HistorySource = HistorySourceEnum.FromSchedulingHours
                        Return result
                    End If
            End Select
            If allRemoved Then
                result.HistoryLastCheckedDateUtc = schedulingTestTimeUtc
                result.HistorySource = HistorySourceEnum.FromSchedulingHours
                Return result
            End If
        End If
        ' The source and check time are set before the read, so a read that finds nothing still
        ' reports FromDatabase with no plays.
        result.HistoryLastCheckedDateUtc = schedulingTestTimeUtc
        result.HistorySource = HistorySourceEnum.FromDatabase
        ' Only the ranges not covered by the scheduling hours reach the read.
        Dim readTask = ReadNearestPlaysAsync(readParams, chooseItemParams.SilentMode)
        Dim history_ = Await readTask

        ' A Nothing history leaves the result with only its source and check time.
        If history_ IsNot Nothing Then
            Select Case history_.HistoryType
                ' Keeps the latest previous play and the earliest next play whose local hour falls
                ' in any protected range. Example: with range 7 to 9, previous plays at 14:10 and
                ' 08:15 local give 08:15, provided IsInRange accepts 8 and not 14.
                Case HistoryTypeEnum.MediaItemNearestPlayHourProtection, HistoryTypeEnum.ItemTitleNearestPlayHourProtection, HistoryTypeEnum.ArtistNearestPlayHourProtection, HistoryTypeEnum.ItemAlbumNearestPlayHourProtection
                    For Each pastPlay In history_.PreviousPlaysUtc
                        For Each hourRecord In protectAgainstHours
                            Dim pastPlayLocal As Date = pastPlay.ToLocalTime
                            If IsInRange(pastPlayLocal.Hour, hourRecord.hourStart, hourRecord.hourEnd) Then
                                If result.PreviousPlayUtc = Nothing OrElse pastPlay > result.PreviousPlayUtc Then result.PreviousPlayUtc = pastPlay
                            End If
                        Next
                    Next
                    For Each pastPlay In history_.NextPlaysUtc
                        For Each hourRecord In protectAgainstHours
                            Dim pastPlayLocal As Date = pastPlay.ToLocalTime
                            If IsInRange(pastPlayLocal.Hour, hourRecord.hourStart, hourRecord.hourEnd) Then
                                If result.NextPlayUtc = Nothing OrElse pastPlay < result.NextPlayUtc Then result.NextPlayUtc = pastPlay
                            End If
                        Next
                    Next
                    ' Nearest-play results are not cached, so each check reads the database again.
                    Return result
                Case Else
                    ' Here the database was queried only within the protected ranges, so any
                    ' returned play counts. All returned plays, previous and next, are stored in
                    ' the cache for later checks.
                    If history_.PreviousPlaysUtc.HasItems OrElse history_.NextPlaysUtc.HasItems Then
                        If cache IsNot Nothing Then
                            If history Is Nothing Then
                                history = New HourProtectionHistory(itemId)
                                cache.Add(itemId, history)
                            End If
                            For Each pastPlay In history_.PreviousPlaysUtc
                                history.AddOrUpdateHourPlay(pastPlay)
                            Next
                            For Each pastPlay In history_.NextPlaysUtc
                                history.AddOrUpdateHourPlay(pastPlay)
                            Next
                        End If
                        ' The first entry of each list is taken. Which play that is depends on the
                        ' order ReadNearestPlaysAsync returns.
                        If history_.PreviousPlaysUtc.HasItems Then result.PreviousPlayUtc = history_.PreviousPlaysUtc.FirstOrDefault
                        If history_.NextPlaysUtc.HasItems Then result.NextPlayUtc = history_.NextPlaysUtc.FirstOrDefault
                    End If
            End Select
        End If
        Return result
    End Function

End Class

End Namespace
