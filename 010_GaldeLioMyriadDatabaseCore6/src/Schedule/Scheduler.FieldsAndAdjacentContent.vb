' Keeps the scheduler's state for one station: the attribute numbers of the most recent song and
' link, and separation counts per attribute value. It also chooses the next category from a list
' of slots under in-a-row and separation limits. InitialiseAdjacentInformation seeds a record from
' the station's attribute lists with counts of -1. StorePreviousItem writes the attributes of a
' placed item, IncrementSchedulingSeparations raises the counts, and ChooseCategory reads them
' back. Storing and incrementing share one lock, while ResetAdjacentItemCounts clears all four
' records without taking it.
Imports System.ComponentModel
Imports GaldeLio.Common6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6.Schedule.Rules
Imports GaldeLio.MyriadMediaEngineCore6

Namespace Schedule

Partial Public Class Scheduler
    Implements INotifyPropertyChanged
#Region "* * * P r i v a t e   M e m b e r   V a r i a b l e s * * *"

    Private ReadOnly _MetricsWatcher As New Metrics.ObjectWatcher(Me)
    Private ReadOnly _StationId As Integer = 0
    ''' <summary>
    ''' Station whose attribute lists and media item attributes are read; it falls back to
    ''' _StationId when no storage is given.
    ''' </summary>
    Private ReadOnly _AttributesStationId As Integer = 0

    ''' <summary>
    ''' Guards StoreAdjacentItemInternal and IncrementSchedulingSeparations so that writing an
    ''' item's attributes and raising the counts never interleave.
    ''' </summary>
    Private ReadOnly _AdjacentInformationLock As New Object
    ''' <summary>
    ''' Only the previous link and previous song records are written in this part of the class; the
    ''' two next-item records are cleared with the others by ResetAdjacentItemCounts.
    ''' </summary>
    Private ReadOnly _PreviousLinkInformation As New AdjacentItemsInfo
    Private ReadOnly _PreviousSongInformation As New AdjacentItemsInfo
    Private ReadOnly _NextSongInformation As New AdjacentItemsInfo
    Private ReadOnly _NextLinkInformation As New AdjacentItemsInfo

    Private ReadOnly _MediaItemCache As New Dictionary(Of Integer, MediaItem)
    Private ReadOnly _StationRulesCache As New Dictionary(Of Integer, StationRules)
    Private ReadOnly _PerClockStationRulesCache As New Dictionary(Of Integer, StationRules)

    Private ReadOnly _MediaItemHistoryCache As New Dictionary(Of Integer, ItemHistoryStruct)
    Private ReadOnly _ItemTitleHistoryCache As New Dictionary(Of Integer, ItemHistoryStruct)
    Private ReadOnly _ArtistHistoryCache As New Dictionary(Of Integer, ItemHistoryStruct)
    Private ReadOnly _ArtistGroupHistoryCache As New Dictionary(Of Integer, ItemHistoryStruct)
    Private ReadOnly _ItemAlbumHistoryCache As New Dictionary(Of Integer, ItemHistoryStruct)

    Private ReadOnly _MediaItemHourProtectionHistoryCache As New Dictionary(Of Integer, HourProtectionHistory)
    Private ReadOnly _ItemTitleHourProtectionHistoryCache As New Dictionary(Of Integer, HourProtectionHistory)
    Private ReadOnly _ArtistHourProtectionHistoryCache As New Dictionary(Of Integer, HourProtectionHistory)
    Private ReadOnly _ArtistGroupHourProtectionHistoryCache As New Dictionary(Of Integer, HourProtectionHistory)
    Private ReadOnly _ItemAlbumHourProtectionHistoryCache As New Dictionary(Of Integer, HourProtectionHistory)

    Private ReadOnly _ArtistGroupMembership As New Dictionary(Of Integer, List(Of ArtistGroupInfo))

    ''' <summary>
    ''' Keyed by item type; SetMediaPackets replaces its whole content.
    ''' </summary>
    Friend ReadOnly MediaPackets As New Dictionary(Of MyriadItemTypes, List(Of SchedulableMediaPacket))

#End Region
#Region "P u b l i c   C o m m a n d s"

    ''' <summary>
    ''' Leaves both station ids at 0 and assigns no storage.
    ''' </summary>
    Private Sub New()

    End Sub

    ''' <summary>
    ''' With storage, the database maps the station to the station whose attributes it uses; without
    ''' storage, both ids are the same.
    ''' </summary>
    Public Sub New(ByVal storage As Storage, ByVal stationId As Integer)
        _ScheduleStorage = storage
        _StationId = stationId
        If (storage IsNot Nothing) Then
            _AttributesStationId = storage.MyriadDatabase.GetStationAttributesId(stationId)
        Else
            _AttributesStationId = _StationId
        End If
    End Sub

