' Decides whether a scheduling candidate breaks an artist-group hour protection rule, and returns
' False when it does. The check runs only in Schedule Plus mode, and only when the slot's local
' hour is one of the rule's primary hours. The rule number sets which days are compared: the same
' day, adjacent days, the previous and next weekday or weekend day, drive-time windows, or nearest
' play. For each of the item's artists found in _ArtistGroupMembership, each group is tested first
' against the shared _ArtistGroupHourProtectionHistoryCache over precomputed sequence ranges. If
' that finds nothing, each member artist is checked through CheckItemHourProtectionAsync, and any
' play found is written back into the cache.
Imports System.ComponentModel
Imports System.Runtime.CompilerServices
Imports System.Windows.Threading
Imports GaldeLio.Common6
Imports GaldeLio.Common6.Config
Imports GaldeLio.HardCoreClient6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6.Schedule
Imports GaldeLio.MyriadDatabaseCore6.Schedule.Maintenance
Imports GaldeLio.MyriadDatabaseCore6.Schedule.Rules
Imports GaldeLio.MyriadDatabaseCore6.Settings
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadPublicData.Core
Imports Newtonsoft.Json
Imports OpenAI

Namespace Schedule

    Partial Public Class Scheduler
        Implements INotifyPropertyChanged

#Region " Properties "

#End Region

