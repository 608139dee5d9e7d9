Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Runtime.CompilerServices
Imports System.Windows
Imports System.Windows.Threading
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.Packets
Imports GaldeLio.MyriadDatabaseCore6.Schedule
Imports GaldeLio.MyriadDatabaseCore6.UI.Schedule
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadMediaEngineCore6.UI
Imports GaldeLio.Publishing6
Imports GongSolutions.Wpf.DragDrop
Imports Telerik.Windows.Controls
Imports Telerik.Windows.Controls.GridView


Namespace Schedule
Partial Public Class EditClockWindow
    Inherits System.Windows.Window
    Implements IDropTarget

#Region "Misc Functions"
#Region "Drop Functions"
    ''' <summary>
    ''' Handles drops onto the clock list: it reorders or copies existing entries, or adds a new
    ''' entry built from the kind of object dragged in. Start times are recalculated after every
    ''' change that inserts or moves an entry.
    ''' </summary>
    Private Async Sub Drop(dropInfo As IDropInfo) Implements IDropTarget.Drop
        If dropInfo IsNot Nothing AndAlso dropInfo.Data IsNot Nothing Then

            ' get the item being dragged
            Dim itemView = TryCast(dropInfo.Data, ClockItemViewModel)

            ' confirm we're targeting the clock being edited
            If dropInfo.TargetCollection Is ClockItemViews Then
                ' If we're dragging items on the clock list, they should be moved (will be by default)
                If dropInfo.DragInfo?.VisualSource Is dropInfo.VisualTarget Then
                    ' ensure item is actually moved within the collection
                    dropInfo.NotHandled = False

                    ' confirm item is actually within the collection being dragged from
                    If Not TypeOf dropInfo.DragInfo.Data Is ClockItemViewModel Then
                        ' Data that is not a clock item, dragged within the list, is left to the
                        ' default drop handling.
                        dropInfo.NotHandled = True
                        Return
                    End If
                    Dim index = ClockItemViews.IndexOf(TryCast(dropInfo.DragInfo.Data, ClockItemViewModel))
                    ' If the dragged item is not in the list, nothing changes and start times are
                    ' not recalculated.
                    If index < 0 Then Return

                    ' move or copy the item
                    If dropInfo.Effects = DragDropEffects.Move Then
                        ' move
                        Dim index2 = dropInfo.InsertIndex
                        ' When moving an item down the list, the insert index still counts the
                        ' item's old slot, so it is reduced by one. For example, dragging the item
                        ' at 2 to insert index 5 moves it to 4.
                        If dropInfo.DragInfo.SourceIndex < index2 Then
                            index2 -= 1
                        End If
                        ' Clock.ClockItems and ClockItemViews must stay in step at the same
                        ' indexes. Every move and insert here is applied to both with the same
                        ' index, and the view for each new entry is built from the item just
                        ' inserted.
                        Clock.ClockItems.Move(index, index2)
                        ClockItemViews.Move(index, index2)
                    Else
                        ' copy
                        Dim newItem = Clock.ClockItems(index).DeepCopy()
                        ' The copy goes in at the insert index unadjusted, because the original
                        ' stays where it is.
                        If newItem IsNot Nothing Then
                            Clock.ClockItems.Insert(dropInfo.InsertIndex, newItem)
                            ClockItemViews.Insert(dropInfo.InsertIndex, GetNewClockItemViewModel(newItem))
                        End If
                    End If

                    ' update times
                    Await UpdateClockItemsStartTimesAsync()
                Else
                    ' if we're dragging from another collection, we're adding an item (but (in the case of media items) not removing it from source playlist
                    Dim dropFilterItemType = TryCast(dropInfo.DragInfo?.Data, FilterItemType)
                    ' The data types are checked in order and the first match returns, so a type
                    ' matched earlier is never handled by a later branch.
                    If dropFilterItemType IsNot Nothing Then
                        ' create the new log item based on item type of the filter item
                        Dim newItem = Clock.GetNewLogItem(dropFilterItemType.ItemType, _DefaultChainType, _MyriadDatabase)
                        If newItem IsNot Nothing Then
                            Select Case newItem.ItemType
                                Case MyriadItemTypes.VoiceTrack, MyriadItemTypes.AutomationCommand, MyriadItemTypes.Note
                                    ' if the item is a voice track, automation command or note, see if we've dropped after an existing item (so that we know where the item will be overlaid)
                                    If IsInRange(dropInfo.InsertIndex, 1, Clock.ClockItems.Count) Then
                                        ' get
                                        Dim referenceTime As TimeSpan = Clock.ClockItems(dropInfo.InsertIndex - 1).EstimatedEndUtc.TimeOfDay
                                        ' Rounds the previous item's end time down to the whole
                                        ' minute and adds one minute. For example, an end of
                                        ' 00:42:37 gives 00:43:00.
                                        referenceTime = New TimeSpan(referenceTime.Hours, referenceTime.Minutes, 0) + TimeSpan.FromMinutes(1)
                                        ' Caps the reference time at 59:59.999 so it never rolls
                                        ' into the next hour. For example, an end of 00:59:30
                                        ' would give 01:00:00 and is held at 00:59:59.999.
                                        referenceTime = Min(referenceTime, New TimeSpan(0, 0, 59, 59, 999))
                                        ' Keeps the date of the new item's existing reference and
                                        ' replaces only its time of day.
                                        newItem.ReferenceDateTimeUtc = newItem.ReferenceDateTimeUtc.Date.Add(referenceTime)
                                    End If

                                Case MyriadItemTypes.Placeholder
                                    ' check PLACEHOLDER types
                                    Select Case dropFilterItemType.IntegerTag
                                        ' The filter's integer tag is copied into Information(3)
                                        ' so the placeholder keeps the variant that was dragged.
                                        ' Tag 101 also sets the title. Any other tag leaves the
                                        ' new item's values as created.
                                        Case 1
                                            ' if dropped item is a placeholder track, make sure the new item has the correct information values
                                            newItem.Information(3) = 1
                                        Case 101
                                            ' if dropped item is a placeholder track, make sure the new item has the correct information values
                                            newItem.ItemTitle = "Placeholder Voice Track"
                                            newItem.Information(3) = 101
                                        Case Else
                                            ' do nothing
                                    End Select
                            End Select
                            ' add the new item
                            Clock.ClockItems.Insert(dropInfo.InsertIndex, newItem)
                            ClockItemViews.Insert(dropInfo.InsertIndex, GetNewClockItemViewModel(newItem))

                            ' update times
                            Await UpdateClockItemsStartTimesAsync()
                        End If
                        dropFilterItemType = Nothing
                        ' The effect is set to Copy even when no log item could be created.
                        dropInfo.Effects = DragDropEffects.Copy
                        Return
                    End If

                    ' if we're dragging from a splitgroup filter, prepare to drop the item
                    Dim dropFilterSplitGroup = TryCast(dropInfo.DragInfo?.Data, FilterSplitGroup)
                    ' Sweeper split groups use the sweeper chain type; all others use the window's
                    ' default chain type.
                    If dropFilterSplitGroup IsNot Nothing Then
                        ' create the new log item
                        Dim newItem = Clock.GetNewLogItem(MyriadItemTypes.SplitGroup, If(dropFilterSplitGroup.SplitGroup.IsSweeper, LogItemChainTypeEnum.Sweeper, _DefaultChainType), _MyriadDatabase)
                        If newItem IsNot Nothing Then

                            ' Assign split group information
                            newItem.ItemTitle = dropFilterSplitGroup.SplitGroup.GroupTitle
                            ' Information(1) carries the split group id. Clocks and station rules
                            ' use the same slot for their references.
                            newItem.Information(1) = dropFilterSplitGroup.SplitGroup.GroupId

                            ' add the new item
                            Clock.ClockItems.Insert(dropInfo.InsertIndex, newItem)
                            ClockItemViews.Insert(dropInfo.InsertIndex, GetNewClockItemViewModel(newItem))

                            ' update times
                            Await UpdateClockItemsStartTimesAsync()
                        End If
                        dropFilterSplitGroup = Nothing
                        dropInfo.Effects = DragDropEffects.Copy
                        Return
                    End If

                    ' if we're dragging from a stationattribute filter prepare to drop the item
                    Dim dropFilterStationAttribute = TryCast(dropInfo.DragInfo?.Data, FilterStationAttribute)
                    If dropFilterStationAttribute IsNot Nothing Then
                        ' create the new log item based on item type of the station attribute
                        Dim newItem = Clock.GetNewLogItem(CType(dropFilterStationAttribute.Attribute.ItemType, MyriadItemTypes), _DefaultChainType, _MyriadDatabase)
                        If newItem IsNot Nothing Then

                            ' add relevant attributes to the new log item
                            Select Case dropFilterStationAttribute.Attribute.AttributeType
                                ' Each attribute type writes its number and description to its own
                                ' Information slot: Genre 2, Type 3, Rotation 4, Category 5. Those
                                ' four types also get a scheduler attribute added.
                                Case (AttributeTypeInfo.AttributesTypeEnum.Genre)
                                    newItem.SchedulerSettings.ItemAttributes.Add(New ItemAttribute(_AttributesStationId, AttributeTypeInfo.AttributesTypeEnum.Genre, 1, dropFilterStationAttribute.Attribute.AttributeNumber))
                                    newItem.Information(2) = dropFilterStationAttribute.Attribute.AttributeNumber
                                    newItem.InformationString(2) = dropFilterStationAttribute.Attribute.Description
                                Case (AttributeTypeInfo.AttributesTypeEnum.Type)
                                    newItem.SchedulerSettings.ItemAttributes.Add(New ItemAttribute(_AttributesStationId, AttributeTypeInfo.AttributesTypeEnum.Type, 1, dropFilterStationAttribute.Attribute.AttributeNumber))
                                    newItem.Information(3) = dropFilterStationAttribute.Attribute.AttributeNumber
                                    newItem.InformationString(3) = dropFilterStationAttribute.Attribute.Description
                                Case (AttributeTypeInfo.AttributesTypeEnum.Rotation)
                                    newItem.SchedulerSettings.ItemAttributes.Add(New ItemAttribute(_AttributesStationId, AttributeTypeInfo.AttributesTypeEnum.Rotation, 1, dropFilterStationAttribute.Attribute.AttributeNumber))
                                    newItem.Information(4) = dropFilterStationAttribute.Attribute.AttributeNumber
                                    newItem.InformationString(4) = dropFilterStationAttribute.Attribute.Description
                                Case (AttributeTypeInfo.AttributesTypeEnum.Category)
                                    newItem.SchedulerSettings.ItemAttributes.Add(New ItemAttribute(_AttributesStationId, AttributeTypeInfo.AttributesTypeEnum.Category, 1, dropFilterStationAttribute.Attribute.AttributeNumber))
                                    newItem.Information(5) = dropFilterStationAttribute.Attribute.AttributeNumber
                                    newItem.InformationString(5) = dropFilterStationAttribute.Attribute.Description
                                ' An uncategorised attribute adds no attribute or information, but
                                ' the item is still inserted.
                                Case (AttributeTypeInfo.AttributesTypeEnum.UnCategorised)
                                Case Else
                                    ' do nothing
                            End Select

                            ' add the new item
                            Clock.ClockItems.Insert(dropInfo.InsertIndex, newItem)
                            ClockItemViews.Insert(dropInfo.InsertIndex, GetNewClockItemViewModel(newItem))

                            ' update times
                            Await UpdateClockItemsStartTimesAsync()
                        End If

                        dropFilterStationAttribute = Nothing
                        dropInfo.Effects = DragDropEffects.Copy
                        Return
                    End If

                    ' if we're dragging from a media item filter, prepare to drop the item
                    Dim dropFilterMediaItem = TryCast(dropInfo.DragInfo?.Data, FilterMediaItem)
                    If dropFilterMediaItem IsNot Nothing Then
                        ' get the full media item
                        Dim dropMediaItem2 = MyriadDatabase.Media.ReadItem(dropFilterMediaItem.MediaId, AttributesStationId, MediaItemAdditionalInfoEnum.TrackCommands, True, True)
                        ' If the media item cannot be read, no log item can be built, so the drop
                        ' is refused.
                        If dropMediaItem2 Is Nothing Then
                            dropInfo.Effects = DragDropEffects.None
                            Return
                        End If

                        ' create the new log item and assign it's mediaid and title
                        Dim sharedLog = MyriadDatabase.GetSharedPlayoutLog(Station.FamilyStationId, False)
                        ' A log item is built from a media item through the shared playout log, so
                        ' without that log the drop is refused.
                        If sharedLog Is Nothing Then
                            dropInfo.Effects = DragDropEffects.None
                            Return
                        End If
                        Dim newItem = sharedLog.GetNewLogItemFromMediaItem(dropMediaItem2)
                        If newItem Is Nothing Then
                            dropInfo.Effects = DragDropEffects.None
                            Return
                        End If

                        ' if originally dropped item was an attribute (by its FilterStationAttribute parent), then only apply this attribute to match that of the cloned
                        Dim dropFilterItemBase As FilterItemBase = dropFilterMediaItem.GetParentFilterItem()
                        ' When the media item was listed under a station attribute, its scheduled
                        ' attributes of that type are replaced by that single attribute.
                        ' ConfigureExistingLogItem runs afterwards so the item is set up with the
                        ' replacement already in place. Otherwise this branch does not call it.
                        If TypeOf dropFilterItemBase Is FilterStationAttribute Then
                            Dim dropFilterStationAttribute2 As FilterStationAttribute = DirectCast(dropFilterItemBase, FilterStationAttribute)
                            newItem.SchedulerSettings.RemoveAllScheduledAttributesByType(_AttributesStationId, dropFilterStationAttribute2.Attribute.AttributeType)
                            newItem.SetFirstScheduledAttribute(_AttributesStationId, dropFilterStationAttribute2.Attribute.AttributeType, dropFilterStationAttribute2.Attribute.AttributeNumber)
                            dropFilterStationAttribute2 = Nothing
                            Clock.ConfigureExistingLogItem(newItem, _MyriadDatabase)
                        End If

                        ' add the new item
                        Clock.ClockItems.Insert(dropInfo.InsertIndex, newItem)
                        ClockItemViews.Insert(dropInfo.InsertIndex, GetNewClockItemViewModel(newItem))

                        ' update times
                        Await UpdateClockItemsStartTimesAsync()
                        ' The media item source is not changed; the clock gets a new log item.
                        dropInfo.Effects = DragDropEffects.Copy
                        Return
                    End If

                    ' if we're dragging from a clockinfo filter, prepare to drop the item
                    Dim dropFilterClockInfo = TryCast(dropInfo.DragInfo?.Data, FilterClockInfo)
                    If dropFilterClockInfo IsNot Nothing Then
                        ' create the new log item based on item type of the filter item
                        Dim newItem = Clock.GetNewLogItem(MyriadItemTypes.Clock, _DefaultChainType, _MyriadDatabase)
                        If newItem IsNot Nothing Then

                            ' add the clock reference
                            newItem.Information(1) = dropFilterClockInfo.ClockInfo.ClockReference
                            ' ItemReference is only overwritten when the clock has a non-empty
                            ' Guid.
                            If dropFilterClockInfo.ClockInfo.Guid <> Guid.Empty Then
                                newItem.ItemReference = dropFilterClockInfo.ClockInfo.Guid.ToString
                            End If
                            newItem.ItemTitle = dropFilterClockInfo.ClockInfo.ClockName

                            ' add the new item
                            Clock.ClockItems.Insert(dropInfo.InsertIndex, newItem)
                            ClockItemViews.Insert(dropInfo.InsertIndex, GetNewClockItemViewModel(newItem))

                            ' update times
                            Await UpdateClockItemsStartTimesAsync()
                        End If

                        ' clean up
                        dropFilterClockInfo = Nothing
                        dropInfo.Effects = DragDropEffects.Copy
                        Return
                    End If

                    ' if we're dragging from a station rules filter, prepare to drop the item
                    Dim dropFilterStationRulesInfo = TryCast(dropInfo.DragInfo?.Data, FilterStationRulesInfo)
                    If dropFilterStationRulesInfo IsNot Nothing Then
                        ' create the new log item based on item type of the filter item
                        Dim newItem = Clock.GetNewLogItem(MyriadItemTypes.StationRule, _DefaultChainType, _MyriadDatabase)
                        If newItem IsNot Nothing Then

                            ' add the station rule reference
                            newItem.Information(1) = dropFilterStationRulesInfo.StationRulesInfo.ElementReference
                            If dropFilterStationRulesInfo.StationRulesInfo.Guid <> Guid.Empty Then
                                newItem.ItemReference = dropFilterStationRulesInfo.StationRulesInfo.Guid.ToString
                            End If
                            newItem.ItemTitle = dropFilterStationRulesInfo.StationRulesInfo.ElementName

                            ' add the new item
                            Clock.ClockItems.Insert(dropInfo.InsertIndex, newItem)
                            ClockItemViews.Insert(dropInfo.InsertIndex, GetNewClockItemViewModel(newItem))

                            ' update times
                            Await UpdateClockItemsStartTimesAsync()
                        End If

                        ' clean up
                        dropFilterStationRulesInfo = Nothing
                        dropInfo.Effects = DragDropEffects.Copy
                        Return
                    End If

                    ' if we're dragging from the Clocks browser
                    Dim dropClockInfo = TryCast(dropInfo.DragInfo?.Data, ClockInfo)
                    If dropClockInfo IsNot Nothing Then
                        ' create the new log item based on item type of the filter item
                        Dim newItem = Clock.GetNewLogItem(MyriadItemTypes.Clock, _DefaultChainType, _MyriadDatabase)
                        If newItem IsNot Nothing Then

                            ' add the clock reference
                            newItem.Information(1) = dropClockInfo.ClockReference
                            newItem.ItemTitle = dropClockInfo.ClockName
                            If dropClockInfo.Guid <> Guid.Empty Then
                                newItem.ItemReference = dropClockInfo.Guid.ToString
                            End If

                            ' add the new item
                            Clock.ClockItems.Insert(dropInfo.InsertIndex, newItem)
                            ClockItemViews.Insert(dropInfo.InsertIndex, GetNewClockItemViewModel(newItem))

                            ' update times
                            Await UpdateClockItemsStartTimesAsync()
                        End If

                        ' clean up
                        dropClockInfo = Nothing
                        dropInfo.Effects = DragDropEffects.Copy
                        Return
                    End If

                    ' if we're dragging from the Clocks browser
                    Dim dropClock = TryCast(dropInfo.DragInfo?.Data, Clock)
                    ' Unlike a dropped ClockInfo, a dropped Clock sets no ItemReference.
                    If dropClock IsNot Nothing Then
                        ' create the new log item based on item type of the filter item
                        Dim newItem = Clock.GetNewLogItem(MyriadItemTypes.Clock, _DefaultChainType, _MyriadDatabase)
                        If newItem IsNot Nothing Then

                            ' add the clock reference
                            newItem.Information(1) = dropClock.ClockReference
                            newItem.ItemTitle = dropClock.ClockName

                            ' add the new item
                            Clock.ClockItems.Insert(dropInfo.InsertIndex, newItem)
                            ClockItemViews.Insert(dropInfo.InsertIndex, GetNewClockItemViewModel(newItem))

                            ' update times
                            Await UpdateClockItemsStartTimesAsync()
                        End If

                        ' clean up
                        dropClock = Nothing
                        dropInfo.Effects = DragDropEffects.Copy
                        Return
                    End If

                    ' if we're dragging from a media item browser
                    Dim dropMediaItem = GetMediaItemFromObject(dropInfo.Data)
                    ' This looks at dropInfo.Data rather than DragInfo.Data. The item is re-read
                    ' with chart titles, track commands and categories before use.
                    If dropMediaItem IsNot Nothing Then
                        ' get the full media item
                        dropMediaItem = _MyriadDatabase.Media.ReadItem(dropMediaItem.MediaId, AttributesStationId, MediaItemAdditionalInfoEnum.ChartTitles Or MediaItemAdditionalInfoEnum.TrackCommands Or MediaItemAdditionalInfoEnum.Categories, True, False)
                        If dropMediaItem Is Nothing Then
                            dropInfo.Effects = DragDropEffects.None
                            Return
                        End If

                        ' create the new log item and assign it's mediaid and title
                        Dim sharedLog = MyriadDatabase.GetSharedPlayoutLog(Station.FamilyStationId, False)
                        If sharedLog Is Nothing Then
                            dropInfo.Effects = DragDropEffects.None
                            Return
                        End If
                        Dim newItem = sharedLog.GetNewLogItemFromMediaItem(dropMediaItem)
                        If newItem Is Nothing Then
                            dropInfo.Effects = DragDropEffects.None
                            Return
                        End If

                        ' add the new item
                        Clock.ConfigureExistingLogItem(newItem, _MyriadDatabase)
                        ' Attributes are added after ConfigureExistingLogItem, so they come on top
                        ' of whatever that call sets up. A null or empty list adds nothing.
                        If dropMediaItem.ItemAttributes IsNot Nothing AndAlso dropMediaItem.ItemAttributes.Count > 0 Then
                            newItem.SchedulerSettings.AddItemAttributes(dropMediaItem.ItemAttributes.ToList())
                        End If
                        Clock.ClockItems.Insert(dropInfo.InsertIndex, newItem)
                        ClockItemViews.Insert(dropInfo.InsertIndex, GetNewClockItemViewModel(newItem))

                        ' update times
                        Await UpdateClockItemsStartTimesAsync()
                        dropInfo.Effects = DragDropEffects.Copy
                        Return
                    End If

                    ' if we're dragging from the media item browser
                    Dim dropMediaPacket = GetMediaPacketFromObject(dropInfo.Data)
                    ' Packets are stored with a negated packet reference as their MediaId; for
                    ' example, packet 12 becomes MediaId -12. The shared playout log is only
                    ' checked for availability and is not otherwise used for packets.
                    If dropMediaPacket IsNot Nothing Then
                        ' make sure the shared playout log is available
                        If MyriadDatabase.GetSharedPlayoutLog(Station.FamilyStationId, False) Is Nothing Then
                            dropInfo.Effects = DragDropEffects.None
                            Return
                        End If

                        ' create the new packet log item
                        Dim newItem = New LogItem() With {.ItemType = CType(dropMediaPacket.ItemType, MyriadItemTypes), .MediaId = dropMediaPacket.PacketReference * -1, .ItemTitle = "(Packet) " & dropMediaPacket.PacketName}
                        If newItem Is Nothing Then
                            dropInfo.Effects = DragDropEffects.None
                            Return
                        End If

                        ' add the new item
                        Clock.ConfigureExistingLogItem(newItem, _MyriadDatabase)
                        Clock.ClockItems.Insert(dropInfo.InsertIndex, newItem)
                        ClockItemViews.Insert(dropInfo.InsertIndex, GetNewClockItemViewModel(newItem))

                        ' update times
                        Await UpdateClockItemsStartTimesAsync()
                        dropInfo.Effects = DragDropEffects.Copy
                        Return
                    End If

                    ' otherwise decline copy of data
                    dropInfo.Effects = DragDropEffects.None
                    ' Any other data is refused.
                    Return
                End If
            Else
                ' Drops onto any other collection are left to the default handler.
                dropInfo.NotHandled = True
            End If
        Else
            ' A drop with no data is left to the default handler.
            dropInfo.NotHandled = True
        End If
    End Sub
#End Region
#End Region
End Class
End Namespace