#End Region
#Region "P r i v a t e   M e t h o d s"

    ''' <summary>
    ''' Does nothing unless both the record and the storage exist, so a scheduler built without
    ''' storage keeps empty records.
    ''' </summary>
    Private Sub InitialiseAdjacentInformation(ByVal info As AdjacentItemsInfo, ByVal itemType As MyriadItemTypes)
        If info IsNot Nothing AndAlso _ScheduleStorage IsNot Nothing Then
            With info
                .AttributeInARow.Clear()
                .AttributeSeparation.Clear()
                ' Every available attribute type gets an empty in-a-row entry and a separation
                ' table built from the station's attribute list for that item type; a Nothing list
                ' leaves the table empty.
                For Each type As AttributeTypeInfo.AttributesTypeEnum In Storage.GetAvailableAttributeTypes(IsSchedulePlusEnabled, True, False)
                    .AttributeInARow.Add(type, New AdjacentItemAttributeInfo)
                    Dim attributes As New Dictionary(Of Integer, AdjacentItemAttributeInfo)
                    Dim values As List(Of StationAttribute) = _ScheduleStorage.MyriadDatabase.GetStationAttributes(_AttributesStationId, CType(itemType, MediaItemTypes), type, False)
                    If values IsNot Nothing Then
                        For Each value As StationAttribute In values
                            ' A count of -1 marks a value not seen yet:
                            ' IncrementSchedulingSeparations skips it and ChooseCategory accepts
                            ' it. A duplicate attribute number in the list makes Add throw.
                            attributes.Add(value.AttributeNumber, New AdjacentItemAttributeInfo With {.AttributeNumber = value.AttributeNumber, .Count = -1, .TempInfo = value})
                        Next
                    End If
                    .AttributeSeparation.Add(type, attributes)
                Next
                ' Tags are loaded separately, with no separation table and no -1 count.
                Dim tags As List(Of StationAttribute) = _ScheduleStorage.MyriadDatabase.GetStationAttributes(_AttributesStationId, CType(itemType, MediaItemTypes), AttributeTypeInfo.AttributesTypeEnum.ItemTag, False)
                If tags IsNot Nothing Then
                    For Each tag As StationAttribute In tags
                        .TagsInARow.Add(tag.AttributeNumber, New AdjacentItemAttributeInfo With {.AttributeNumber = tag.AttributeNumber, .TempInfo = tag})
                    Next
                End If
            End With
        End If
    End Sub

    ''' <summary>
    ''' A Nothing argument keeps the current packets; otherwise the dictionary is emptied and
    ''' refilled with the same list objects, so later changes to those lists show through.
    ''' </summary>
    Friend Sub SetMediaPackets(ByVal packetsDictionary As Dictionary(Of MyriadItemTypes, List(Of SchedulableMediaPacket)))
        If packetsDictionary IsNot Nothing Then
            MediaPackets.Clear()
            For Each pair As KeyValuePair(Of MyriadItemTypes, List(Of SchedulableMediaPacket)) In packetsDictionary
                MediaPackets.Add(pair.Key, pair.Value)
            Next
        End If
    End Sub

