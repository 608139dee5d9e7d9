' Applies the artist-group separation rules to a candidate category item while scheduling. The
' single function first picks the media item being tested: a packet's next item, or the category
' item's own media info. It then builds the reference dates for the rule variant. For each group
' of each of the item's artists, it merges the member histories returned by
' CheckArtistSeparationAsync into one group history, reusing and refreshing the shared
' _ArtistGroupHistoryCache only for the plain group rule. The merged previous and next plays are
' compared against the separation, and the first violation rejects the item.
Imports System.Data.SqlClient
Imports GaldeLio.Common6
Imports GaldeLio.Common6.Utils
Imports GaldeLio.Directory6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadCore6.Interfaces
Imports GaldeLio.MyriadDatabaseCore6.Coordinator
Imports GaldeLio.MyriadDatabaseCore6.Artist
Imports GaldeLio.MyriadDatabaseCore6.Events
Imports GaldeLio.MyriadDatabaseCore6.Schedule.Rules
Imports GaldeLio.MyriadDatabaseCore6.Schedule.Rules.RuleBase
Imports GaldeLio.MyriadDatabaseCore6.TimeBlocks
Imports GaldeLio.MyriadDatabaseCore6.Collection
Imports GaldeLio.MyriadDatabaseCore6.Discovery
Imports GaldeLio.MyriadDatabaseCore6.Presentation
Imports GaldeLio.MyriadMediaEngineCore6
Namespace Schedule


