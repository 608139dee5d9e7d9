' Copies chosen attribute types, such as categories and genres, on media items from one station's
' attribute set to the attribute sets of other stations. Both public methods first map each
' station ID to the station that owns its attributes. They load that station's info, SchedulePlus
' state and defined attributes into the shared _StationInfos cache, then pass each item to
' CopyMediaItemAttributes, which clears and re-adds attributes for each destination. The batch
' method writes changed items to the database, reports progress, honours cancellation and records
' a tracking event. The single-item method changes the item in memory only. Problems are collected
' as warnings rather than stopping the copy.
Imports System.Threading
Imports GaldeLio.MyriadCore6
Imports GaldeLio.Common6
Imports GaldeLio.Common6.Debug
Imports GaldeLio.Common6.Metrics
Imports GaldeLio.MyriadDatabaseCore6.Stations
Imports GaldeLio.MyriadMediaEngineCore6

Public Class MediaItemAttributeCopier
    ''' <summary>
    ''' Used only by the batch method to record a "CopyMediaItemAttributes" tracking event with the
    ''' counts gathered during the run.
    ''' </summary>
    Private ReadOnly _Watcher As New ObjectWatcher(Me)
    Private ReadOnly _MyriadDatabase As MyriadDatabase

    ''' <summary>
    ''' Cached data for one attributes-owning station: its info, whether SchedulePlus is enabled,
    ''' and its defined attributes. The defined attributes are used to check that a destination has
    ''' a matching type and number before copying.
    ''' </summary>
    Private Class StationInfoAttributes
        Public Info As StationInfo
        Public PlusEnabled As Boolean

        Public Attributes As List(Of StationAttribute)
    End Class

    ''' <summary>
    ''' Keyed by attributes-owning station ID and filled lazily by both public methods. Entries are
    ''' only added, never replaced, so a station's SchedulePlus flag and attribute list are read
    ''' once for the lifetime of this instance.
    ''' </summary>
    Private ReadOnly _StationInfos As New Dictionary(Of Integer, StationInfoAttributes)

    Public Sub New(database As MyriadDatabase)
        _MyriadDatabase = database
    End Sub

    ''' <summary>
    ''' Extends ResultBase with per-item warning text and the items that were changed; fail and
    ''' exception messages come from the base class.
    ''' </summary>
    Public Class CopyResult
        Inherits ResultBase
        Public Property Warnings As New List(Of String)
        Public Property ChangedItems As New List(Of MediaItem)

        Public Sub New()
        End Sub

        Public Sub New(ex As Exception)
            MyBase.New(ex)
        End Sub

        Public Sub New(fromResult As ResultBase)
            MyBase.New(fromResult)
        End Sub
    End Class

    ''' <summary>
    ''' Return a list of warnings where attributes could not be copied
    ''' </summary>
    Private Function CopyMediaItemAttributes(mediaItem As MediaItem, selectedAttributes As List(Of AttributeTypeInfo.AttributesTypeEnum),
                                             sourceAttributesStationId As Integer,
                                             destStations As Dictionary(Of Integer, StationInfoAttributes)) As CopyResult
        Dim result As New CopyResult
        ' Attributes must be loaded before they can be removed or read. If the read returns no
        ' attributes, the item keeps its current information level and is processed with whatever
        ' attributes it already has.
        If Not mediaItem.InformationLevel.HasFlag(MediaItemAdditionalInfoEnum.ItemAttributes) Then
            Dim attributes As MediaItem = _MyriadDatabase.Media.ReadItem(mediaItem.MediaId, 0, MediaItemAdditionalInfoEnum.ItemAttributes, True, True)
            If attributes?.ItemAttributes IsNot Nothing Then
                mediaItem.ItemAttributes = attributes.ItemAttributes
                mediaItem.InformationLevel = mediaItem.InformationLevel Or MediaItemAdditionalInfoEnum.ItemAttributes
            End If
        End If

        ' Becomes True if any destination loses or gains an attribute, so that the item is
        ' reported as changed only once.
        Dim somethingChanged = False

        For Each destStation In destStations
            ' Without this skip, a destination equal to the source would have its attributes
            ' removed before they are read, and the source's own attributes would be wiped out.
            If destStation.Key = sourceAttributesStationId Then
                Continue For
            End If
            Dim newAttributesToAdd As New List(Of ItemAttribute)
            For Each attributeType In selectedAttributes
                ' If a sub-station, don't remove Theme/Genre attributes if they are not enabled for SchedulePlus - leave them alone
                If (attributeType <> AttributeTypeInfo.AttributesTypeEnum.ThemeCategory AndAlso attributeType <> AttributeTypeInfo.AttributesTypeEnum.GenreSubcategory) OrElse destStation.Value.PlusEnabled Then
                    ' Every selected type is cleared first, so the destination ends up mirroring
                    ' the source rather than merging with it. RemoveAllAttributes returning True
                    ' means something was actually removed.
                    If mediaItem.RemoveAllAttributes(destStation.Key, attributeType) Then
                        somethingChanged = True
                    End If
                End If
            Next
            ' Second pass over the same types. Theme and genre types on a destination without
            ' SchedulePlus each produce one warning for that destination instead of being copied.
            For Each attributeType In selectedAttributes
                If (attributeType = AttributeTypeInfo.AttributesTypeEnum.ThemeCategory OrElse attributeType = AttributeTypeInfo.AttributesTypeEnum.GenreSubcategory) AndAlso
                    Not destStation.Value.PlusEnabled Then
                    result.Warnings.Add($"Media item: {mediaItem.MediaId}, '{destStation.Value.Info.StationName}' is not enabled for Schedule Pro so cannot have {attributeType.EnumDescription()}s ")
                Else
                    Dim attributes = mediaItem.GetAttributes(sourceAttributesStationId, attributeType)
                    If HasItems(attributes) Then
                        For Each attribute In attributes
                            ' Only simple attributes with a non-zero number are copied; anything
                            ' else evaluates to 0 and is skipped without a warning.
                            If If(attribute.IsSimpleAttribute, attribute.AttributeNumber, 0) <> 0 Then
                                ' Need to find the attribute with matching type and number
                                If destStation.Value.Attributes.Any(Function(attr) attr.AttributeType = attributeType AndAlso attr.AttributeNumber = attribute.AttributeNumber) Then
                                    ' The copy keeps the source attribute's number, throw depth
                                    ' and throw count, but is rebuilt for the destination station
                                    ' with its level starting at 0.
                                    Dim newAttr As New ItemAttribute(destStation.Key, attributeType, 0, attribute.AttributeNumber, 0, attribute.ThrowDepth, attribute.ThrowCount)
                                    ' If Category, copy the CategoryLevel attribute if there is one
                                    If newAttr.IsCategoryAttribute AndAlso mediaItem.ItemType = MediaItemTypes.Advertisement Then
                                        ' For adverts the level is always read from the source's
                                        ' ThemeCategory entry with the same number, and is copied
                                        ' only when one exists.
                                        Dim newLevel = mediaItem.GetAttributeLevel(sourceAttributesStationId, AttributeTypeInfo.AttributesTypeEnum.ThemeCategory, newAttr.AttributeNumber)
                                        If newLevel.HasValue Then
                                            newAttr.AttributeLevel = newLevel.Value
                                        End If
                                    End If
                                    newAttributesToAdd.Add(newAttr)
                                Else
                                    ' The destination has no attribute of this type and number.
                                    ' The description is taken from the source station's cached
                                    ' list so the warning is readable. It stays blank when the
                                    ' source isn't cached or has no matching attribute, because
                                    ' Find then yields Nothing.
                                    Dim summaryName = ""
                                    Dim stationInfo As StationInfoAttributes = Nothing
                                    If _StationInfos.TryGetValue(sourceAttributesStationId, stationInfo) Then
                                        ' Look up the description so we can return a meaningful error
                                        Dim existingAttr = stationInfo.Attributes?.Find(Function(attr) attr.AttributeType = attributeType AndAlso attr.AttributeNumber = attribute.AttributeNumber)
                                        summaryName = existingAttr?.Description
                                    End If
                                    result.Warnings.Add($"Media item: {mediaItem.MediaId}, '{destStation.Value.Info.StationName}' does not have {attributeType.EnumDescription()} {attribute} ('{summaryName}') ")
                                End If
                            End If
                        Next
                    End If
                End If

            Next
            ' Additions are applied only after every type has been cleared, so a type cleared
            ' later in the loop cannot remove attributes added for an earlier one.
            For Each newAttribute In newAttributesToAdd
                mediaItem.AddAttribute(destStation.Key, newAttribute.AttributeType, newAttribute.AttributeNumber, newAttribute.AttributeLevel, newAttribute.ThrowDepth, newAttribute.ThrowCount)
            Next
            If HasItems(newAttributesToAdd) Then
                somethingChanged = True
            End If
        Next

        If somethingChanged Then
            result.ChangedItems.Add(mediaItem)
        End If

        Return result
    End Function


    ''' <summary>
    ''' Processes a list of items of one item type, writes each changed item back, and returns the
    ''' combined changed items and warnings.
    ''' </summary>
    Public Async Function CopyItemAttributesAsync(items As List(Of MediaItem), selectedAttributes As List(Of AttributeTypeInfo.AttributesTypeEnum), sourceStationId As Integer,
                                            destStationIds As List(Of Integer), returnSummaryItems As Boolean, progress As ProgressClass, ct As CancellationToken) As Task(Of CopyResult)
        Using dbg As New DebugMethodTracker()

            ' Get the source station's station attributes station
            If items.Select(Function(i) i.ItemType).Distinct.Take(2).Count <> 1 Then
                dbg.DebugInfo("You can only copy the Category and/or Attributes from one station to another for multiple items if they are all the same Item Type.")
                Return New CopyResult With {.FailMessage = "You can only copy the Category and/or Attributes from one station to another for multiple items if they are all the same Item Type."}
            End If

            Dim sourceAttributesStationInfo As StationInfo

            Dim trackingProperties As New Dictionary(Of String, String)
            Dim metricsProperties As New Dictionary(Of String, Double) From {
                {"numberOfMediaItems", items.Count}
            }
            Dim sourceStationAttributesId = _MyriadDatabase.GetStationAttributesId(sourceStationId)
            ' Unlike the destinations, the source is cached without checking for a missing
            ' station, a parent station or an empty attribute list.
            If Not _StationInfos.ContainsKey(sourceStationAttributesId) Then
                sourceAttributesStationInfo = _MyriadDatabase.GetStationInfo(sourceStationAttributesId)
                Dim isPlus = Await _MyriadDatabase.IsStationFeatureEnabledAsync(sourceStationAttributesId, EnablerCodeFeaturesFlags.SchedulePlus)
                Dim attributes = _MyriadDatabase.GetAllStationAttributes(sourceStationAttributesId, False)
                _StationInfos.Add(sourceStationAttributesId, New StationInfoAttributes With {.Info = sourceAttributesStationInfo, .PlusEnabled = isPlus, .Attributes = attributes})
            End If

            ' Get all the dest stations to iterate through
            Dim destStations As New Dictionary(Of Integer, StationInfoAttributes)

            ' Destinations are de-duplicated by attributes-owning ID, so two stations sharing one
            ' attribute set are processed once. Stations that are missing, have a parent, or
            ' define no attributes are skipped and not cached, so they are queried again on the
            ' next call.
            For Each destStationId In destStationIds
                Dim destStationAttributesId = _MyriadDatabase.GetStationAttributesId(destStationId)
                If Not destStations.ContainsKey(destStationAttributesId) Then
                    If Not _StationInfos.ContainsKey(destStationAttributesId) Then
                        Dim destStationInfo = _MyriadDatabase.GetStationInfo(destStationAttributesId)
                        If destStationInfo Is Nothing OrElse destStationInfo.HasParentStation Then
                            Continue For
                        End If
                        Dim isPlus = Await _MyriadDatabase.IsStationFeatureEnabledAsync(destStationAttributesId, EnablerCodeFeaturesFlags.SchedulePlus)
                        Dim attributes = _MyriadDatabase.GetAllStationAttributes(destStationAttributesId, False)
                        If Not HasItems(attributes) Then
                            Continue For
                        End If
                        _StationInfos.Add(destStationAttributesId, New StationInfoAttributes With {.Info = destStationInfo, .PlusEnabled = isPlus, .Attributes = attributes})
                    End If
                    destStations.Add(destStationAttributesId, _StationInfos(destStationAttributesId))
                End If
            Next
            ' Checked before any item is touched, so nothing is written when no destination is
            ' usable.
            If destStations.Count = 0 Then
                Return New CopyResult With {.FailMessage = "None of the selected destination stations have their own Categories/Attributes"}
            End If
            metricsProperties("numberOfDestinationStations") = destStations.Count
            metricsProperties("numberOfAttributes") = selectedAttributes.Count
            Dim result As New CopyResult
            For i = 0 To items.Count - 1
                Dim mediaItem = items(i)
                If progress IsNot Nothing Then
                    ' VB's "/" is floating-point division. With 12 items, i = 3 gives 25. The
                    ' value is set before the item is processed, so the last item shows 11/12 of
                    ' 100 rather than 100.
                    progress.CurrentActionProgress = i / items.Count * 100
                    ' The caption is refreshed for i = 1, 11, 21 and so on; the first item (i = 0)
                    ' never sets it.
                    If i Mod 10 = 1 Then
                        progress.CurrentActionCaption = String.Format(My.Resources.DatabaseResources.Copying01Text, mediaItem.MediaId, mediaItem.ItemTitle)
                    End If
                End If
                ' Cancellation is checked before each item. Items already written stay written,
                ' and the partial result is still tracked and returned.
                If ct.IsCancellationRequested Then
                    Exit For
                End If

                Dim updateResult = CopyMediaItemAttributes(mediaItem, selectedAttributes, sourceStationAttributesId, destStations)
                ' The item is written only when it was changed and no failure message came back.
                If updateResult?.ChangedItems.HasItems AndAlso
                            updateResult.FailOrExceptionMessage = "" Then
                    ' Update the item
                    Dim wf = MyriadMedia.WriteMediaItemFlags.None
                    ' A database setting decides whether mass changes also write metadata to the
                    ' media file.
                    If _MyriadDatabase.DatabaseSettings.Media.WriteMetadataOnMassChange Then
                        wf = wf Or MyriadMedia.WriteMediaItemFlags.WriteMetadataToFile
                    End If
                    _MyriadDatabase.Media.WriteItem(mediaItem, MediaItemAdditionalInfoEnum.ItemAttributes, wf)
                    ' When summary items are requested, the caller gets new MediaItem objects
                    ' holding only the ID instead of the full edited items.
                    If returnSummaryItems Then
                        result.ChangedItems.Add(New MediaItem(mediaItem.MediaId))
                    Else
                        result.ChangedItems.Add(mediaItem)
                    End If
                End If
                ' Warnings are gathered from every item, including items that had no changes and
                ' were not written.
                If updateResult?.Warnings.HasItems Then
                    result.Warnings.AddRange(updateResult.Warnings)
                End If
            Next

            ' The count of changed items is recorded after the loop, so it reflects only items
            ' actually written before any cancellation.
            metricsProperties.Add("ChangedCount", result.ChangedItems.Count)
            trackingProperties("attributes") = String.Join(",", selectedAttributes.Select(Function(attr As AttributeTypeInfo.AttributesTypeEnum) $"{attr}"))
            _Watcher.TrackEvent("CopyMediaItemAttributes", trackingProperties, metricsProperties)
            dbg.DebugInfo($"{result.ChangedItems.Count} changed items, {result.Warnings.Count} warnings")
            Return result
        End Using

    End Function


    ''' <summary>
    ''' Single-item version with the same station resolution and caching as the batch method, but no
    ''' item-type check, progress, cancellation, tracking or database write. The caller must save
    ''' the returned item.
    ''' </summary>
    Public Async Function CopyMediaItemAttributesAsync(
               mediaItem As MediaItem,
               selectedAttributes As List(Of AttributeTypeInfo.AttributesTypeEnum),
               sourceStationId As Integer,
               destStationIds As List(Of Integer)) As Task(Of CopyResult)
        Using dbg As New DebugMethodTracker()
            If mediaItem Is Nothing Then
                dbg.DebugInfo("No media item supplied")
                Return New CopyResult With {.FailMessage = "No media item supplied"}
            End If

            Dim sourceStationAttributesId = _MyriadDatabase.GetStationAttributesId(sourceStationId)
            If Not _StationInfos.ContainsKey(sourceStationAttributesId) Then
                Dim sourceAttributesStationInfo = _MyriadDatabase.GetStationInfo(sourceStationAttributesId)
                Dim isPlus = Await _MyriadDatabase.IsStationFeatureEnabledAsync(sourceStationAttributesId, EnablerCodeFeaturesFlags.SchedulePlus)
                Dim attributes = _MyriadDatabase.GetAllStationAttributes(sourceStationAttributesId, False)
                _StationInfos.Add(sourceStationAttributesId, New StationInfoAttributes With {.Info = sourceAttributesStationInfo, .PlusEnabled = isPlus, .Attributes = attributes})
            End If

            ' Get all the dest stations to iterate through
            Dim destStations As New Dictionary(Of Integer, StationInfoAttributes)

            For Each destStationId In destStationIds
                Dim destStationAttributesId = _MyriadDatabase.GetStationAttributesId(destStationId)
                If Not destStations.ContainsKey(destStationAttributesId) Then
                    If Not _StationInfos.ContainsKey(destStationAttributesId) Then
                        Dim destStationInfo = _MyriadDatabase.GetStationInfo(destStationAttributesId)
                        If destStationInfo Is Nothing OrElse destStationInfo.HasParentStation Then
                            Continue For
                        End If
                        Dim isPlus = Await _MyriadDatabase.IsStationFeatureEnabledAsync(destStationAttributesId, EnablerCodeFeaturesFlags.SchedulePlus)
                        Dim attributes = _MyriadDatabase.GetAllStationAttributes(destStationAttributesId, False)
                        If Not HasItems(attributes) Then
                            Continue For
                        End If
                        _StationInfos.Add(destStationAttributesId, New StationInfoAttributes With {.Info = destStationInfo, .PlusEnabled = isPlus, .Attributes = attributes})
                    End If
                    destStations.Add(destStationAttributesId, _StationInfos(destStationAttributesId))
                End If
            Next
            If destStations.Count = 0 Then
                dbg.DebugInfo("None of the selected destination stations have their own Categories/Attributes")
                Return New CopyResult With {.FailMessage = "None of the selected destination stations have their own Categories/Attributes"}
            End If

            ' The changed item, if any, is the same object that was passed in, now edited in
            ' place.
            Dim result As CopyResult = CopyMediaItemAttributes(mediaItem, selectedAttributes, sourceStationAttributesId, destStations)
            If result.FailOrExceptionMessage <> "" Then
                dbg.DebugInfo(result.FailOrExceptionMessage)
                Return result
            End If

            dbg.DebugInfo("Changed " & result.ChangedItems.Count & " items")
            Return result
        End Using
    End Function
End Class