#End Region
#Region "C u r r e n t   C o n t e n t"

    ''' <summary>
    ''' Only links and songs are recorded; any other item type is ignored.
    ''' </summary>
    Friend Sub StorePreviousItem(ByVal item As LogItem)
        If item IsNot Nothing Then
            Select Case item.ItemType
                Case MyriadItemTypes.Link
                    StoreAdjacentItemInternal(item, _PreviousLinkInformation)
                Case MyriadItemTypes.Song
                    StoreAdjacentItemInternal(item, _PreviousSongInformation)
            End Select
        End If
    End Sub

    ''' <summary>
    ''' For every available attribute type, it takes the item's attribute number and falls back to
    ''' the first scheduled attribute from the item's settings when that number is 0. It stores the
    ''' result in the record, then replaces the tag set from the media item.
    ''' </summary>
    Private Sub StoreAdjacentItemInternal(ByVal item As LogItem, ByVal info As AdjacentItemsInfo)
        If item IsNot Nothing Then
            SyncLock _AdjacentInformationLock
                With item
                    For Each type As AttributeTypeInfo.AttributesTypeEnum In Storage.GetAvailableAttributeTypes(IsSchedulePlusEnabled, True, False)
                        Dim attributeNumber As Integer
                        Select Case type
                            Case AttributeTypeInfo.AttributesTypeEnum.Custom, AttributeTypeInfo.AttributesTypeEnum.Genre, AttributeTypeInfo.AttributesTypeEnum.Mood, AttributeTypeInfo.AttributesTypeEnum.Orchestra, Is >= LogItem.INFORMATION_ARRAYSIZE
                                ' These four types, and any type with no Information slot, are read
                                ' from the media item's first attribute for the attributes station.
                                ' A missing media item or missing attribute gives 0.
                                Dim attributeValue As Integer? = item.MediaItem?.GetFirstAttribute(_AttributesStationId, type)
                                attributeNumber = If(attributeValue.HasValue, attributeValue.Value, 0)
                            Case Else
                                ' The Information array is offset by one from the type value, so a
                                ' type whose value is 2 reads Information(3).
                                attributeNumber = CInt(.Information(1 + type))
                        End Select
                        ' Covers both a stored 0 and a missing media item or attribute in the
                        ' branch above.
                        If attributeNumber = 0 Then
                            attributeNumber = .SchedulerSettings.GetFirstScheduledAttribute(type)
                        End If
                        info.SetAttributeNumber(type, attributeNumber)
                    Next
                    ' With no media item, Nothing is passed as the tag list.
                    info.SetTagsInARow(.MediaItem?.GetAttributeNumbers(_AttributesStationId, AttributeTypeInfo.AttributesTypeEnum.ItemTag))
                End With
            End SyncLock
        End If
    End Sub

    ''' <summary>
    ''' Called after an item is placed, so each tracked attribute value moves one item further from
    ''' its last use.
    ''' </summary>
    Friend Sub IncrementSchedulingSeparations(ByVal itemType As MyriadItemTypes)
        SyncLock _AdjacentInformationLock
            Dim info As AdjacentItemsInfo
            Select Case itemType
                Case MyriadItemTypes.Link
                    info = _PreviousLinkInformation
                Case MyriadItemTypes.Song
                    info = _PreviousSongInformation
                Case Else
                    ' Leaving the Sub here still releases the lock, since SyncLock exits on any
                    ' path.
                    Exit Sub
            End Select
            For Each type As AttributeTypeInfo.AttributesTypeEnum In Storage.GetAvailableAttributeTypes(IsSchedulePlusEnabled, True, False)
                ' Clears the current attribute number of each type before the counts are raised.
                info.SetAttributeNumber(type, 0)
                If info.AttributeSeparation.ContainsKey(type) Then
                    ' Each entry's own count is raised in parallel, and -1 entries stay unseen.
                    ' For example, counts {5: -1, 7: 2} become {5: -1, 7: 3}.
                    Parallel.ForEach(info.AttributeSeparation(type), Sub(kvp As KeyValuePair(Of Integer, AdjacentItemAttributeInfo))
                                                                         If (kvp.Value.Count >= 0) Then
                                                                             kvp.Value.Count += 1
                                                                         End If
                                                                     End Sub)
                End If
            Next
        End SyncLock
    End Sub

    ''' <summary>
    ''' Used to start a fresh sequence; each record's contents are cleared without taking
    ''' _AdjacentInformationLock.
    ''' </summary>
    Friend Sub ResetAdjacentItemCounts()
        _PreviousSongInformation.ClearInformation()
        _PreviousLinkInformation.ClearInformation()
        _NextSongInformation.ClearInformation()
        _NextLinkInformation.ClearInformation()
    End Sub

