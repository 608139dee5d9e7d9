' Checks whether a category item chosen for scheduling breaks one of the artist separation rules,
' and loads the station's scheduling state from the database. The history check picks the
' reference dates and history cache for the rule, asks CheckArtistSeparationAsync for each
' artist's nearest previous and next plays, and rejects the item when any play falls inside the
' rule's separation. The loader runs first: it sets IsSchedulePlusEnabled, which the checks
' receive as schedulePlusMode and which controls whether media packets and artist groups are read.
' It also fills the default station rules and their caches and builds the artist-to-group index.
Imports System.ComponentModel
Imports System.Runtime.CompilerServices
Imports System.Windows

Imports GaldeLio.Common6
Imports GaldeLio.Common6.UI
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadCore6.Rules
Imports GaldeLio.MyriadDatabaseCore6.Schedule.A2MatrixScheduling
Imports GaldeLio.MyriadDatabaseCore6.Schedule.Adapters
Imports GaldeLio.MyriadDatabaseCore6.Schedule.AppGlobals
Imports GaldeLio.MyriadDatabaseCore6.Schedule.Rules
Imports GaldeLio.MyriadDatabaseCore6.Stations
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadPublicData.Core
Namespace Schedule
Partial Public Class Scheduler : Implements INotifyPropertyChanged

#Region "Member Calls Artist History Separation"

