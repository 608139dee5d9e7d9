' Builds the list of candidate songs for a virtual song category and tests scheduling candidates
' against hour protection rules, as part of the Scheduler class. GetVirtualCategoryItemsAsync runs
' one advanced media search, with the station's configured categories and attributes as two
' attribute groups, and wraps each hit as a CategoryItem. CheckItemAgainstHourProtectionAsync
' works only in schedule plus mode and only when the test time falls in a primary hour. It picks
' the ids to check from the rule area and the dates to compare from the rule number, then hands
' each id to CheckItemHourProtectionAsync. It may change the rule's NearestPlayCount and the
' candidate's AlreadyHardRejected flag.
Imports System.ComponentModel
Imports System.Runtime.CompilerServices
Imports GaldeLio.Common6.Generic
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6.Media
Imports GaldeLio.MyriadDatabaseCore6.Media.Cart.MusicLibraries
Imports GaldeLio.MyriadDatabaseCore6.Schedule
Imports GaldeLio.MyriadDatabaseCore6.Schedule.Rules
Imports GaldeLio.MyriadDatabaseCore6.Stations
Imports GaldeLio.MyriadDatabaseCore6.Tables.Shared
Imports GaldeLio.MyriadMediaEngineCore6
Imports Newtonsoft.Json

Namespace Schedule
Partial Public Class Scheduler
    Implements INotifyPropertyChanged

#Region " Methods: Choose Item "

#Region " Methods: Choose Item: Virtual Category "

    ''' <summary>
    ''' Returns all items for the Virtual Song category.
    ''' </summary>
    ''' <param name="stationRules"></param>
    ''' <param name="hourUtc"></param>
    ''' <returns></returns>
    Friend Async Function GetVirtualCategoryItemsAsync(stationRules As StationRules, hourUtc As DateTime) As Task(Of List(Of CategoryItem))
        ' An empty list is returned when there are no rules or no configured categories, so
        ' callers never receive Nothing.
        Dim results As New List(Of CategoryItem)
        If stationRules Is Nothing Then
            Return results
        End If
        If Not stationRules.Settings.VirtualSongCategoryCategories.HasItems Then
            Return results
        End If
        ' The same station attributes id goes into the search, into every ItemAttribute and into
        ' every CategoryItem, so attribute lookups all resolve against one station's attribute
        ' set.
        Dim stationAttributesId = Me._ScheduleStorage.MyriadDatabase.GetStationAttributesId(stationRules.StationId)
        ' The search is limited to songs that are not scheduling-inhibited, with date and hour
        ' restrictions evaluated at hourUtc, and it returns attributes and scheduling-after dates
        ' with each item.
        Dim searchParams = New SearchMediaParams With {
            .AdvancedMode = True,
            .StationId = stationRules.StationId,
            .AttributesStationId = stationAttributesId,
            .UseItemType = True,
            .ItemType = MediaItemTypes.Song,
            .UseSchedulingInhibited = True,
            .SchedulingInhibited = False,
            .BypassDateHourRestrictions = False,
            .DateHourRestrictionsDateUtc = hourUtc,
            .AdditionalInfo = MediaItemAdditionalInfoEnum.includeAttributes Or MediaItemAdditionalInfoEnum.includeSchedulingAfterDate,
            .LimitNumberOfResults = 0
        }

        ' Most-rested ordering is measured from the hour being scheduled, for this station only;
        ' it also decides below whether the results are shuffled.
        If stationRules.Settings.SortSongVirtualCategoryByMostRested Then
            searchParams.UseOrderByMostRested = True
            searchParams.OrderByMostRestedFromDateTimeUtc = hourUtc
            searchParams.OrderByMostRestedStationID = stationRules.StationId
        End If

        ' The two attribute groups are built separately, categories first and then other
        ' attributes, and passed as AlternativeAttributes; the attribute group is added even when
        ' it has no entries.
        Dim alternativeAttributes = New List(Of List(Of ItemAttribute))
        Dim categoryList = New List(Of ItemAttribute)
        For Each item In stationRules.Settings.VirtualSongCategoryCategories
            categoryList.Add(New ItemAttribute(stationAttributesId, item.AttributeType, 0, item.AttributeNumber))
        Next
        alternativeAttributes.Add(categoryList)

        Dim attributeList = New List(Of ItemAttribute)
        For Each item In stationRules.Settings.VirtualSongCategoryAttributes
            attributeList.Add(New ItemAttribute(stationAttributesId, item.AttributeType, 0, item.AttributeNumber))
        Next
        alternativeAttributes.Add(attributeList)

        searchParams.AlternativeAttributes = alternativeAttributes

        Dim searchResults = Await Me._ScheduleStorage.MyriadDatabase.Media.SearchMediaAsync(searchParams)
        If searchResults?.Items?.HasItems = True Then
            ' With most-rested ordering the database order is kept, so the most rested songs stay
            ' first; otherwise the hits are shuffled, so the candidate order changes from call to
            ' call.
            Dim randomizeList As IList(Of MediaItem) = If(stationRules.Settings.SortSongVirtualCategoryByMostRested, searchResults.Items, searchResults.Items.RandomizeList)
            For Each selectedItem In randomizeList
                Dim categoryItem = New CategoryItem(selectedItem, stationAttributesId)
                results.Add(categoryItem)
            Next
        End If

        Return results
    End Function

