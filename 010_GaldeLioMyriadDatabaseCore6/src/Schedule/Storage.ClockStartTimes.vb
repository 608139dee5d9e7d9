' Works out estimated start times and lengths for every item in a schedule clock and returns the
' clock's total estimated duration. It first builds per-category song and link weightings, either
' from the clock's own settings or from the default station rules. It then fills in each
' weighting's average length from the station's per-category item counts and derives weighted
' day-average lengths for songs and links. Each clock item is then given a length from a media
' packet, a media item, a category average, advert settings, a split group or a nested clock. The
' shared UpdateClockRunningInfo carries the running start time from item to item, and into nested
' clocks.
#Region "Imports"

Imports System.ComponentModel
Imports Newtonsoft.Json
Imports GaldeLio.Common6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadCore6.Splits
Imports GaldeLio.MyriadDatabaseCore6.Packets
Imports GaldeLio.MyriadDatabaseCore6.Schedule.Rules
Imports GaldeLio.MyriadMediaEngineCore6

#End Region

Namespace Schedule

Partial Public Class Storage
    Implements INotifyPropertyChanged

#Region "Schedule clocks"

#Region "Functions to update items in clock"

    ''' <summary>Update the start times of items in a clock</summary>
    ''' <param name="clock"></param>
    ''' <param name="defaultStationRulesCriteria">Default station rules used to update AverageLength (by helpers) and estimated advert break duration</param>
    ''' <param name="runningInfo"></param>
    ''' <remarks></remarks>
    Public Async Function UpdateClockItemsStartTimesAsync(clock As Clock, defaultStationRulesCriteria As AllItemTypeCategoryCriteria, Optional runningInfo As UpdateClockRunningInfo = Nothing) As Task(Of TimeSpan)
        ' A missing clock yields a zero duration and nothing is changed.
        If clock Is Nothing Then
            Return TimeSpan.Zero
        End If

        Dim myrDatabase As MyriadDatabase = Me._MyriadDatabase
        ' The running info is shared with nested clock-in-clock calls so they continue from the
        ' same running start time; a fresh one is created only for a top-level call made without
        ' it.
        If runningInfo Is Nothing Then runningInfo = New UpdateClockRunningInfo()

        ' The station attribute id is the key for the per-category counts, the split-group read
        ' and the media item reads below.
        Dim stationAttributeId As Integer = myrDatabase.GetStationAttributesId(clock.StationId)

        ' Fallback advert break length of 120 seconds; the station's scheduling settings replace
        ' it when they can be read. Items can override it again later with their own settings.
        Dim advertBreakEstimatedDuration As TimeSpan = TimeSpan.FromSeconds(120)
        Dim defaultSongsDayAverageLength As TimeSpan = TimeSpan.FromSeconds(0)
        Dim defaultLinksDayAverageLength As TimeSpan = TimeSpan.FromSeconds(0)
        Dim stationSettings = Me._MyriadDatabase.GetStationSettings(clock.StationId, True)
        If stationSettings IsNot Nothing Then
            advertBreakEstimatedDuration = stationSettings.Scheduling.EstimatedAdvertBreakDuration
        End If

        'Calculate category weightings
        Dim actualSongCategoryWeightings As List(Of AttributeWeighting) = clock.Settings.SongCategoryWeightings
        Dim actualLinkCategoryWeightings As List(Of AttributeWeighting) = clock.Settings.LinkCategoryWeightings

        'Check for override station rules, i.e. rules passed in clock iten settings
        If clock.Settings.OverrideStationRules = False AndAlso defaultStationRulesCriteria?.SongCategoryCriteria IsNot Nothing Then
            ' Unless the clock overrides station rules, the song weightings are cleared and
            ' rebuilt from the station criteria, keeping each category's weighting and a zero
            ' average length. An empty criteria set leaves the clock's own weightings in place.
            Dim songMyrCategoryCriteria As List(Of KeyValuePair(Of Integer, PerAttributeCriteria)) =
                defaultStationRulesCriteria.SongCategoryCriteria.
                Select(Function(c) c).ToList
            If Not songMyrCategoryCriteria.Any Then
                'Cannot make rules - use default weightings
            Else
                actualSongCategoryWeightings.Clear()
                For Each itemCategoryCriteria In songMyrCategoryCriteria
                    actualSongCategoryWeightings.Add(New AttributeWeighting(MediaItemTypes.Song, itemCategoryCriteria.Key, TimeSpan.Zero, itemCategoryCriteria.Value.Weighting))
                Next
            End If
        End If

        'Check for override station rules, i.e. rules passed in clock item settings
        If clock.Settings.OverrideStationRules = False AndAlso defaultStationRulesCriteria?.LinkCategoryCriteria IsNot Nothing Then
            'Link rules
            Dim linkCategoryCriteria As List(Of KeyValuePair(Of Integer, PerAttributeCriteria)) =
                defaultStationRulesCriteria.LinkCategoryCriteria.
                Select(Function(c) c).ToList
            ' Same rule for links: non-empty station link criteria replace the link weightings,
            ' and an empty set keeps the existing ones.
            If Not linkCategoryCriteria.Any Then
                'Cannot make rules - use default weightings
            Else
                actualLinkCategoryWeightings.Clear()
                For Each itemCategoryCriteria In linkCategoryCriteria
                    actualLinkCategoryWeightings.Add(New AttributeWeighting(MediaItemTypes.Link, itemCategoryCriteria.Key, TimeSpan.Zero, itemCategoryCriteria.Value.Weighting))
                Next
            End If
        End If

        Dim countPerCategory As List(Of Storage.ItemCountStructure) = Nothing
        ' When the station has per-category counts, each weighting takes its category's
        ' schedulable average length. A category absent from the counts gets TimeSpan.Zero from
        ' FirstOrDefault. Without a counts entry the lengths stay as they were.
        If myrDatabase.ScheduleStorage.AllStationsItemCountPerCategory.TryGetValue(stationAttributeId, countPerCategory) Then
            'Read averages per weighting
            If actualSongCategoryWeightings IsNot Nothing Then
                For Each actSongWeight In actualSongCategoryWeightings
                    actSongWeight.AverageLength = countPerCategory.Where(Function(c) c.SchedulableItemCategory = actSongWeight.ItemCategory).
                        Select(Function(c) c.SchedulableAverageLength).FirstOrDefault
                Next
            End If

            If actualLinkCategoryWeightings IsNot Nothing Then
                For Each actLinkWeight In actualLinkCategoryWeightings
                    actLinkWeight.AverageLength = countPerCategory.Where(Function(c) c.SchedulableItemCategory = actLinkWeight.ItemCategory).
                        Select(Function(c) c.SchedulableAverageLength).FirstOrDefault
                Next
            End If
        End If

        If actualSongCategoryWeightings IsNot Nothing Then
            'Add a virtual category to the song weightings
            If defaultStationRulesCriteria?.VirtualSongCategoryCriteria IsNot Nothing Then
                ' This step runs after the averages are filled in, so the listed categories
                ' already have their lengths.
                Dim virtualCategoryWeighting = actualSongCategoryWeightings.Find(Function(weighting) weighting.ItemCategory = -101)
                If virtualCategoryWeighting IsNot Nothing Then
                    ' Each category listed in the virtual criteria is matched to a song weighting;
                    ' categories with no weighting become Nothing and are skipped.
                    Dim allVirtualCategories =
                        defaultStationRulesCriteria.VirtualSongCategoryCriteria.
                            Select(Function(c) actualSongCategoryWeightings.Find(Function(w) w.ItemCategory = c.ItemCategoryId)).ToList
                    If allVirtualCategories.Any(Function(c) c IsNot Nothing) Then
                        ' Plain, unweighted mean of the matched averages. For example, 180s and
                        ' 240s give the weighting with category -101 an average length of 210s.
                        virtualCategoryWeighting.AverageLength = TimeSpan.FromSeconds(allVirtualCategories.Where(Function(c) c IsNot Nothing).
                            Select(Function(c) c.AverageLength.TotalSeconds).Average)
                    End If
                End If
            End If

            'Check total songs
            Dim actualSongWeightingsWithPositiveWeights As List(Of AttributeWeighting) = actualSongCategoryWeightings.Where(Function(c) c.Weighting > 0).ToList
            If actualSongWeightingsWithPositiveWeights.Any Then
                ' Only categories with a positive weighting and a known average length count
                ' toward the day average, so unknown lengths do not drag it down.
                Dim actualSongWeightingsWithAverageLength = actualSongWeightingsWithPositiveWeights.Where(Function(c) c.AverageLength > TimeSpan.Zero).ToList
                ' The floor of 1 keeps the division defined when no category qualifies; the sum is
                ' then zero anyway.
                Dim totalWeight As Integer = Max(actualSongWeightingsWithAverageLength.
                                                 Sum(Function(c) c.Weighting), 1)
                'Weighted average length of the song categories
                defaultSongsDayAverageLength = TimeSpan.FromSeconds(
                    actualSongWeightingsWithAverageLength.
                        Sum(Function(c) As Double
                                ' Example: weight 2 at 180s and weight 1 at 240s, with a weight-3
                                ' category at 0s excluded, gives a total of 3 and (360 + 240) / 3
                                ' = 200s.
                                Return c.AverageLength.TotalSeconds * c.Weighting / totalWeight
                            End Function))
            End If
        End If

        'Check total links
        If actualLinkCategoryWeightings IsNot Nothing Then
            Dim actualLinkWeightingsWithPositiveWeights As List(Of AttributeWeighting) = actualLinkCategoryWeightings.Where(Function(c) c.Weighting > 0).ToList
            If actualLinkWeightingsWithPositiveWeights.Any Then
                ' Same filtering as for songs: categories with a positive weight and a known
                ' average length.
                Dim actualLinkWeightingsWithAverageLength = actualLinkWeightingsWithPositiveWeights.Where(Function(c) c.AverageLength > TimeSpan.Zero).ToList
                Dim totalWeight As Integer = Max(actualLinkWeightingsWithAverageLength.
                                                 Sum(Function(c) c.Weighting), 1)
                'Weighted average length of the link categories
                defaultLinksDayAverageLength = TimeSpan.FromSeconds(
                    actualLinkWeightingsWithAverageLength.
                        Sum(Function(c) As Double
                                ' The link day average is weighted the same way and serves as the
                                ' fallback for links without a category average. Split groups also
                                ' start from it.
                                Return c.AverageLength.TotalSeconds * c.Weighting / totalWeight
                            End Function))

            End If
        End If

        Dim actualSplitGroups As List(Of SplitGroup) = Nothing
        ' Split groups are read from the database only when the clock contains at least one
        ' split-group item.
        If clock.ClockItems.Any(Function(i) i.ItemType = MyriadItemTypes.SplitGroup) Then
            actualSplitGroups = myrDatabase.ReadSplitGroups(stationAttributeId, True)
        End If

        Dim estimatedTotalDuration As TimeSpan = TimeSpan.Zero

        ' Items are processed in clock order because each start time depends on the running start
        ' time left by the items before it.
        For Each itm In clock.ClockItems
            Dim estimatedItemDuration As TimeSpan = TimeSpan.Zero

            ' Packets are stored with negative media ids of -2 or below, and the id is negated for
            ' the packet lookups. The item takes the packet's type and a bracketed packet title.
            If itm.MediaId <= -2 AndAlso MediaEngCoreShared.IsMyriadTypeMediaItem(itm.ItemType, False) Then
                'Media packet
                Dim mediaPacket = (Await myrDatabase.Media.ReadMediaPacketInfoAsync(itm.MediaId * -1))?.Result
                If mediaPacket IsNot Nothing Then
                    itm.ItemType = CType(mediaPacket.ItemType, MyriadItemTypes)
                    itm.ItemTitle = String.Format(My.Resources.DatabaseResources.Packet0WithBracketsText, mediaPacket.PacketName)
                End If

                'Calculate packet average length - empty packets do not have average length
                itm.ActualLength = If(myrDatabase.Media.ReadMediaPacketAverageLength(itm.MediaId * -1)?.Result, TimeSpan.Zero)

                ' A packet with no readable average length counts as zero. Negative lengths are
                ' floored at zero.
                estimatedItemDuration = Max(itm.ActualLength, TimeSpan.Zero)

            ElseIf itm.MediaId > 0 AndAlso (itm.ItemType = MyriadItemTypes.MediaItemVoiceTrack OrElse MediaEngCoreShared.IsMyriadTypeMediaItem(itm.ItemType, False)) Then
                'Read media item if it does not exist
                If itm.MediaItem Is Nothing Then
                    'Read the item
                    Dim readItem = myrDatabase.Media.ReadItem(itm.MediaId, stationAttributeId, MediaItemAdditionalInfoEnum.AllRulesAttributes, True, True)
                    ' The media item is read only when the clock item does not already hold one.
                    ' For songs, links and jingles, attribute types 1 to 4 are checked against
                    ' Information slots 2 to 5.
                    If readItem IsNot Nothing Then
                        Select Case itm.ItemType
                            Case MyriadItemTypes.MediaItemSong, MyriadItemTypes.MediaItemLink, MyriadItemTypes.MediaItemJingle
                                For loopAttributeType As AttributeTypeInfo.AttributesTypeEnum = 1 To 4
                                    ' A stale attribute is removed from the scheduler settings,
                                    ' and its slot is replaced with the item's current first
                                    ' attribute of that type.
                                    If Not readItem.HasAttribute(stationAttributeId, loopAttributeType, itm.Information(loopAttributeType + 1)) Then
                                        'The value of the attribute changed - delete and resave
                                        itm.SchedulerSettings?.RemoveScheduledAttribute(stationAttributeId, loopAttributeType, itm.Information(loopAttributeType + 1))
                                        itm.Information(loopAttributeType + 1) = readItem.GetFirstAttribute(stationAttributeId, loopAttributeType)
                                    End If
                                Next
                        End Select
                        ' The log item is refilled from the media item, leaving chain settings
                        ' intact, and the item's attributes are copied into the scheduler
                        ' settings.
                        MyriadLog.FillLogItemFromMediaItem(itm, readItem, CType(itm.ItemType, MediaItemTypes), MyriadLog.FillLogItemChainTypeEnum.LeaveIntact, myrDatabase, clock.StationId, stationAttributeId)
                        If readItem.ItemAttributes IsNot Nothing AndAlso readItem.ItemAttributes.Count > 0 Then
                            itm.SchedulerSettings.AddItemAttributes(readItem.ItemAttributes.ToList)
                        End If
                    End If
                End If
                ' Real media items use their own actual length, floored at zero.
                estimatedItemDuration = Max(itm.ActualLength, TimeSpan.Zero)
            Else
                Select Case itm.ItemType
                    ' A song without a media item uses its category's average when Information(2)
                    ' is positive or -101. Information(0) selects the category, and an unmatched
                    ' category gives zero. Otherwise the song day average is used.
                    Case MyriadItemTypes.MediaItemSong
                        'Check current average length
                        Dim songAverageLength As Single = itm.Information(2)

                        'Calculate using category criteria
                        If songAverageLength > 0 OrElse songAverageLength = -101 Then
                            'Read exact category average length
                            estimatedItemDuration =
                                (From w In actualSongCategoryWeightings
                                 Where w.ItemCategory = itm.Information(0)
                                 Select w.AverageLength).FirstOrDefault
                        Else
                            'Use day average length
                            estimatedItemDuration = defaultSongsDayAverageLength
                        End If

                    ' Links follow the same rule, but only a positive Information(2) selects the
                    ' category average.
                    Case MyriadItemTypes.MediaItemLink
                        'Check current average length
                        If itm.Information(2) > 0 Then
                            estimatedItemDuration =
                                (From w In actualLinkCategoryWeightings
                                 Where w.ItemCategory = itm.Information(0)
                                 Select w.AverageLength).FirstOrDefault

                        Else
                            'Use day average length
                            estimatedItemDuration = defaultLinksDayAverageLength
                        End If

                    ' Adverts and other audio have no media, so they start from the station's
                    ' estimated break length. A non-empty JSON settings string can supply its own
                    ' estimated duration.
                    Case MyriadItemTypes.MediaItemAdvert, MyriadItemTypes.MediaItemOtherAudio
                        'Adverts and podcasts do not exist
                        estimatedItemDuration = advertBreakEstimatedDuration

                        ' The string comparison skips both Nothing and empty settings. Any
                        ' deserialization failure keeps the station estimate.
                        If itm.Settings > "" Then
                            Try
                                Dim advertBreakSettings As AdvertBreakSettings = JsonConvert.DeserializeObject(Of AdvertBreakSettings)(itm.Settings)
                                If advertBreakSettings.EstimatedDuration.HasValue Then
                                    estimatedItemDuration = advertBreakSettings.EstimatedDuration.Value
                                End If
                            Catch objException As Exception
                                'Error deserializing string. Do nothing, and leave default
                            End Try
                        End If

                    ' Break timers take their reference length directly.
                    Case MyriadItemTypes.BreakTimer
                        estimatedItemDuration = itm.ReferenceLength

                    ' Split groups default to the link day average until a matching group is
                    ' found.
                    Case MyriadItemTypes.SplitGroup
                        estimatedItemDuration = defaultLinksDayAverageLength

                        If actualSplitGroups IsNot Nothing Then
                            'Find the split group
                            Dim splitGroup As SplitGroup = actualSplitGroups.Where(AddressOf itm.LogItemMatchesSplitGroupPredicate).FirstOrDefault
                            ' A matched group sets the item length to its effective length,
                            ' floored at zero. Its shortest and longest lengths are stored in
                            ' seconds in Information(2) and Information(3), and its title replaces
                            ' the item title when not empty.
                            If splitGroup IsNot Nothing Then
                                'Estimated item duration
                                itm.ActualLength = Max(splitGroup.EffectiveLength, TimeSpan.Zero)
                                estimatedItemDuration = itm.ActualLength
                                'Split group shortest and longest lengths
                                itm.Information(2) = splitGroup.ShortestLength.TotalSeconds
                                itm.Information(3) = splitGroup.LongestLength.TotalSeconds

                                'Split group name
                                If splitGroup.GroupTitle > "" Then itm.ItemTitle = splitGroup.GroupTitle
                            End If
                        End If

                    ' A nested clock starts at the current running time-of-day, added to the fixed
                    ' base date 1/1/2000. Only the outermost iteration expands it. At deeper
                    ' iterations the running time does not move, so its length later works out to
                    ' zero.
                    Case MyriadItemTypes.ClockInClock
                        itm.EstimatedStartDateTimeUtc = #1/1/2000#.Add(runningInfo.RunningStartTime)
                        If runningInfo.IterationNumber <> 0 Then
                            Exit Select
                        End If
                        ' The nested clock is read with the same running info, which it advances
                        ' through its own items. Its length is measured from that advance below.
                        Dim clockActualLength As TimeSpan = Await ReadClockInClockActualLengthAsync(itm.Information(1), stationAttributeId, runningInfo, defaultStationRulesCriteria)
                        estimatedItemDuration = clockActualLength
                    Case MyriadItemTypes.VoiceTrackPlaceholder
                        'Read the MediaId or DurationMode inside VtPlaceholderSettings
                        If itm.IsVoiceLinkPlaceholder AndAlso itm.InformationString(1) > "" Then
                            Try
                                Dim placeholderSettings As VoiceTrackPlaceholderParams = JsonConvert.DeserializeObject(Of VoiceTrackPlaceholderParams)(itm.InformationString(1))
                                If placeholderSettings IsNot Nothing Then
                                    If placeholderSettings.DurationMode = VtPlaceholderDurationModeEnum.SpecificDuration OrElse
                                     placeholderSettings.DurationMode = VtPlaceholderDurationModeEnum.RecommendedDuration Then
                                        'Duration specified in actual length
                                        itm.ActualLength = placeholderSettings.Duration
                                    End If
                                    ' With a specific media id, a packet id (-2 or below) takes
                                    ' the packet's average length, and a positive id reads the
                                    ' item. For an item, the length is extro start minus media
                                    ' start, floored at zero. Any failure leaves the estimate as
                                    ' it is.
                                    If placeholderSettings.MediaIdMode = VtPlaceholderMediaIdModeEnum.SpecificMediaId Then
                                        If placeholderSettings.MediaId <= -2 Then
                                            'Read actual length from media engine
                                            Dim packetAverageLength As TimeSpanResult = myrDatabase.Media.ReadMediaPacketAverageLength(placeholderSettings.MediaId * -1)
                                            If Not String.IsNullOrWhiteSpace(packetAverageLength.FailOrExceptionMessage) Then
                                                'Can't find the duration
                                            Else
                                                itm.ActualLength = Max(packetAverageLength.Result, TimeSpan.Zero)
                                                estimatedItemDuration = itm.ActualLength
                                            End If
                                        ElseIf placeholderSettings.MediaId > 0 Then
                                            'Read the media item itself
                                            Dim readMediaItem As ObjectResult(Of MediaItem) = Await myrDatabase.Media.ReadItemAsync(placeholderSettings.MediaId)
                                            If readMediaItem IsNot Nothing Then
                                                itm.ActualLength = Max(readMediaItem.Result.Extro.Start - readMediaItem.Result.MediaLength.Start, TimeSpan.Zero)
                                                estimatedItemDuration = itm.ActualLength
                                            End If
                                        End If
                                    End If
                                End If
                            Catch objException As Exception
                                'Do nothing
                            End Try
                        End If

                End Select
            End If

            'Actual length of a clock in clock, or reset running start time if ItemType is FixedShow or SoftFixedShow
            Select Case itm.ItemType
                ' A nested clock's length is how far its items moved the running start time past
                ' its own start, never negative. Example: start 10:00, running time 10:15 after
                ' the nested items, giving a length of 15 minutes.
                Case MyriadItemTypes.ClockInClock
                    itm.ActualLength = Max(runningInfo.RunningStartTime - itm.EstimatedStartDateTimeUtc.TimeOfDay, TimeSpan.Zero)

                ' Fixed and soft-fixed shows can only push the running time forward to their
                ' reference time-of-day, never back. Example: running at 10:05 with a show fixed
                ' at 10:30, the show starts at 10:30; the gap is not added to the total.
                Case MyriadItemTypes.FixedShow, MyriadItemTypes.SoftFixedShow
                    If itm.ReferenceDateTimeUtc.TimeOfDay > runningInfo.RunningStartTime Then runningInfo.RunningStartTime = itm.ReferenceDateTimeUtc.TimeOfDay

                Case MyriadItemTypes.TempoChange
            End Select

            ' A nested clock has already advanced the running time, so only its length is added
            ' here. Advancing again would count its items twice.
            If itm.ItemType = MyriadItemTypes.ClockInClock Then
                'The running start time was already moved on by the clock in clock
                estimatedTotalDuration += itm.ActualLength
            Else
                ' Every other item's actual length is overwritten with the estimate. Its start is
                ' the current running time, and the running time then moves on by the non-negative
                ' length.
                itm.ActualLength = estimatedItemDuration

                'Calculate the estimated start time
                itm.EstimatedStartDateTimeUtc = #1/1/2000#.Add(runningInfo.RunningStartTime)

                'Calculate the estimated start time for the next item
                runningInfo.RunningStartTime += Max(itm.ActualLength, TimeSpan.Zero)

                estimatedTotalDuration += estimatedItemDuration
            End If
        Next 'Next clock item

        ' The total is the sum of item estimates and nested clock lengths. It excludes any time
        ' skipped by jumping forward to fixed shows.
        Return estimatedTotalDuration

    End Function

#End Region

#End Region

End Class

End Namespace