#Region " Methods & Functions "

        ''' <summary>
        ''' Returns True when the item passes. It returns False as soon as one group yields a play,
        ''' after optionally recording a RejectedItem and, for unbreakable rules, marking the item
        ''' hard-rejected.
        ''' </summary>
        Private Async Function CheckItemAgainstArtistGroupHourProtectionAsync(ByVal protectionRule As HourProtectionRule, ByVal selectedCatItem As CategoryItem, ByVal itemType As MyriadItemTypes, ByVal chooseItemParams As ChooseItemsParams, ByVal rejectedItems As List(Of RejectedItem),
                                                                       ByVal schedulingTestTimeUtc As DateTime, ByVal schedulePlusMode As Boolean, ByVal passNumber As Integer) As Task(Of Boolean)

            'Ensure we have the artist groups that each artist in the 
            'item artist group is currently assigned to within the Scheduler ' _ArtistGroupMembership
            Dim bSuccess As Boolean = True

            ' hourCache and sequenceRanges stay Nothing until the first artist with group
            ' membership is reached; they are then filled once and reused for every later artist
            ' in the loop.
            Dim hourCache As Dictionary(Of Integer, HourProtectionHistory) = Nothing
            Dim secondaryHours As List(Of (Integer, Integer)) = Nothing
            Dim referenceLocalDate As DateTime
            Dim referenceDatesForSelectedItem As List(Of DateTime) = Nothing
            Dim referenceDatesForSchedulePlus As List(Of DateTime) = Nothing
            Dim sequenceRanges As List(Of (Integer, Integer)) = Nothing
            Dim nextPlayUtc As DateTime

            ' Outside Schedule Plus mode the rule is not evaluated, so every item passes.
            If Not schedulePlusMode Then
                Return bSuccess
            End If

            ' With no primary hours configured, nothing is protected and the item passes.
            Dim schedulePlusHours As List(Of Integer) = protectionRule.Settings.PrimaryHours
            If Not HasItems(schedulePlusHours) Then
                Return bSuccess
            End If

            ' Hour membership is tested in local time, so a slot whose local hour is 7 is checked
            ' only when 7 is listed in PrimaryHours.
            referenceLocalDate = schedulingTestTimeUtc.ToLocalTime()
            If Not schedulePlusHours.Contains(referenceLocalDate.Hour) Then
                Return bSuccess
            End If

            Dim schedulingMediaPacketItemInfo As SchedulingMediaPacketItemInfo = Nothing
            ' A negative MediaId with a non-empty packet means the candidate is a media packet;
            ' the packet item due to play next is checked instead of the packet itself.
            If selectedCatItem.MediaInfo.MediaId < 0 AndAlso selectedCatItem.MediaPacket IsNot Nothing AndAlso HasItems(selectedCatItem.MediaPacket.Items) Then
                Dim nextPacketItemIndex As Integer = selectedCatItem.MediaPacket.GetNextPacketItemIndex()
                schedulingMediaPacketItemInfo = selectedCatItem.MediaPacket.Items.Item(nextPacketItemIndex)
            End If
            Dim mediaItemInfo As MediaItemInfo = If(schedulingMediaPacketItemInfo, selectedCatItem.MediaInfo)

            ' Both lists start with just the test time, and the plain
            ' SongArtistGroupHourProtection case keeps them that way, so its windows lie on the
            ' test day only.
            referenceDatesForSelectedItem = New List(Of DateTime) From {schedulingTestTimeUtc}
            referenceDatesForSchedulePlus = New List(Of DateTime) From {schedulingTestTimeUtc}
            ' Protected windows are the secondary hour ranges when the rule has them, otherwise
            ' the primary hours grouped into ranges; each pair is read below as a start hour and
            ' an end hour.
            secondaryHours = If(protectionRule.HasSecondaryHours, protectionRule.Settings.GetSecondaryHoursInRanges(), protectionRule.Settings.GetPrimaryHoursInRanges())

            Select Case protectionRule.RuleNumber
                Case RuleBase.RuleNumberEnum.SongArtistGroupAdjacentDayHourProtection
                    If schedulePlusMode Then
                        referenceDatesForSelectedItem.Clear()
                        referenceDatesForSchedulePlus.Clear()
                        ' Both bounds are clamped to at least 1, so day 0 is never included. For
                        ' example, Start 1 and End 3 give test time minus 1 to 3 days for history
                        ' and plus 1 to 3 days for Schedule Plus. If Start exceeds End, the loop
                        ' never runs and both lists stay empty.
                        For daysToAdd As Integer = Max(protectionRule.Settings.StartNumberOfDays, 1) To Max(protectionRule.Settings.EndNumberOfDays, 1)
                            referenceDatesForSelectedItem.Add(schedulingTestTimeUtc.AddDays(-1 * daysToAdd))
                            referenceDatesForSchedulePlus.Add(schedulingTestTimeUtc.AddDays(daysToAdd))
                        Next
                    Else
                        Return bSuccess
                    End If
                Case RuleBase.RuleNumberEnum.SongArtistGroupLastNextWeekdayHourProtection
                    If schedulePlusMode Then
                        Dim referenceLocalDateTime As DateTime = schedulingTestTimeUtc.ToLocalTime
                        ' The weekday rule passes everything on weekend days; otherwise it
                        ' compares only with the previous and next weekday, found in local time
                        ' and converted back to UTC.
                        If referenceLocalDateTime.DayOfWeek.IsWeekend Then
                            Return bSuccess
                        End If
                        referenceDatesForSelectedItem.Clear()
                        referenceDatesForSchedulePlus.Clear()
                        referenceDatesForSelectedItem.Add(referenceLocalDateTime.GetPreviousWeekday.ToUniversalTime)
                        referenceDatesForSchedulePlus.Add(referenceLocalDateTime.GetNextWeekday.ToUniversalTime)
                    Else
                        Return bSuccess
                    End If
                Case RuleBase.RuleNumberEnum.SongArtistGroupLastNextWeekendHourProtection
                    If schedulePlusMode Then
                        Dim referenceLocalDateTime As DateTime = schedulingTestTimeUtc.ToLocalTime
                        ' Mirror of the weekday case: this rule applies only on weekend days.
                        If Not referenceLocalDateTime.DayOfWeek.IsWeekend Then
                            Return bSuccess
                        End If
                        referenceDatesForSelectedItem.Clear()
                        referenceDatesForSchedulePlus.Clear()
                        referenceDatesForSelectedItem.Add(referenceLocalDateTime.GetPreviousWeekendDay.ToUniversalTime)
                        referenceDatesForSchedulePlus.Add(referenceLocalDateTime.GetNextWeekendDay.ToUniversalTime)
                    Else
                        Return bSuccess
                    End If
                Case RuleBase.RuleNumberEnum.SongArtistGroupNearestPlayHourProtection
                    If schedulePlusMode Then
                        ' This writes back into the rule's settings, so a NearestPlayCount of 0
                        ' becomes 1 for this and any later use of the same rule object. With empty
                        ' lists and no sequence ranges built below, this rule is decided by
                        ' CheckItemHourProtectionAsync alone.
                        protectionRule.Settings.NearestPlayCount = Max(protectionRule.Settings.NearestPlayCount, 1)
                        referenceDatesForSelectedItem.Clear()
                        referenceDatesForSchedulePlus.Clear()
                    Else
                        Return bSuccess
                    End If
                Case RuleBase.RuleNumberEnum.SongArtistGroupDriveTimeHourProtection,
                     RuleBase.RuleNumberEnum.SongArtistGroupDriveTimeWeekdayHourProtection,
                     RuleBase.RuleNumberEnum.SongArtistGroupDriveTimeWeekendHourProtection

                    ' Drive-time rules drop the reference dates; their windows come from
                    ' GetDriveTimeSequenceRanges instead.
                    If schedulePlusMode Then
                        referenceDatesForSelectedItem.Clear()
                        referenceDatesForSchedulePlus.Clear()
                    Else
                        Return bSuccess
                    End If
                Case RuleBase.RuleNumberEnum.SongArtistGroupHourProtection
            End Select


            sequenceRanges = Nothing
            hourCache = Nothing

            ' Artists with no group membership are skipped, so an item none of whose artists
            ' belongs to a group passes.
            For Each artistId As Integer In mediaItemInfo.ArtistIds
                Dim artistGroupInfos As List(Of ArtistGroupInfo) = Nothing
                If Not _ArtistGroupMembership.TryGetValue(artistId, artistGroupInfos) Then
                    Continue For
                End If

                Select Case protectionRule.RuleNumber
                    Case RuleBase.RuleNumberEnum.SongArtistGroupNearestPlayHourProtection
                        'No Pre-caching for Song/Artist group hour protection
                    Case RuleBase.RuleNumberEnum.SongArtistGroupDriveTimeHourProtection, RuleBase.RuleNumberEnum.SongArtistGroupDriveTimeWeekdayHourProtection, RuleBase.RuleNumberEnum.SongArtistGroupDriveTimeWeekendHourProtection
                        ' Ranges are built only on the first pass, because hourCache is assigned
                        ' at the same moment and is no longer Nothing afterwards.
                        If hourCache Is Nothing Then
                            'Use ArtistGroup Protection History
                            hourCache = _ArtistGroupHourProtectionHistoryCache
                            'Create the list of date ranges accounting for the selected item's play dates
                            sequenceRanges = GetDriveTimeSequenceRanges(protectionRule, secondaryHours, referenceLocalDate)
                        End If

                    Case Else
                        If hourCache Is Nothing Then
                            'Use ArtistGroup Protection History
                            hourCache = _ArtistGroupHourProtectionHistoryCache
                            'Create the list of date ranges accounting for the selected item's play dates
                            Dim referenceDates As List(Of DateTime) = referenceDatesForSelectedItem.Union(referenceDatesForSchedulePlus).ToList
                            sequenceRanges = New List(Of (Integer, Integer))
                            For Each referenceDate As DateTime In referenceDates
                                Dim localReferenceDate As DateTime = referenceDate.ToLocalTime
                                For Each hourPair As (Integer, Integer) In secondaryHours
                                    Dim hourProtectionStartLocal As DateTime = localReferenceDate.Date.AddHours(hourPair.Item1)
                                    Dim hourProtectionEndLocal As DateTime = localReferenceDate.Date.AddHours(hourPair.Item2)
                                    ' Adding 3599 seconds moves the end to the last second of the
                                    ' end hour. For example, pair (6, 9) covers 06:00:00 to
                                    ' 09:59:59 local that day, converted to UTC before becoming
                                    ' sequence bases.
                                    Dim hourProtectionEndLocalWithSeconds As DateTime = hourProtectionEndLocal.AddSeconds(3599)
                                    sequenceRanges.Add((LogItemSequence.GetSequenceBaseFromUtcDateTime(hourProtectionStartLocal.ToUniversalTime), LogItemSequence.GetSequenceBaseFromUtcDateTime(hourProtectionEndLocalWithSeconds.ToUniversalTime)))
                                Next
                            Next
                        End If
                End Select

                ' Any value other than MinValue after a group's checks causes an immediate
                ' rejection at the end of that group's iteration.
                nextPlayUtc = DateTime.MinValue
                Dim nextPlaySource As HistorySourceEnum = HistorySourceEnum.Unknown
                For Each artistGroupInfo As ArtistGroupInfo In artistGroupInfos
                    Dim passesHourProtection As Boolean = True
                    Dim hourProtectionHistory As HourProtectionHistory = Nothing
                    ' The cache is consulted only when ranges exist and the group's entry has
                    ' known hour sequences, so the nearest-play rule always skips this step.
                    If HasItems(sequenceRanges) AndAlso hourCache IsNot Nothing AndAlso hourCache.TryGetValue(artistGroupInfo.ArtistGroupId, hourProtectionHistory) AndAlso hourProtectionHistory.KnownHourSequences.Any Then
                        'Check Each Hour for the Date Range;
                        'This can potentially be up to 14 days or 336 items
                        For Each dateRange As (Integer, Integer) In sequenceRanges.ToList
                            ' Every sequence value between the two bases, inclusive, is probed;
                            ' the first one with a recorded play ends both loops and fails the
                            ' group.
                            For hourSequence As Integer = dateRange.Item1 To dateRange.Item2
                                Dim previousPlay As DateTime = hourProtectionHistory.GetHourPlay(hourSequence)

                                If previousPlay > DateTime.MinValue Then
                                    'We found a play that is within the hour range; no need to check further
                                    nextPlayUtc = previousPlay
                                    nextPlaySource = HistorySourceEnum.FromArtistGroupCache
                                    SchedulingMetrics.AddCheckedItemHourProtectionToMetrics(protectionRule.RuleNumber, nextPlaySource)
                                    passesHourProtection = False
                                    Exit For
                                End If
                            Next
                            'Cancels the Outer Loop
                            If Not passesHourProtection Then
                                Exit For
                            End If
                        Next
                    End If

                    ' When the cache found nothing or had no usable entry, each member artist is
                    ' checked with a filter that matches related items listing that artist.
                    If passesHourProtection Then

                        For Each artistInfo As ArtistInfo In artistGroupInfo.Artists

                            'if we reach this point, either we don't have any exact hour 
                            'play history items within the hour protection, OR the element is simply missing from the cache
                            'Just do the normal way;
                            'hour protection history may still be incomplete; Check against DB for relevant hour
                            'There will always be a play in the artist group cache; No need to check DB for hours outside interval
                            'Ensure that the previous play is taken from the DB if not in cache; As well as the next play if not in cache, 
                            'and find lesser previous or greater next

                            Dim groupArtistId As Integer = artistInfo.ArtistId
                            Dim itemHistory As ItemHistoryStruct = Await CheckItemHourProtectionAsync(protectionRule, groupArtistId, itemType, chooseItemParams, schedulingTestTimeUtc,
                                                                                                      referenceDatesForSelectedItem, referenceDatesForSchedulePlus, secondaryHours,
                                                                                                      Function(relatedItem) relatedItem.ArtistIds.Contains(groupArtistId))

                            SchedulingMetrics.AddCheckedItemHourProtectionToMetrics(protectionRule.RuleNumber, itemHistory.HistorySource)

                            ' A MinValue check date is treated as no result, so that artist
                            ' contributes nothing and the next member is tried.
                            If itemHistory.HistoryLastCheckedDateUtc <> DateTime.MinValue Then
                                'Check its result to the nextPlayDate
                                nextPlaySource = itemHistory.HistorySource

                                ' A previous play later than the one held is taken at once.
                                ' Otherwise a next play is taken if none is held or it is earlier.
                                ' Either way the remaining members are not checked.
                                If itemHistory.PreviousPlayUtc > nextPlayUtc Then
                                    nextPlayUtc = itemHistory.PreviousPlayUtc
                                    Exit For
                                End If

                                If itemHistory.NextPlayUtc > DateTime.MinValue Then
                                    If nextPlayUtc = DateTime.MinValue OrElse itemHistory.NextPlayUtc < nextPlayUtc Then
                                        nextPlayUtc = itemHistory.NextPlayUtc
                                        Exit For
                                    End If
                                End If
                            End If
                        Next

                        ' The play found is written into the shared cache entry, so later checks
                        ' of this group can hit it in the cache. When the group had no entry,
                        ' nothing is stored.
                        If hourProtectionHistory IsNot Nothing AndAlso nextPlayUtc > DateTime.MinValue Then
                            hourProtectionHistory.AddOrUpdateHourPlay(nextPlayUtc)
                        End If

                    End If

                    If nextPlayUtc <> DateTime.MinValue Then
                        If chooseItemParams.ReturnRejectedItems Then
                            ' Rejected items are recorded only when the caller asked for them,
                            ' tagged with the group id and the conflicting play time.
                            AddToRejectedItems(rejectedItems, New RejectedItem(chooseItemParams.StationId, itemType, mediaItemInfo.MediaId, protectionRule.RuleNumber _
                                                                               , passNumber, artistGroupInfo.ArtistGroupId, nextPlayUtc))
                        End If
                        If ___BRDebug.DebugMode >= DebugMode.Debug Then
                            ___BRDebug.Append2(DebugMode.Debug, $"Rejected {selectedCatItem.ToString} on {protectionRule.RuleNumber} (Nearest Play) {nextPlayUtc.ToLocalTime}")
                        End If

                        ' Unbreakable rules also flag the item as hard-rejected on the shared
                        ' CategoryItem, beyond this call's False result.
                        If Not protectionRule.IsBreakable Then
                            selectedCatItem.AlreadyHardRejected = True
                        End If

                        bSuccess = False
                        Return bSuccess

                    End If
                Next

            Next

            ' Reached only when no artist group of any of the item's artists produced a
            ' conflicting play.
            Return bSuccess

        End Function

#End Region

    End Class

End Namespace