#End Region
#Region "S c h e d u l i n g"

    ' Determines the next category to schedule from the available slots, based on the previous category and the station rules.
    Private Function ChooseCategory(ByVal itemType As MyriadItemTypes, ByVal slots As List(Of Short), ByVal rules As StationRules, ByVal generator As Random) As Integer
        ' 0 means no category was chosen, both here and when every slot has been ruled out.
        If slots Is Nothing OrElse slots.Count = 0 Then
            Return 0
        End If

        ' Works on a copy so the removals below never change the caller's list.
        Dim slotsList As List(Of Short) = slots.ToList

        ' Any type other than Song uses the link record and link criteria.
        Dim info As AdjacentItemsInfo = If(itemType = MyriadItemTypes.Song, _PreviousSongInformation, _PreviousLinkInformation)
        Dim categoryCriteria As Dictionary(Of Integer, PerAttributeCriteria) = If(itemType = MyriadItemTypes.Song, rules?.Settings?.SongCategoryCriteria, rules?.Settings?.LinkCategoryCriteria)

        ' Requires the Category entry that InitialiseAdjacentInformation adds; without it the
        ' indexer throws.
        Dim prevAttr As AdjacentItemAttributeInfo = info.AttributeInARow(AttributeTypeInfo.AttributesTypeEnum.Category)
        Dim criteria As PerAttributeCriteria = Nothing
        If rules IsNot Nothing AndAlso categoryCriteria IsNot Nothing AndAlso prevAttr.AttributeNumber > 0 Then
            If categoryCriteria.TryGetValue(prevAttr.AttributeNumber, criteria) Then
                ' If we haven't reached min in a row and this category is one that allows it, repeat this category.
                If criteria.MinInRow > 0 AndAlso prevAttr.Count < criteria.MinInRow Then
                    ' A category below its minimum run is returned at once, without checking that
                    ' it is among the slots.
                    Return prevAttr.AttributeNumber
                End If
                ' If we're at the Max in a row already remove this category as a possible choice.
                If criteria.MaxInRow > 0 AndAlso prevAttr.Count >= criteria.MaxInRow Then
                    ' RemoveAll drops every copy of the category, since a slot list may name it
                    ' more than once.
                    slotsList.RemoveAll(Function(element As Short) element = prevAttr.AttributeNumber)
                End If
                If itemType = MyriadItemTypes.Song Then
                    If criteria.PreventFollowBy IsNot Nothing Then
                        ' Only songs apply the follow-by exclusions of the previous category.
                        For Each item In criteria.PreventFollowBy
                            Dim value As Integer = item
                            slotsList.RemoveAll(Function(element As Short) element = value)
                        Next
                    End If
                End If
            End If
        End If

        ' Each pass either returns or removes the picked category, so the loop ends. A category
        ' listed twice in the slots is twice as likely to be picked.
        Do While slotsList.Count > 0
            Dim index As Integer = generator.Next(0, slotsList.Count)
            Dim choice As Short = slotsList(index)
            ' Repeating the previous category needs its criteria and a run count below MaxInRow,
            ' so a MaxInRow of 0 or no criteria removes it.
            If choice = prevAttr.AttributeNumber Then
                ' If we can still repeat this category, do it.
                If criteria IsNot Nothing AndAlso prevAttr.Count < criteria.MaxInRow Then
                    Return choice
                Else
                    slotsList.RemoveAll(Function(element As Short) element = choice)
                End If
            ElseIf IsSchedulePlusEnabled AndAlso categoryCriteria IsNot Nothing Then
                Dim slotSeparation As PerAttributeCriteria = Nothing
                ' Otherwise, we must make sure that either this category has no separation value or it is 
                ' enough min separation away from the last similar category.
                If categoryCriteria.TryGetValue(choice, slotSeparation) AndAlso slotSeparation.Separation >= 0 Then
                    Dim attr As AdjacentItemAttributeInfo = Nothing
                    If info.AttributeSeparation(AttributeTypeInfo.AttributesTypeEnum.Category).TryGetValue(choice, attr) Then
                        ' Accepts an unseen value or one far enough from its last use. With
                        ' Separation 3, a count of 3 is accepted and a count of 2 drops the
                        ' category.
                        If attr.Count = -1 Or attr.Count >= slotSeparation.Separation Then
                            Return choice
                        Else
                            slotsList.RemoveAll(Function(element As Short) element = choice)
                        End If
                    Else
                        ' A category with no separation record for this station is accepted.
                        Return choice
                    End If
                Else
                    ' A category without criteria or with a negative Separation has no separation
                    ' limit.
                    Return choice
                End If
            Else
                ' Without Schedule Plus or category criteria, any picked category other than the
                ' previous one is accepted.
                Return choice
            End If
        Loop

        ' Nothing found at this point.
        Return 0
    End Function

#End Region

End Class

End Namespace