Partial Public Class Scheduler
    Implements System.ComponentModel.INotifyPropertyChanged

    ''' <summary>
    ''' Returns True when the item may be scheduled under this rule and False on the first group
    ''' violation. When a violation is found and chooseItemParams asks for it, a RejectedItem is
    ''' added to rejectedItems. For a non-breakable rule the item is also flagged as hard rejected.
    ''' </summary>
    Private Async Function CheckItemAgainstArtistGroupHistoryAsync(sepRule As SeparationRule, selectedCatItem As CategoryItem, itemType As MyriadItemTypes,
                                                                   ByVal chooseItemParams As ChooseItemsParams, rejectedItems As List(Of RejectedItem),
                                                                    schedulingTestTimeUtc As Date, schedulePlusMode As Boolean, passNumber As Integer) As Task(Of Boolean)
        Dim result = True
        Dim separation = sepRule.Settings.Separation
        ' The separation in seconds is the single threshold used by every previous/next comparison
        ' below.
        Dim topSeparation As Double = separation.TotalSeconds
        ' A zero or negative separation disables the rule, so the item passes without any history
        ' lookup.
        If separation <= TimeSpan.Zero Then
            Return result
        End If
        ' The rule is only evaluated in schedule-plus mode; otherwise the item passes unchecked.
        If schedulePlusMode = False Then
            Return result
        End If

        ' Resolve media ID and artist IDs (same for both packet and regular items)
        Dim evalItem As MediaItemInfo = Nothing
        Dim mediaItem As SchedulingMediaPacketItemInfo = Nothing
        ' A negative MediaId with a non-empty packet means the item is a packet, so the artists of
        ' the packet item chosen by GetNextPacketItemIndex are tested. With no packet, the
        ' null-conditional makes the condition false and the item's own media info is used.
        If selectedCatItem.MediaInfo.MediaId < 0 AndAlso selectedCatItem.MediaPacket?.Items.HasItems Then
            Dim indx = selectedCatItem.MediaPacket.GetNextPacketItemIndex()
            mediaItem = selectedCatItem.MediaPacket.Items(indx)
        End If
        evalItem = If(mediaItem, selectedCatItem.MediaInfo)
        Dim mediaId = evalItem.MediaId
        Dim artistIds = evalItem.ArtistIds
        ' By default each reference list holds only the test time, so the plain group rule
        ' measures previous and next plays from the slot itself.
        Dim adjacentDateUtc As List(Of Date) = New List(Of Date) From {schedulingTestTimeUtc}
        Dim nextAdjacentPlayUtc As List(Of Date) = New List(Of Date) From {schedulingTestTimeUtc}
        Dim reinsertionHistoryCache As Dictionary(Of Integer, ItemHistoryStruct) = Nothing
        Dim reinsertionArtistHistoryCache As Dictionary(Of Integer, ItemHistoryStruct) = Nothing
        Select Case sepRule.RuleNumber
            Case RuleNumberEnum.SongArtistGroupSeparation
                ' Only the plain group separation rule shares the instance caches. The other
                ' variants leave both caches Nothing, so every group is recomputed and nothing is
                ' stored for them.
                reinsertionHistoryCache = Me._ArtistGroupHistoryCache
                reinsertionArtistHistoryCache = Me._ArtistHistoryCache
            Case RuleNumberEnum.SongArtistGroupAdjacentDaySeparation
                If schedulePlusMode = False Then
                    Return result
                End If
                reinsertionHistoryCache = Nothing
                reinsertionArtistHistoryCache = Nothing
                adjacentDateUtc.Clear()
                nextAdjacentPlayUtc.Clear()
                ' Both bounds are clamped to at least 1. For example, StartNumberOfDays 0 and
                ' EndNumberOfDays 2 give days 1..2, so the lists become test-1d, test-2d and
                ' test+1d, test+2d.
                Dim minDay = Max(sepRule.Settings.StartNumberOfDays, 1)
                Dim maxDay = Max(sepRule.Settings.EndNumberOfDays, 1)
                For day As Integer = minDay To maxDay
                    Dim nextDate = schedulingTestTimeUtc.AddDays(-1 * day)
                    adjacentDateUtc.Add(nextDate)
                    Dim followingDate = schedulingTestTimeUtc.AddDays(day)
                    nextAdjacentPlayUtc.Add(followingDate)
                Next
            Case RuleNumberEnum.SongArtistGroupLastNextWeekdaySeparation
                If schedulePlusMode = False Then
                    Return result
                End If
                ' The weekday is read from the local time of the UTC test time, so a slot near
                ' midnight is classified by its local day.
                Dim day = schedulingTestTimeUtc.ToLocalTime().DayOfWeek
                ' Weekend slots are outside this weekday rule and pass immediately.
                If IsWeekend(day) = True Then
                    Return result
                End If

                'Create a list of the previous and following days
                reinsertionHistoryCache = Nothing
                reinsertionArtistHistoryCache = Nothing
                adjacentDateUtc.Clear()
                nextAdjacentPlayUtc.Clear()

                'Add previous and next days
                adjacentDateUtc.Add(schedulingTestTimeUtc.GetPreviousWeekday())
                ' Only one reference date each way is checked: the previous weekday and the next
                ' weekday relative to the test time.
                nextAdjacentPlayUtc.Add(schedulingTestTimeUtc.GetNextWeekday())

            Case RuleNumberEnum.SongArtistGroupLastNextWeekendSeparation
                If schedulePlusMode = False Then
                    Return result
                End If
                Dim day As DayOfWeek = schedulingTestTimeUtc.ToLocalTime().DayOfWeek()
                ' Weekday slots are outside this weekend rule and pass immediately.
                If IsWeekend(day) = False Then
                    Return result
                End If

                'Create a list of the previous and following days
                reinsertionHistoryCache = Nothing
                reinsertionArtistHistoryCache = Nothing
                adjacentDateUtc.Clear()
                nextAdjacentPlayUtc.Clear()

                'Add previous and next days
                adjacentDateUtc.Add(schedulingTestTimeUtc.GetPreviousWeekendDay())
                ' Only one reference date each way is checked: the previous weekend day and the
                ' next weekend day relative to the test time.
                nextAdjacentPlayUtc.Add(schedulingTestTimeUtc.GetNextWeekendDay())

            Case RuleNumberEnum.SongArtistGroupNearestPlaySeparation
                If schedulePlusMode = False Then
                    Return result
                End If
                reinsertionHistoryCache = Nothing
                reinsertionArtistHistoryCache = Nothing
                ' The count is clamped to at least 1 and written back into the rule settings, so
                ' the change persists on the rule object for later calls.
                sepRule.Settings.NearestPlayCount = Max(sepRule.Settings.NearestPlayCount, 1)
                ' Both reference lists are emptied. The nearest-play branches below compare the
                ' relative separation values of the history instead of looping over dates.
                adjacentDateUtc.Clear()
                nextAdjacentPlayUtc.Clear()
            Case Else
        End Select


        ' A group shared by several of the item's artists is visited once per artist. Under the
        ' plain rule, later visits may be served from the cache just filled.
        For Each artistId In artistIds
            Dim artistGroups As List(Of ArtistGroupInfo) = Nothing
            ' Get the artist groups for the artist
            If Me._ArtistGroupMembership.TryGetValue(artistId, artistGroups) Then
                For Each ag In artistGroups
                    Dim artistGroupHistory As New ItemHistoryStruct
                    Dim perform As Boolean = False
                    ' The group history is rebuilt when there is no cache (any non-plain variant),
                    ' when the group has no cache entry, or when the cached entry is stale.
                    If reinsertionHistoryCache Is Nothing Then
                        perform = True
                    ElseIf reinsertionHistoryCache.ContainsKey(ag.ArtistGroupId) = False Then
                        perform = True
                    Else
                        artistGroupHistory = reinsertionHistoryCache(ag.ArtistGroupId)
                        ' A cached entry is reused only if IsDateNear accepts its last-check time
                        ' against the test time within half the separation. For a 3600 s rule that
                        ' window is 1800 s. Otherwise the entry is replaced with a fresh struct.
                        If (IsDateNear(artistGroupHistory.HistoryLastCheckedDateUtc, schedulingTestTimeUtc, separation.TotalSeconds / 2) = False) Then
                            perform = True
                            'array entry is being replaced
                            artistGroupHistory = New ItemHistoryStruct
                        Else
                            'still good, but mark as such
                            artistGroupHistory.HistorySource = HistorySourceEnum.FromCache
                        End If
                    End If
                    If perform = True Then
                        ' Check item separation for this entry

                        ' For each artist group member
                        For Each agm In ag.Artists
                            ' Each member artist's history is taken from
                            ' CheckArtistSeparationAsync using the same reference dates. The
                            ' artist cache passed in is Nothing for the non-plain variants.
                            Dim artistHistory As ItemHistoryStruct = Await Me.CheckArtistSeparationAsync(sepRule, agm.ArtistId, itemType, chooseItemParams, schedulingTestTimeUtc, adjacentDateUtc, nextAdjacentPlayUtc, reinsertionArtistHistoryCache)
                            ' Metrics are counted per member check, including checks that return
                            ' no history, and are keyed by where the history came from.
                            Me.SchedulingMetrics.AddCheckedItemSeparationToMetrics(sepRule.RuleNumber, artistHistory.HistorySource) 'Increment the separation check counter based on the source of the check
                            ' A default last-check date means the member has no usable history, so
                            ' it neither stamps nor changes the group entry.
                            If artistHistory.HistoryLastCheckedDateUtc = Nothing Then
                                Continue For
                            End If
                            ' The test time is stamped as the group's last-check time once any
                            ' member has history. This stamp enables evaluation below and is what
                            ' later cache reuse compares against.
                            If artistGroupHistory.HistoryLastCheckedDateUtc = Nothing Then
                                artistGroupHistory.HistoryLastCheckedDateUtc = schedulingTestTimeUtc
                            End If
                            ' The group keeps the latest previous play of any member.
                            If artistHistory.PreviousPlayUtc > artistGroupHistory.PreviousPlayUtc Then
                                artistGroupHistory.PreviousPlayUtc = artistHistory.PreviousPlayUtc
                            End If
                            ' The group keeps the earliest upcoming next play. For example, with a
                            ' group next play of 09:00 and a test time of 10:00, a member's 12:00
                            ' replaces it because 09:00 is before the test time. A later member's
                            ' 11:00 then replaces 12:00 because it is earlier.
                            If artistHistory.NextPlayUtc > Nothing AndAlso (artistGroupHistory.NextPlayUtc = Nothing OrElse artistGroupHistory.NextPlayUtc < schedulingTestTimeUtc OrElse artistHistory.NextPlayUtc < artistGroupHistory.NextPlayUtc) Then
                                artistGroupHistory.NextPlayUtc = artistHistory.NextPlayUtc
                            End If
                        Next
                        ' The old entry is removed before adding because Dictionary.Add throws on
                        ' an existing key. The rebuilt entry is stored even if no member had
                        ' history.
                        If reinsertionHistoryCache IsNot Nothing Then
                            reinsertionHistoryCache.Remove(ag.ArtistGroupId)
                        End If
                        If reinsertionHistoryCache IsNot Nothing Then
                            reinsertionHistoryCache.Add(ag.ArtistGroupId, artistGroupHistory)
                        End If
                    End If

                    ' Groups where no member had history have no last-check stamp and are skipped,
                    ' so they cannot reject the item.
                    If artistGroupHistory.HistoryLastCheckedDateUtc <> Nothing Then
                        If artistGroupHistory.PreviousPlayUtc > Nothing Then
                            ' Check separation from previous play date
                            Select Case sepRule.RuleNumber
                                Case RuleNumberEnum.SongArtistGroupNearestPlaySeparation
                                    ' The nearest-play variant rejects when the stored relative
                                    ' separation exists and is strictly below the threshold. The
                                    ' date-based branch rejects at equality as well.
                                    If artistGroupHistory.PreviousPlayRelativeSeparationSeconds.HasValue = True AndAlso artistGroupHistory.PreviousPlayRelativeSeparationSeconds.Value < topSeparation Then
                                        If chooseItemParams.ReturnRejectedItems Then
                                            ' The rejection records the group id and the
                                            ' conflicting previous play time, not the member
                                            ' artist's.
                                            AddToRejectedItems(rejectedItems, New RejectedItem(chooseItemParams.StationId, itemType, mediaId, sepRule.RuleNumber, passNumber, ag.ArtistGroupId, artistGroupHistory.PreviousPlayUtc))
                                        End If
                                        If ___BRDebug.DebugMode >= DebugMode.Debug Then Append2(DebugMode.Debug, $"Rejected {selectedCatItem.ToString()} on {sepRule.RuleNumber} (Previous Nearest Play) {artistGroupHistory.PreviousPlayUtc.ToLocalTime()}")
                                        ' Non-breakable rules set AlreadyHardRejected on the item
                                        ' itself, a flag that remains after this call returns.
                                        If sepRule.IsBreakable = False Then
                                            selectedCatItem.AlreadyHardRejected = True
                                        End If
                                        result = False
                                        ' The first violation returns at once, so the remaining
                                        ' groups and artists are not examined or cached on this
                                        ' call.
                                        Return result
                                    End If
                                Case Else
                                    ' Each reference date is tried in turn: only the test time for
                                    ' the plain rule, or each earlier day or weekday/weekend day
                                    ' for the adjacent variants. Any one date within the
                                    ' separation fails the item.
                                    For Each adjacentDay In adjacentDateUtc
                                        ' The comparison uses <=, so a previous play exactly one
                                        ' separation away still fails.
                                        If artistGroupHistory.PreviousSeparationSecondsFrom(adjacentDay) <= topSeparation Then
                                            Append($"Failed due to PreviousPlay {artistGroupHistory.PreviousPlayUtc.ToString()}")
                                            If chooseItemParams.ReturnRejectedItems Then
                                                AddToRejectedItems(rejectedItems, New RejectedItem(chooseItemParams.StationId, itemType, mediaId, sepRule.RuleNumber, passNumber, ag.ArtistGroupId, artistGroupHistory.PreviousPlayUtc))
                                            End If
                                            If ___BRDebug.DebugMode >= DebugMode.Debug Then Append2(DebugMode.Debug, $"Rejected {selectedCatItem.ToString()} on {sepRule.RuleNumber} (Previous Play) {artistGroupHistory.PreviousPlayUtc.ToLocalTime()}")
                                            If sepRule.IsBreakable = False Then
                                                selectedCatItem.AlreadyHardRejected = True
                                            End If
                                            result = False
                                            Return result
                                        End If
                                    Next
                            End Select
                        End If
                        ' The next-play check mirrors the previous-play check and runs only when a
                        ' later play is known for the group.
                        If artistGroupHistory.NextPlayUtc > Nothing Then
                            ' Check separation from next play date
                            Select Case sepRule.RuleNumber
                                Case RuleNumberEnum.SongArtistGroupNearestPlaySeparation
                                    ' As with previous plays, nearest-play rejection uses the
                                    ' stored relative value and a strict comparison.
                                    If artistGroupHistory.NextPlayRelativeSeparationSeconds.HasValue = True AndAlso artistGroupHistory.NextPlayRelativeSeparationSeconds.Value < topSeparation Then
                                        If chooseItemParams.ReturnRejectedItems Then
                                            AddToRejectedItems(rejectedItems, New RejectedItem(chooseItemParams.StationId, itemType, mediaId, sepRule.RuleNumber, passNumber, ag.ArtistGroupId, artistGroupHistory.NextPlayUtc))
                                        End If
                                        If ___BRDebug.DebugMode >= DebugMode.Debug Then Append2(DebugMode.Debug, $"Rejected {selectedCatItem.ToString()} on {sepRule.RuleNumber} (Next Nearest Play) {artistGroupHistory.NextPlayUtc.ToLocalTime()}")
                                        If sepRule.IsBreakable = False Then
                                            selectedCatItem.AlreadyHardRejected = True
                                        End If
                                        result = False
                                        Return result
                                    End If
                                Case Else
                                    ' The forward reference dates are the test time itself for the
                                    ' plain rule, or the following days for the adjacent variants.
                                    ' The list is empty for nearest play.
                                    For Each nextAdjacentDay In nextAdjacentPlayUtc
                                        ' Equality again counts as a violation, matching the
                                        ' previous-play loop.
                                        If artistGroupHistory.NextSeparationSecondsFrom(nextAdjacentDay) <= topSeparation Then
                                            Append($"Failed due to NextPlay {artistGroupHistory.NextPlayUtc.ToString()}")
                                            If chooseItemParams.ReturnRejectedItems Then
                                                AddToRejectedItems(rejectedItems, New RejectedItem(chooseItemParams.StationId, itemType, mediaId, sepRule.RuleNumber, passNumber, ag.ArtistGroupId, artistGroupHistory.NextPlayUtc))
                                            End If
                                            If ___BRDebug.DebugMode >= DebugMode.Debug Then Append2(DebugMode.Debug, $"Rejected {selectedCatItem.ToString()} on {sepRule.RuleNumber} (Next Play) {artistGroupHistory.NextPlayUtc.ToLocalTime()}")
                                            If sepRule.IsBreakable = False Then
                                                selectedCatItem.AlreadyHardRejected = True
                                            End If
                                            result = False
                                            Return result
                                        End If
                                    Next
                            End Select
                        End If
                    End If
                Next
            End If
        Next
        ' Reached only when no group of any artist violated the separation, so the item passes
        ' this rule.
        Return result
    End Function
End Class
End Namespace