#Region "CheckItemAgainstArtistHistoryAsync"

    ''' <summary>
    ''' Returns True when no artist of the item breaks the rule. A failure sets the result to False,
    ''' adds a RejectedItem when the caller asked for them, and marks the item AlreadyHardRejected
    ''' when the rule cannot be broken.
    ''' </summary>
    Private Async Function CheckItemAgainstArtistHistoryAsync(sepRule As SeparationRule,
                                                              selectedCatItem As CategoryItem,
                                                              itemType As MyriadItemTypes,
                                                              chooseItemParams As ChooseItemsParams,
                                                              rejectedItems As List(Of RejectedItem),
                                                              schedulingTestTimeUtc As Date,
                                                              schedulePlusMode As Boolean,
                                                              passNumber As Integer) As Task(Of Boolean)

        Dim itemOk As Boolean = True
        Dim separationSeconds As Double = sepRule.Settings.Separation.TotalSeconds
        ' A zero or negative separation turns the rule off, so history is never read.
        If separationSeconds <= 0 Then Return itemOk

        Dim mediaPacketItem As SchedulingMediaPacketItemInfo = Nothing
        ' A negative MediaId with a non-empty packet means the packet's next item supplies the
        ' media id and artists checked below. Otherwise the item's own MediaInfo is used.
        If selectedCatItem.MediaInfo.MediaId < 0 AndAlso selectedCatItem.MediaPacket?.Items.HasItems Then
            Dim nextItemIdx = selectedCatItem.MediaPacket.GetNextPacketItemIndex
            mediaPacketItem = selectedCatItem.MediaPacket.Items(nextItemIdx)
        End If
        Dim itemInfo = If(mediaPacketItem, selectedCatItem.MediaInfo)

        Dim mediaId As Integer = itemInfo.MediaId 'JIC
        Dim artistIds As List(Of Integer) = itemInfo.ArtistIds

        ' By default both lists hold only the test time, so plain artist separation measures the
        ' distance from the slot itself.
        Dim previousDatesUtc As List(Of Date) = New List(Of Date) From {schedulingTestTimeUtc}
        Dim nextDatesUtc As List(Of Date) = New List(Of Date) From {schedulingTestTimeUtc}
        Dim cacheToUse As Dictionary(Of Integer, ItemHistoryStruct) = Nothing
        ' Only SongArtistSeparation uses the artist history cache. Every other rule passes
        ' Nothing, and each Schedule Plus rule passes the item at once when not in Schedule Plus
        ' mode.
        Select Case sepRule.RuleNumber
            Case RuleBase.RuleNumberEnum.SongArtistSeparation
                cacheToUse = _ArtistHistoryCache
            Case RuleBase.RuleNumberEnum.SongArtistAdjacentDaySeparation
                If Not schedulePlusMode Then Return itemOk
                cacheToUse = Nothing
                previousDatesUtc.Clear()
                nextDatesUtc.Clear()
                ' Both ends are raised to at least 1, so the same day is never a reference date.
                ' Example: start 0 and end 3 give dates 1, 2 and 3 days either side. If start ends
                ' up above end, the lists stay empty and the date checks below find nothing.
                Dim startN = Max(sepRule.Settings.StartNumberOfDays, 1)
                Dim endN = Max(sepRule.Settings.EndNumberOfDays, 1)
                For i = startN To endN
                    previousDatesUtc.Add(schedulingTestTimeUtc.AddDays(-i))
                    nextDatesUtc.Add(schedulingTestTimeUtc.AddDays(i))
                Next
            Case RuleBase.RuleNumberEnum.SongArtistLastNextWeekdaySeparation
                If Not schedulePlusMode Then Return itemOk
                ' The weekday rule applies only when the local day of the test time is a weekday.
                ' It compares against the previous and next weekdays.
                If schedulingTestTimeUtc.ToLocalTime.DayOfWeek.IsWeekend Then Return itemOk
                cacheToUse = Nothing
                previousDatesUtc.Clear()
                nextDatesUtc.Clear()
                previousDatesUtc.Add(schedulingTestTimeUtc.GetPreviousWeekday)
                nextDatesUtc.Add(schedulingTestTimeUtc.GetNextWeekday)
            Case RuleBase.RuleNumberEnum.SongArtistLastNextWeekendSeparation
                If Not schedulePlusMode Then Return itemOk
                ' The reverse of the weekday case: only weekend slots are checked, against the
                ' previous and next weekend days.
                If Not schedulingTestTimeUtc.ToLocalTime.DayOfWeek.IsWeekend Then Return itemOk
                cacheToUse = Nothing
                previousDatesUtc.Clear()
                nextDatesUtc.Clear()
                previousDatesUtc.Add(schedulingTestTimeUtc.GetPreviousWeekendDay)
                nextDatesUtc.Add(schedulingTestTimeUtc.GetNextWeekendDay)
            Case RuleBase.RuleNumberEnum.SongArtistNearestPlaySeparation
                If Not schedulePlusMode Then Return itemOk
                cacheToUse = Nothing
                ' The count is written back into the rule's settings, so the minimum of 1 also
                ' holds for later calls. The date lists are emptied because this rule reads
                ' relative separations from the history instead.
                sepRule.Settings.NearestPlayCount = Max(sepRule.Settings.NearestPlayCount, 1)
                previousDatesUtc.Clear()
                nextDatesUtc.Clear()
            Case Else : '... no action    
        End Select

        ' Each artist is checked on its own. For most rules, a failure only ends the inner date
        ' loop, so later artists and the next-play check still run and can add more rejected
        ' items.
        For Each artistId As Integer In artistIds
            Dim history As ItemHistoryStruct = Await CheckArtistSeparationAsync(sepRule, artistId, itemType, chooseItemParams, schedulingTestTimeUtc, previousDatesUtc, nextDatesUtc, cacheToUse)
            ' Metrics are recorded for every artist checked, whether it passes or fails.
            SchedulingMetrics.AddCheckedItemSeparationToMetrics(sepRule.RuleNumber, history.HistorySource)

            ' A history never checked (MinValue) counts as a pass for this artist. So does a
            ' MinValue previous or next play, which skips that side.
            If history.HistoryLastCheckedDateUtc <> Date.MinValue Then
                If history.PreviousPlayUtc > Date.MinValue Then
                    Select Case sepRule.RuleNumber
                        Case RuleBase.RuleNumberEnum.SongArtistNearestPlaySeparation
                            ' Nearest play uses a strict comparison: with a 3600-second
                            ' separation, a relative gap of exactly 3600 passes, while the
                            ' date-based rules below reject at 3600. Its Exit For leaves the
                            ' artist loop, skipping the next-play check and any remaining artists.
                            If history.PreviousPlayRelativeSeparationSeconds.HasValue AndAlso
                               history.PreviousPlayRelativeSeparationSeconds.Value < separationSeconds Then
                                If chooseItemParams.ReturnRejectedItems Then AddToRejectedItems(rejectedItems, New RejectedItem(chooseItemParams.StationId, itemType, mediaId, sepRule.RuleNumber, passNumber, artistId, history.PreviousPlayUtc))
                                If _BRDebug.DebugMode >= DebugMode.Extra Then _BRDebug.Append2(DebugMode.Extra, $"Rejected {selectedCatItem} on {sepRule.RuleNumber} (Previous Nearest Play) {history.PreviousPlayUtc.ToLocalTime}")
                                If Not sepRule.IsBreakable Then selectedCatItem.AlreadyHardRejected = True
                                itemOk = False
                                Exit For
                            End If
                        Case Else
                            For Each previousDateChecking In previousDatesUtc
                                ' Each reference date is tested in turn, and the first one within
                                ' the separation rejects the item.
                                If history.PreviousSeparationSecondsFrom(previousDateChecking) <= separationSeconds Then
                                    _BRDebug.Append($"Failed due to PreviousPlay {history.PreviousPlayUtc.ToString}", DebugMode.Extra)
                                    If chooseItemParams.ReturnRejectedItems Then AddToRejectedItems(rejectedItems, New RejectedItem(chooseItemParams.StationId, itemType, mediaId, sepRule.RuleNumber, passNumber, artistId, history.PreviousPlayUtc))
                                    If _BRDebug.DebugMode >= DebugMode.Extra Then _BRDebug.Append2(DebugMode.Extra, $"Rejected {selectedCatItem} on {sepRule.RuleNumber} (Previous Play) {history.PreviousPlayUtc.ToLocalTime}")
                                    If Not sepRule.IsBreakable Then selectedCatItem.AlreadyHardRejected = True
                                    itemOk = False
                                    Exit For
                                End If
                            Next
                    End Select
                End If
                If history.NextPlayUtc > Date.MinValue Then
                    Select Case sepRule.RuleNumber
                        Case RuleBase.RuleNumberEnum.SongArtistNearestPlaySeparation
                            If history.NextPlayRelativeSeparationSeconds.HasValue AndAlso
                               history.NextPlayRelativeSeparationSeconds.Value < separationSeconds Then
                                If chooseItemParams.ReturnRejectedItems Then AddToRejectedItems(rejectedItems, New RejectedItem(chooseItemParams.StationId, itemType, mediaId, sepRule.RuleNumber, passNumber, artistId, history.NextPlayUtc))
                                If _BRDebug.DebugMode >= DebugMode.Extra Then _BRDebug.Append2(DebugMode.Extra, $"Rejected {selectedCatItem} on {sepRule.RuleNumber} (Next Nearest Play) {history.NextPlayUtc.ToLocalTime}")
                                If Not sepRule.IsBreakable Then selectedCatItem.AlreadyHardRejected = True
                                itemOk = False
                                Exit For
                            End If
                        Case Else
                            For Each nextrDateChecking In nextDatesUtc
                                ' Same test as the previous-play loop, measured forward from each
                                ' next reference date.
                                If history.NextSeparationSecondsFrom(nextrDateChecking) <= separationSeconds Then
                                    _BRDebug.Append($"Failed due to NextPlay {history.NextPlayUtc.ToString}", DebugMode.Extra)
                                    If chooseItemParams.ReturnRejectedItems Then AddToRejectedItems(rejectedItems, New RejectedItem(chooseItemParams.StationId, itemType, mediaId, sepRule.RuleNumber, passNumber, artistId, history.NextPlayUtc))
                                    If _BRDebug.DebugMode >= DebugMode.Extra Then _BRDebug.Append2(DebugMode.Extra, $"Rejected {selectedCatItem} on {sepRule.RuleNumber} (Next Play) {history.NextPlayUtc.ToLocalTime}")
                                    If Not sepRule.IsBreakable Then selectedCatItem.AlreadyHardRejected = True
                                    itemOk = False
                                    Exit For
                                End If
                            Next
                    End Select
                End If
            End If
        Next
        ' True only if no check above set itemOk to False.
        Return itemOk
    End Function

#End Region
#End Region

#Region "Load and Save Scheduling Info"

#Region "LoadFromDatabaseAsync"

    ''' <summary>
    ''' Returns False when there is no storage object or the artist group read reports a failure,
    ''' and True otherwise. The Schedule Plus flag is read first because the packet reads, the
    ''' default rules and the artist groups below depend on it.
    ''' </summary>
    Public Async Function LoadFromDatabaseAsync(forceAllRulesToBeBreakable As Boolean, silentMode As Boolean) As Task(Of Boolean)

        _BRDebug.EnterMethod2()

        If _ScheduleStorage Is Nothing Then
            _BRDebug.ExitMethod2(, "Failed, no Storage object")
            Return False
        End If

        ' This flag is what the history check receives as schedulePlusMode, and without it the
        ' Schedule Plus separation rules never apply.
        Me.IsSchedulePlusEnabled = Await _ScheduleStorage.MyriadDatabase.IsStationFeatureEnabledAsync(_StationId, EnablerCodeFeaturesFlags.SchedulePlus)

        _BRDebug.Append($"SchedulePlusEnabled: '{Me.IsSchedulePlusEnabled}'")

        ' A single Random is shared by every packet read in this load.
        Dim R As New Random
        Dim itemTypesToRead As MediaItemTypes() = {MediaItemTypes.Song, MediaItemTypes.Link}
        For Each mediaItemType In itemTypesToRead
            Dim itemType As MyriadItemTypes = mediaItemType
            ' The previous and next adjacent information is reset for both songs and links, with
            ' the matching field chosen by item type.
            InitialiseAdjacentInformation(If(mediaItemType = MediaItemTypes.Song,
                                            _PreviousSongInformation,
                                            _PreviousLinkInformation), itemType)
            InitialiseAdjacentInformation(If(mediaItemType = MediaItemTypes.Song,
                                            _NextSongInformation,
                                            _NextLinkInformation), itemType)
            ' Packets for an item type are read only once, while MediaPackets has no entry for it,
            ' and only with Schedule Plus on.
            If Me.IsSchedulePlusEnabled AndAlso Not MediaPackets.ContainsKey(itemType) Then
                Await ReadDeckPacketItemsAsync(mediaItemType, _StationId, Nothing, R, silentMode)
            End If
        Next

        _DefaultStationRules = Await _ScheduleStorage.ReadDefaultStationRulesAsync(_StationId, silentMode)

        If _DefaultStationRules Is Nothing Then
            ' When no default rules are stored, new rules are built for the station, shaped by the
            ' Schedule Plus flag.
            _DefaultStationRules = _ScheduleStorage.GetNewStationRules(_StationId, Me.IsSchedulePlusEnabled, False)
        End If
        _BRDebug.Append($"Default StationRules: '{_DefaultStationRules.RulesName}'")

        ' Both caches are emptied so rules from an earlier load do not survive. The default rules
        ' are seeded under their RulesReference.
        _StationRulesCache.Clear()
        _StationRulesCache.Add(_DefaultStationRules.RulesReference, _DefaultStationRules)

        _PerClockStationRulesCache.Clear()

        ' Only the default rule sets are changed here. Once every song and link category rule is
        ' breakable, a separation failure under them never sets AlreadyHardRejected.
        If (_DefaultStationRules IsNot Nothing) AndAlso forceAllRulesToBeBreakable Then
            For Each songRuleSet In _DefaultStationRules.SongCategoriesRuleSet.Values
                For Each rule In songRuleSet.Rules
                    rule.IsBreakable = True
                Next
            Next
            For Each linkRuleSet In _DefaultStationRules.LinkCategoriesRuleSet.Values
                For Each rule In linkRuleSet.Rules
                    rule.IsBreakable = True
                Next
            Next
        End If

        'NB Artist Groups ONLY read if Schedule Plus is enabled
        If Me.IsSchedulePlusEnabled Then
            Dim result = Await _ScheduleStorage.MyriadDatabase.Media.ReadAllArtistGroupsAsync(False, True)
            ' A non-empty failure message stops the load and returns False, after an exclamation
            ' box unless silentMode is set. The artist groups and membership index keep their
            ' earlier contents.
            If result?.FailOrExceptionMessage > "" Then
                If Not silentMode Then MessageBox.Show($"{result.FailOrExceptionMessage()}", GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Exclamation)
                _BRDebug.ExitMethod2()
                Return False
            End If
            _ArtistGroups = result.Result
            ' The index maps each artist id to every group listing it, so an artist in two groups
            ' appears in both lists, and a group listing an artist twice adds that group twice.
            _ArtistGroupMembership.Clear()
            For Each artistGrp In _ArtistGroups
                For Each artist In artistGrp.Artists
                    Dim artistGrps As List(Of ArtistGroupInfo) = Nothing
                    If Not _ArtistGroupMembership.TryGetValue(artist.ArtistId, artistGrps) Then
                        artistGrps = New List(Of ArtistGroupInfo)
                        _ArtistGroupMembership.Add(artist.ArtistId, artistGrps)
                    End If
                    artistGrps.Add(artistGrp)
                Next
            Next

        End If

        ' The debug exit is logged on both the success path and the artist group failure path.
        _BRDebug.ExitMethod2()

        Return True

    End Function

#End Region

#End Region

End Class
End Namespace
