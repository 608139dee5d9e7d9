' Nested helper types give the scheduler running counts of adjacent items, the parameters for
' choosing items, and a per-item view of media data. AdjacentItemsInfo keeps counters in
' dictionaries that are updated item by item as a run of items is walked, then zeroed in place by
' ClearInformation before another pass. ChooseItemsParams holds settings for a choosing pass, and
' it looks up log items in its dictionary of scheduling hours, keyed by UTC hour, either over a
' range of hours or across all of them. MediaItemInfo copies ids, release year and attributes from
' a MediaItem, and adds hour-of-week restriction bitmasks checked in local time.
Imports System.ComponentModel
Imports GaldeLio.Common6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6.Schedule.Rules
Imports GaldeLio.MyriadMediaEngineCore6

Namespace Schedule
    Partial Public Class Scheduler
        Implements INotifyPropertyChanged


        ''' <summary>
        ''' Pairs one attribute number or tag with the count of consecutive items that carried it.
        ''' </summary>
        Private Class AdjacentItemAttributeInfo
            Public Sub IncrementCount()
                Count += 1
            End Sub

            Public AttributeNumber As Integer

            Public TempInfo As StationAttribute

            Public Count As Integer

        End Class

        Private Class AdjacentItemsInfo
            ''' <summary>
            ''' Run-length counting per attribute type: the first item seen for a type creates an
            ''' entry with count 1, the same number again extends the run, and a different number
            ''' restarts it. Example: numbers 5, 5, 3 give counts 1, 2, then 1 with number 3.
            ''' </summary>
            Public Sub SetAttributeNumber(attrType As AttributeTypeInfo.AttributesTypeEnum, attributeNumber As Integer)
                Dim info As AdjacentItemAttributeInfo = Nothing
                Dim found As Boolean = AttributeInARow.TryGetValue(attrType, info)
                If Not found Then
                    info = New AdjacentItemAttributeInfo With {.AttributeNumber = attributeNumber, .Count = 1}
                    AttributeInARow.Add(attrType, info)
                    Return
                End If
                If info.AttributeNumber = attributeNumber Then
                    info.IncrementCount()
                Else
                    info.AttributeNumber = attributeNumber
                    info.Count = 1
                End If
            End Sub

            ''' <summary>
            ''' Only tags already present as keys are updated, so tags not registered beforehand are
            ''' ignored and no entries are added. Example: keys 4 and 9 with counts 2 and 1, given
            ''' tags {4}, become 3 and 0; a Nothing list sets every count to 0.
            ''' </summary>
            Public Sub SetTagsInARow(tags As List(Of Integer))
                For Each kvp As KeyValuePair(Of Integer, AdjacentItemAttributeInfo) In TagsInARow
                    If tags IsNot Nothing AndAlso tags.Contains(kvp.Key) Then kvp.Value.IncrementCount() Else kvp.Value.Count = 0
                Next
            End Sub

            ''' <summary>
            ''' Resets counters without removing keys, so later calls still find their entries. Each
            ''' parallel iteration writes only the fields of its own entry, and no dictionary is
            ''' added to or removed from while it runs. Separation counts are set to -1, unlike the
            ''' 0 used for the other two dictionaries.
            ''' </summary>
            Public Sub ClearInformation()
                Parallel.ForEach(AttributeInARow, Sub(kvp As KeyValuePair(Of AttributeTypeInfo.AttributesTypeEnum, AdjacentItemAttributeInfo))
                                                      kvp.Value.AttributeNumber = 0
                                                      kvp.Value.Count = 0
                                                  End Sub)
                Parallel.ForEach(AttributeSeparation, Sub(kvpDictOfAdjItemAttributeInfo)
                                                          Dim attrItemInfoDict As Dictionary(Of Integer, AdjacentItemAttributeInfo) = kvpDictOfAdjItemAttributeInfo.Value
                                                          Parallel.ForEach(attrItemInfoDict, Sub(kvpAdjItemAttributeInfo As KeyValuePair(Of Integer, AdjacentItemAttributeInfo))
                                                                                                 kvpAdjItemAttributeInfo.Value.Count = -1
                                                                                             End Sub)
                                                      End Sub)

                Parallel.ForEach(TagsInARow, Sub(kvp As KeyValuePair(Of Integer, AdjacentItemAttributeInfo))
                                                 kvp.Value.Count = 0
                                             End Sub)


            End Sub

            ''' <summary>
            ''' ReadOnly fixes only the dictionary reference; the contents are filled and changed
            ''' through the methods above.
            ''' </summary>
            Public ReadOnly AttributeInARow As New Dictionary(Of AttributeTypeInfo.AttributesTypeEnum, AdjacentItemAttributeInfo)
            ''' <summary>
            ''' Two levels: attribute type, then attribute number, each with its own counter.
            ''' </summary>
            Public ReadOnly AttributeSeparation As New Dictionary(Of AttributeTypeInfo.AttributesTypeEnum, Dictionary(Of Integer, AdjacentItemAttributeInfo))

            Public ReadOnly TagsInARow As New Dictionary(Of Integer, AdjacentItemAttributeInfo)

        End Class

        Partial Class SchedulingMetricsInfo

        End Class


        Public Class ChooseItemsParams

            ''' <summary>
            ''' Predicate passed to GetItemPlaysFromRelatedSchedulingHours to choose which log items
            ''' of the requested type are returned.
            ''' </summary>
            Friend Delegate Function RelatedItemFinder(item As LogItem) As Boolean
            Public Enum ExpectedUseEnum
                Log
                MediaList
                InstantTrack
                HourConstruction
                _Pad
            End Enum

            Public ExpectedUse As ExpectedUseEnum = ExpectedUseEnum.Log
            Public ForceAllRulesToBeBreakable As Boolean = False
            Public ReturnRejectedItems As Boolean = False
            Public StationId As Integer = 0
            Public AttributesStationId As Integer = 0
            Public Clock As Clock = Nothing
            Public ThisHourSongCategoriesWithAvailableSongs As New List(Of Integer)
            Public ThisHourLinkCategoriesWithAvailableLinks As New List(Of Integer)
            Public SelectedAskedYear As Short?
            Public DestinationDateTimeUtc As DateTime
            Public DateTimeUtcToSeparateFrom As DateTime
            Public SilentMode As Boolean
            Public ReadItemsProgress As ProgressItem
            Public ChooseItemsProgress As ProgressItem

            ''' <summary>
            ''' Keyed by the UTC hour from GetUtcDateTimeFromSequenceBase. The auto scheduler hands in
            ''' its own dictionary of the hours being scheduled.
            ''' </summary>
            Friend RelatedSchedulingHours As New Dictionary(Of DateTime, SchedulingHour)

            ''' <summary>
            ''' Converts the sequence base to its UTC hour and tests for that exact key; a Nothing
            ''' or empty dictionary gives False without converting.
            ''' </summary>
            Public Function RelatedSchedulingHoursContainsSequence(sequenceBase As Integer) As Boolean
                If Me.RelatedSchedulingHours Is Nothing OrElse Me.RelatedSchedulingHours.Count = 0 Then
                    Return False
                End If
                Dim dt As DateTime = LogItemSequence.GetUtcDateTimeFromSequenceBase(sequenceBase)
                Return Me.RelatedSchedulingHours.ContainsKey(dt)
            End Function

            ''' <summary>
            ''' Returns Nothing, not an empty list, when the dictionary or checker is Nothing, so
            ''' callers must tell the two apart. Both sequences are turned into UTC hours and every
            ''' hour from start to end inclusive is looked up, one hour at a time. Example: 10:00 to
            ''' 12:00 checks 10:00, 11:00 and 12:00; hours without an entry, or with no LogItems,
            ''' are skipped. A start later than the end gives an empty list.
            ''' </summary>
            Friend Function GetItemPlaysFromRelatedSchedulingHours(startSequence As Integer, endSequence As Integer, itemType As MyriadItemTypes, checker As RelatedItemFinder) As List(Of LogItem)
                If Me.RelatedSchedulingHours Is Nothing Then
                    Return Nothing
                End If
                If checker Is Nothing Then
                    Return Nothing
                End If
                Dim startSchedulingHourUtc As DateTime = LogItemSequence.GetUtcDateTimeFromSequenceBase(startSequence)
                Dim endSchedulingHourUtc As DateTime = LogItemSequence.GetUtcDateTimeFromSequenceBase(endSequence)
                Dim items As New List(Of LogItem)
                Dim currSchedHourUtc As DateTime = startSchedulingHourUtc
                ' Matches happen only when the stepped values equal dictionary keys exactly, so
                ' the start hour must line up with how the keys were built.
                While currSchedHourUtc <= endSchedulingHourUtc
                    Dim rsh As SchedulingHour = Nothing
                    Dim found As Boolean = Me.RelatedSchedulingHours.TryGetValue(currSchedHourUtc, rsh)
                    If found Then
                        If rsh?.LogItems IsNot Nothing Then
                            Dim r = From i In rsh.LogItems Where i.ItemType = itemType AndAlso checker(i)
                            items.AddRange(r.ToList)
                        End If
                    End If
                    currSchedHourUtc = currSchedHourUtc + TimeSpan.FromHours(1)
                End While
                Return items
            End Function

            ''' <summary>
            ''' Same filter as the ranged overload, but over every stored hour; results follow the
            ''' dictionary's enumeration order, not time order.
            ''' </summary>
            Friend Function GetItemPlaysFromRelatedSchedulingHours(itemType As MyriadItemTypes, checker As RelatedItemFinder) As List(Of LogItem)
                If Me.RelatedSchedulingHours Is Nothing Then
                    Return Nothing
                End If
                If checker Is Nothing Then
                    Return Nothing
                End If

                Dim items As New List(Of LogItem)
                For Each rsh In Me.RelatedSchedulingHours.Values
                    If rsh?.LogItems IsNot Nothing Then
                        Dim r = From i In rsh.LogItems Where i.ItemType = itemType AndAlso checker(i)
                        items.AddRange(r.ToList)
                    End If
                Next
                Return items
            End Function


            ''' <summary>
            ''' Ranged lookup by artist: an artistId of 0 returns Nothing, otherwise each hour from
            ''' start to end inclusive is checked for items of the given type that have that artist.
            ''' </summary>
            Public Function GetArtistPlaysFromRelatedSchedulingHours(startSequence As Integer, endSequence As Integer, itemType As MyriadItemTypes, artistId As Integer) As List(Of LogItem)
                If Me.RelatedSchedulingHours Is Nothing Then
                    Return Nothing
                End If
                If artistId = 0 Then
                    Return Nothing
                End If
                Dim startSchedulingHourUtc As DateTime = LogItemSequence.GetUtcDateTimeFromSequenceBase(startSequence)
                Dim endSchedulingHourUtc As DateTime = LogItemSequence.GetUtcDateTimeFromSequenceBase(endSequence)
                Dim items As New List(Of LogItem)
                Dim currSchedHourUtc As DateTime = startSchedulingHourUtc
                While currSchedHourUtc <= endSchedulingHourUtc
                    Dim rsh As SchedulingHour = Nothing
                    Dim found As Boolean = Me.RelatedSchedulingHours.TryGetValue(currSchedHourUtc, rsh)
                    If found Then
                        If rsh?.LogItems IsNot Nothing Then
                            Dim r = From i In rsh.LogItems Where i.ItemType = itemType AndAlso i.HasArtist(artistId)
                            items.AddRange(r.ToList)
                        End If
                    End If
                    currSchedHourUtc = currSchedHourUtc + TimeSpan.FromHours(1)
                End While
                Return items
            End Function

            ''' <summary>
            ''' Artist lookup over every stored hour, in dictionary enumeration order; Nothing for a
            ''' missing dictionary or an artistId of 0.
            ''' </summary>
            Public Function GetArtistPlaysFromRelatedSchedulingHours(itemType As MyriadItemTypes, artistId As Integer) As List(Of LogItem)
                If Me.RelatedSchedulingHours Is Nothing Then
                    Return Nothing
                End If
                If artistId = 0 Then
                    Return Nothing
                End If

                Dim items As New List(Of LogItem)
                For Each rsh In Me.RelatedSchedulingHours.Values
                    If rsh?.LogItems IsNot Nothing Then
                        Dim r = From i In rsh.LogItems Where i.ItemType = itemType AndAlso i.HasArtist(artistId)
                        items.AddRange(r.ToList)
                    End If
                Next
                Return items
            End Function

        End Class

        Friend Class MediaItemInfo : Inherits LogItemTiming.MediaItemTimingClass

            Public ItemTitleId As Integer

            Public ReadOnly ArtistIds As New List(Of Integer)

            Public AlbumId As Integer


            Public FirstReleaseYear As Int16?

            Public ReadOnly ItemAttributes As New List(Of ItemAttribute)


            ''' <summary>
            ''' Maps a day number (1 = Monday through 7 = Sunday) to a bitmask in which bit n set
            ''' blocks local hour n. Created on first use, so Nothing means no restrictions at all.
            ''' </summary>
            Private _DayHourRestrictions As Dictionary(Of Integer, Integer)

            Friend MediaItemRestrictions As MediaItemSchedulingRestrictions

            ''' <summary>
            ''' A second call for the same day replaces its mask rather than combining with it.
            ''' </summary>
            Public Sub AddDayHourRestriction(dayNumber As Integer, value As Integer)
                If Me._DayHourRestrictions Is Nothing Then
                    Me._DayHourRestrictions = New Dictionary(Of Integer, Integer)
                End If
                If Me._DayHourRestrictions.ContainsKey(dayNumber) Then
                    Me._DayHourRestrictions(dayNumber) = value
                Else
                    Me._DayHourRestrictions.Add(dayNumber, value)
                End If
            End Sub

            ''' <summary>
            ''' Converts the UTC time to the machine's local time, so the result depends on the
            ''' local time zone. Days with no entry are always valid.
            ''' </summary>
            Public Function IsValidForHour(testDateTimeUtc As DateTime) As Boolean
                If Me._DayHourRestrictions Is Nothing Then
                    Return True
                End If

                Dim localDateTime As DateTime = testDateTimeUtc.ToLocalTime
                Dim dayOfWeek As Integer = localDateTime.DayOfWeek
                If dayOfWeek = 0 Then dayOfWeek = 7 'localtimes are sun-sat, but this code was originally written for Mon-Sun values 
                Dim hourNumber As Integer = localDateTime.Hour

                If Not Me._DayHourRestrictions.ContainsKey(dayOfWeek) Then
                    Return True
                End If

                ' Example: a mask of 16384 (bit 14) for day 3 makes 14:00 to 14:59 local on
                ' Wednesday invalid. Any nonzero result of the bitwise And counts as True, so the
                ' hour is rejected.
                If (Me._DayHourRestrictions(dayOfWeek) And CLng(Math.Pow(2, hourNumber))) Then Return False Else Return True


            End Function

            Public LinkedFutureMoves As List(Of FutureMoves.MediaItemFutureMove)

            ''' <summary>
            ''' A Nothing list gives False. The cast to SimpleItemAttribute is reached only for
            ''' attributes of the given station, because AndAlso stops at the first false test; such
            ''' attributes must be of that type or the cast throws.
            ''' </summary>
            Public Function HasAttribute(stationId As Integer, attributeType As AttributeTypeInfo.AttributesTypeEnum, attributeNumbers As List(Of Integer)) As Boolean
                If attributeNumbers Is Nothing Then Return False

                Return Me.ItemAttributes.Where(Function(a) a.StationId = stationId AndAlso CType(a, SimpleItemAttribute).AttributeType = attributeType AndAlso attributeNumbers.Contains(CType(a, SimpleItemAttribute).AttributeNumber)).Any
            End Function

            ''' <summary>
            ''' Single-number form: true when any attribute of that station and type has exactly
            ''' this number.
            ''' </summary>
            Public Function HasAttribute(stationId As Integer, attributeType As AttributeTypeInfo.AttributesTypeEnum, attributeNumber As Integer) As Boolean
                Return Me.ItemAttributes.Where(Function(a) a.StationId = stationId AndAlso CType(a, SimpleItemAttribute).AttributeType = attributeType AndAlso CType(a, SimpleItemAttribute).AttributeNumber = attributeNumber).Any
            End Function



            ''' <summary>
            ''' Leaves every field at its default and the lists empty.
            ''' </summary>
            Public Sub New()
            End Sub
            ''' <summary>
            ''' The base constructor runs first with the same arguments. When fromMediaItem is
            ''' Nothing, only that base setup applies and the fields here keep their defaults.
            ''' Artist ids are taken in the order of the item's Artists, and its attribute objects
            ''' are added to ItemAttributes.
            ''' </summary>
            Public Sub New(fromMediaItem As MediaItem, attributesStationId As Integer?)
                MyBase.New(fromMediaItem, attributesStationId)
                If fromMediaItem IsNot Nothing Then
                    With fromMediaItem
                        ItemTitleId = .ItemTitleId
                        AlbumId = .AlbumId
                        If .Artists.Count > 0 Then
                            Me.ArtistIds.AddRange((From a In .Artists Select a.ArtistId))
                        End If
                        FirstReleaseYear = .FirstReleaseYear
                        Me.ItemAttributes.AddRange(.ItemAttributes)
                    End With
                End If
            End Sub

        End Class


    End Class

End Namespace