#End Region

    ''' <summary>
    ''' Checks an item against Hour Protection rules.
    ''' </summary>
    Private Async Function CheckItemAgainstHourProtectionAsync(
                                       protectionRule As HourProtectionRule,
                                       selectedCatItem As CategoryItem,
                                       itemType As MyriadItemTypes,
                                       chooseItemParams As ChooseItemsParams,
                                       rejectedItems As List(Of RejectedItem),
                                       schedulingTestTimeUtc As DateTime,
                                       schedulePlusMode As Boolean,
                                       passNumber As Integer) As Task(Of Boolean)

        ' Starts as True and is returned unchanged whenever the rule does not apply: schedule plus
        ' mode is off, no primary hours are set, or the local hour is not a primary hour.
        Dim results As Boolean = True
        If schedulePlusMode Then
            Dim hoursInput As List(Of Integer) = protectionRule.Settings.PrimaryHours
            If hoursInput.HasItems Then
                ' Primary hours are compared with the local hour. For example, with primary hours
                ' {7, 8} and a test time of 07:30 local, Hour is 7 and the rule is checked.
                Dim hourLocal As Date = schedulingTestTimeUtc.ToLocalTime
                If hoursInput.Contains(hourLocal.Hour) Then
                    Dim packetItem As SchedulingMediaPacketItemInfo = Nothing
                    ' A negative MediaId with packet items means the candidate is a packet, so the
                    ' item at the packet's next index is checked instead of the packet itself.
                    If selectedCatItem.MediaInfo.MediaId < 0 AndAlso selectedCatItem.MediaPacket?.Items.HasItems = True Then
                        packetItem = selectedCatItem.MediaPacket.Items(selectedCatItem.MediaPacket.GetNextPacketItemIndex)
                    End If
                    Dim mediaInfo As MediaItemInfo = If(packetItem, selectedCatItem.MediaInfo)
                    Dim mediaId = mediaInfo.MediaId
                    Dim itemTitleId = mediaInfo.ItemTitleId
                    Dim artistIds = mediaInfo.ArtistIds
                    Dim albumId = mediaInfo.AlbumId

                    ' By default both the past and future comparison lists hold only the test
                    ' time; the day-based rule cases below clear them and fill them with their own
                    ' dates.
                    Dim checkDateTimesUtcList As New List(Of Date) From
                                {
                                    schedulingTestTimeUtc
                                }
                    Dim targetDateTimesUtcList As New List(Of Date) From
                                {
                                    schedulingTestTimeUtc
                                }

                    ' Each id in allItemIds is checked separately, and relatedItemFinder decides
                    ' whether a logged play matches that id. Both stay empty or Nothing for a rule
                    ' area not listed below, so the loop is skipped and the item passes.
                    Dim allItemIds As New List(Of Integer)
                    Dim relatedItemFinder As Func(Of LogItem, Integer, Boolean) = Nothing

                    ' Secondary hour ranges are used when the rule has them, but most rule-number
                    ' cases below replace this with the primary ranges.
                    Dim hourProtectionHoursInRangeArray As List(Of (Integer, Integer)) = If(protectionRule.HasSecondaryHours, protectionRule.Settings.GetSecondaryHoursInRanges(), protectionRule.Settings.GetPrimaryHoursInRanges())
                    Select Case RuleBase.GetRuleArea(protectionRule.RuleNumber)
                        Case RuleBase.RuleAreaEnum.LinkRules, RuleBase.RuleAreaEnum.SongRules
                            allItemIds.Add(mediaId)
                            relatedItemFinder = Function(play, id) play.MediaId = id
                        Case RuleBase.RuleAreaEnum.SongTitleRules
                            allItemIds.Add(itemTitleId)
                            relatedItemFinder = Function(play, id) play.ItemTitleId = id
                        Case RuleBase.RuleAreaEnum.SongAlbumRules
                            ' An album id of 0 means the item has no album, so album rules cannot
                            ' reject it.
                            If albumId = 0 Then Return True
                            allItemIds.Add(albumId)
                            ' Plays without a loaded MediaItem count as album 0. They therefore
                            ' never match a real album id.
                            relatedItemFinder = Function(play, id) If(play.MediaItem?.AlbumId, 0) = id
                        Case RuleBase.RuleAreaEnum.SongArtistRules, RuleBase.RuleAreaEnum.SongArtistGroupRules
                            ' Artist rules check every artist on the item, so one protected artist
                            ' is enough to reject it.
                            allItemIds = artistIds
                            relatedItemFinder = Function(play, id) play.HasArtist(id)
                    End Select

                    Select Case protectionRule.RuleNumber
                        Case RuleBase.RuleNumberEnum.LinkHourProtection,
                             RuleBase.RuleNumberEnum.SongHourProtection,
                             RuleBase.RuleNumberEnum.SongTitleHourProtection,
                             RuleBase.RuleNumberEnum.SongArtistHourProtection,
                             RuleBase.RuleNumberEnum.SongArtistGroupHourProtection,
                             RuleBase.RuleNumberEnum.SongAlbumHourProtection

                            hourProtectionHoursInRangeArray = protectionRule.Settings.GetPrimaryHoursInRanges

                        Case RuleBase.RuleNumberEnum.LinkAdjacentDayHourProtection,
                             RuleBase.RuleNumberEnum.SongAdjacentDayHourProtection,
                             RuleBase.RuleNumberEnum.SongTitleAdjacentDayHourProtection,
                             RuleBase.RuleNumberEnum.SongArtistAdjacentDayHourProtection,
                             RuleBase.RuleNumberEnum.SongArtistGroupAdjacentDayHourProtection,
                             RuleBase.RuleNumberEnum.SongAlbumAdjacentDayHourProtection

                            checkDateTimesUtcList.Clear()
                            targetDateTimesUtcList.Clear()
                            ' Both day bounds are raised to at least 1. For example, Start 1 and
                            ' End 3 give check dates of test time minus 1, 2 and 3 days, and
                            ' target dates plus 1, 2 and 3 days. If Start is above End after
                            ' raising, the loop does not run and both lists stay empty.
                            For iDay = ModGeneral.Max(protectionRule.Settings.StartNumberOfDays, 1) To ModGeneral.Max(protectionRule.Settings.EndNumberOfDays, 1)
                                checkDateTimesUtcList.Add(schedulingTestTimeUtc.AddDays(-1 * iDay))
                                targetDateTimesUtcList.Add(schedulingTestTimeUtc.AddDays(iDay))
                            Next

                        Case RuleBase.RuleNumberEnum.LinkLastNextWeekdayHourProtection,
                             RuleBase.RuleNumberEnum.SongLastNextWeekdayHourProtection,
                             RuleBase.RuleNumberEnum.SongTitleLastNextWeekdayHourProtection,
                             RuleBase.RuleNumberEnum.SongArtistLastNextWeekdayHourProtection,
                             RuleBase.RuleNumberEnum.SongArtistGroupLastNextWeekdayHourProtection,
                             RuleBase.RuleNumberEnum.SongAlbumLastNextWeekdayHourProtection

                            ' Weekday rules do not apply on a local weekend day, so the item
                            ' passes.
                            If schedulingTestTimeUtc.ToLocalTime().DayOfWeek.IsWeekend() Then Return results

                            checkDateTimesUtcList.Clear()
                            targetDateTimesUtcList.Clear()
                            ' Only the single previous and next weekday, taken from the UTC test
                            ' time, are compared.
                            checkDateTimesUtcList.Add(schedulingTestTimeUtc.GetPreviousWeekday())
                            targetDateTimesUtcList.Add(schedulingTestTimeUtc.GetNextWeekday())

                        Case RuleBase.RuleNumberEnum.LinkLastNextWeekendHourProtection,
                             RuleBase.RuleNumberEnum.SongLastNextWeekendHourProtection,
                             RuleBase.RuleNumberEnum.SongTitleLastNextWeekendHourProtection,
                             RuleBase.RuleNumberEnum.SongArtistLastNextWeekendHourProtection,
                             RuleBase.RuleNumberEnum.SongArtistGroupLastNextWeekendHourProtection,
                             RuleBase.RuleNumberEnum.SongAlbumLastNextWeekendHourProtection

                            ' Weekend rules do not apply on a local weekday, so the item passes.
                            If schedulingTestTimeUtc.ToLocalTime().DayOfWeek.IsWeekend = False Then Return results

                            checkDateTimesUtcList.Clear()
                            targetDateTimesUtcList.Clear()
                            checkDateTimesUtcList.Add(schedulingTestTimeUtc.GetPreviousWeekendDay())
                            targetDateTimesUtcList.Add(schedulingTestTimeUtc.GetNextWeekendDay())

                        Case RuleBase.RuleNumberEnum.LinkNearestPlayHourProtection,
                             RuleBase.RuleNumberEnum.SongNearestPlayHourProtection,
                             RuleBase.RuleNumberEnum.SongTitleNearestPlayHourProtection,
                             RuleBase.RuleNumberEnum.SongArtistNearestPlayHourProtection,
                             RuleBase.RuleNumberEnum.SongArtistGroupNearestPlayHourProtection,
                             RuleBase.RuleNumberEnum.SongAlbumNearestPlayHourProtection

                            ' NearestPlayCount is raised to at least 1 and written back into the
                            ' rule's settings, so the change persists on the rule object. Both
                            ' date lists are left empty for this rule type.
                            protectionRule.Settings.NearestPlayCount = ModGeneral.Max(protectionRule.Settings.NearestPlayCount, 1)
                            checkDateTimesUtcList.Clear()
                            targetDateTimesUtcList.Clear()

                        Case RuleBase.RuleNumberEnum.SongDriveTimeHourProtection,
                             RuleBase.RuleNumberEnum.SongTitleDriveTimeHourProtection,
                             RuleBase.RuleNumberEnum.SongArtistDriveTimeHourProtection,
                             RuleBase.RuleNumberEnum.SongArtistGroupDriveTimeHourProtection,
                             RuleBase.RuleNumberEnum.SongAlbumDriveTimeHourProtection

                            ' Drive time rules keep the single test-time dates and use the primary
                            ' hour ranges, even when the rule has secondary hours.
                            hourProtectionHoursInRangeArray = protectionRule.Settings.GetPrimaryHoursInRanges

                        Case RuleBase.RuleNumberEnum.SongDriveTimeWeekdayHourProtection,
                             RuleBase.RuleNumberEnum.SongTitleDriveTimeWeekdayHourProtection,
                             RuleBase.RuleNumberEnum.SongArtistDriveTimeWeekdayHourProtection,
                             RuleBase.RuleNumberEnum.SongArtistGroupDriveTimeWeekdayHourProtection,
                             RuleBase.RuleNumberEnum.SongAlbumDriveTimeWeekdayHourProtection

                            ' Weekday drive time rules pass any item on a local weekend day.
                            If schedulingTestTimeUtc.ToLocalTime.DayOfWeek.IsWeekend Then Return True

                            hourProtectionHoursInRangeArray = protectionRule.Settings.GetPrimaryHoursInRanges

                        Case RuleBase.RuleNumberEnum.SongDriveTimeWeekendHourProtection,
                             RuleBase.RuleNumberEnum.SongTitleDriveTimeWeekendHourProtection,
                             RuleBase.RuleNumberEnum.SongArtistDriveTimeWeekendHourProtection,
                             RuleBase.RuleNumberEnum.SongArtistGroupDriveTimeWeekendHourProtection,
                             RuleBase.RuleNumberEnum.SongAlbumDriveTimeWeekendHourProtection

                            ' Weekend drive time rules pass any item on a local weekday.
                            If schedulingTestTimeUtc.ToLocalTime.DayOfWeek.IsWeekend = False Then Return True

                            hourProtectionHoursInRangeArray = protectionRule.Settings.GetPrimaryHoursInRanges

                    End Select

                    ' Each related id is checked in turn, and the first conflict returns False, so
                    ' later ids are not checked. The lambda captures relatedId, so the finder only
                    ' matches plays of the id being checked.
                    For Each relatedId In allItemIds
                        Dim historyItem = Await Me.CheckItemHourProtectionAsync(protectionRule, relatedId, itemType, chooseItemParams, schedulingTestTimeUtc, checkDateTimesUtcList, targetDateTimesUtcList, hourProtectionHoursInRangeArray, Function(play) relatedItemFinder(play, relatedId))
                        ' Metrics are recorded for every check, whether it passes or not, keyed by
                        ' rule number and history source.
                        Me.SchedulingMetrics.AddCheckedItemHourProtectionToMetrics(protectionRule.RuleNumber, historyItem.HistorySource)
                        ' Date.MinValue means no conflicting play was found. A previous play is
                        ' tested before a next play, so when both exist the rejection records the
                        ' previous one.
                        If historyItem.PreviousPlayUtc > Date.MinValue Then
                            If chooseItemParams.ReturnRejectedItems Then
                                ' The rejection records the media id being scheduled, which is the
                                ' packet item's id for packets, with the related id and the
                                ' conflicting play time.
                                Scheduler.AddToRejectedItems(rejectedItems, New RejectedItem(chooseItemParams.StationId, itemType, mediaId, protectionRule.RuleNumber, passNumber, relatedId, historyItem.PreviousPlayUtc))
                            End If
                            If ___BRDebug.DebugMode >= DebugMode.Low Then
                                Dim message = $"Rejected {selectedCatItem.ToString} on {protectionRule.RuleNumber} (Previous Play) {historyItem.PreviousPlayUtc.ToLocalTime()}"
                                ___BRDebug.Append2(DebugMode.Low, message)
                            End If
                            ' A rule that cannot be broken marks the candidate as hard rejected,
                            ' so it can be excluded beyond this check.
                            If protectionRule.IsBreakable = False Then
                                selectedCatItem.AlreadyHardRejected = True
                            End If
                            Return False
                        ElseIf historyItem.NextPlayUtc > Date.MinValue Then
                            If chooseItemParams.ReturnRejectedItems Then
                                Scheduler.AddToRejectedItems(rejectedItems, New RejectedItem(chooseItemParams.StationId, itemType, mediaId, protectionRule.RuleNumber, passNumber, relatedId, historyItem.NextPlayUtc))
                            End If
                            If ___BRDebug.DebugMode >= DebugMode.Low Then
                                Dim message = $"Rejected {selectedCatItem.ToString} on {protectionRule.RuleNumber} (Next Play) {historyItem.NextPlayUtc.ToLocalTime()}"
                                ___BRDebug.Append2(DebugMode.Low, message)
                            End If
                            ' Same hard-rejection marking as for a previous-play conflict.
                            If protectionRule.IsBreakable = False Then
                                selectedCatItem.AlreadyHardRejected = True
                            End If
                            Return False
                        End If
                    Next
                    ' No related id had a conflicting play in the checked hours, so the item
                    ' passes this rule.
                    Return True
                End If
            End If
        End If
        ' Reached only when the rule did not apply; the result is still True.
        Return results
    End Function

#End Region

End Class
End Namespace
