' Fills an existing media item from the current row of a SQL data reader and reports whether that
' worked. Plain columns are copied through SafeItem with a fallback value for each column. Packed
' XML and JSON columns are parsed into artists, levels, loops, infos, attributes and custom
' fields. The additionalInfo and extraInfo flags choose which optional parts are read. Some flags
' run extra queries on fresh connections or call ReadItemImages and PrvReadItems. Group, clock and
' placeholder items load their related items recursively through PrvReadItems, passing along a
' list of IDs already read.
Imports System.Collections.ObjectModel
Imports System.Data.SqlClient
Imports GaldeLio.Common6
Imports GaldeLio.Common6.UI
Imports GaldeLio.Multimedia6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadMediaEngineCore6.MediaItem
Imports Newtonsoft.Json

Partial Public Class MyriadMedia
    Implements Media.IMedia, System.ComponentModel.INotifyPropertyChanged

    ''' <summary>
    ''' Fill MediaItem from reader
    ''' </summary>
    Private Function FillMediaItemFromReader(mediaItem As MediaItem,
                                       mediaItemReader As SqlDataReader,
                                       stationId As Integer,
                                       attributesStationId As Integer,
                                       additionalInfo As MediaItemAdditionalInfoEnum,
                                       extraInfo As MediaItemExtraInfoEnum,
                                             additionalFields As List(Of String),
                                             alreadyReadIdsStack As List(Of Integer),
                                             checkContentExists As Boolean,
                                             silentMode As Boolean) As FillMediaItemResultEnum
        ' With no reader, the item is left completely untouched.
        If mediaItemReader Is Nothing Then
            Return FillMediaItemResultEnum.Failed
        End If
        Try

            Dim returnValue As FillMediaItemResultEnum = FillMediaItemResultEnum.Ok
            With mediaItem
                ' This is set before any column is read, so it stays True even when a later step
                ' throws and Failed is returned.
                .SavedInDatabase = True
                .ExternalReference = SafeItem(mediaItemReader, "ExternalReference", Nothing)
                .ItemTitle = SafeItem(mediaItemReader, "ItemTitle", Nothing)
                .ItemTitleId = SafeItem(mediaItemReader, "ItemTitleId", 0)
                ' An empty description and a NULL description both end up as Nothing, so later
                ' code only has one "no description" case to test.
                .ItemDescription = SafeItem(mediaItemReader, "ItemDescription", "")
                If .ItemDescription = "" Then
                    .ItemDescription = Nothing
                End If
                .DisplayAs = SafeItem(mediaItemReader, "DisplayAs", Nothing)
                If .DisplayAs = "" Then
                    .DisplayAs = Nothing
                End If
                .DisplayBy = SafeItem(mediaItemReader, "DisplayBy", Nothing)
                If .DisplayBy = "" Then
                    .DisplayBy = Nothing
                End If
                ' In Visual Basic, `> ""` is True for any non-empty string and False for both ""
                ' and Nothing. That same test gates each packed column below.
                Dim allArtists As String = SafeItem(mediaItemReader, "AllArtists", "")
                If allArtists > "" Then
                    Try
                        ' Each <a> element holds the artist ID in <i>, the name in <n> and an
                        ' optional <v>. If the whole document is malformed, no artists are added.
                        ' If a single entry is bad, only that artist is skipped.
                        Dim allArtistsXml As XElement = XElement.Parse(allArtists)
                        For Each artistXml As XElement In allArtistsXml.Descendants("a")
                            Try
                                Dim artist As Integer = artistXml.Elements("i").Value
                                Dim artistName As String = artistXml.Elements("n").Value
                                Dim inPacket As Integer? = Nothing
                                ' The XML Value extension returns Nothing when there is no <v>
                                ' element, so inPacket stays Nothing rather than becoming 0.
                                If artistXml.Elements("v").Value IsNot Nothing Then
                                    inPacket = artistXml.Elements("v").Value
                                End If
                                .AddArtist(artist, artistName, inPacket)
                            Catch ex As Exception
                            End Try
                        Next
                    Catch ex As Exception
                    End Try
                End If
                Const defaultContentType As MediaContentTypesEnum = MediaContentTypesEnum.Main
                ' A missing or NULL ContentType falls back to Main. That decides how Location is
                ' read just below.
                .ContentType = SafeItem(Of MediaContentTypesEnum)(mediaItemReader, "ContentType", defaultContentType)
                Dim location As String = SafeItem(mediaItemReader, "Location", Nothing)
                ' Main and Sweeper items store only a relative file name, which is joined to the
                ' base path for this MediaId. For example, base path P and location "x.wav" give
                ' "P\x.wav". Every other content type uses Location as a full value as-is, and has
                ' no local copy.
                Select Case mediaItem.ContentType
                    Case MediaContentTypesEnum.Main, MediaContentTypesEnum.Sweeper
                        mediaItem.MediaLocation = (GetMediaItemBasePath(.MediaId) & "\" & location) & ""
                        ' A local path is built only when the local cache is enabled. Otherwise
                        ' the item is marked as having no local content, so nothing looks for a
                        ' cached file.
                        If _MyriadDatabase.FileLocations.IsLocalCacheEnabled = True Then
                            mediaItem.LocalMediaLocation = (GetMediaItemBasePath(.MediaId, DataLocations.LocationTypeEnum.Local) & "\" & location) & ""
                        Else
                            mediaItem.LocalContentExists = ContentExistsEnum.DoesNotExist
                        End If
                    Case Else
                        If location = "" Then
                            location = Nothing
                        End If
                        mediaItem.MediaLocation = location
                        mediaItem.LocalContentExists = ContentExistsEnum.DoesNotExist
                End Select
                ' This runs after both location fields are assigned in the Select above, and only
                ' when the caller asks for it.
                If checkContentExists = True Then
                    .CheckContentExists()
                End If

                ' If the Levels JSON is malformed, .Levels keeps whatever it held before.
                Dim levelsJson As String = SafeItem(mediaItemReader, "Levels", Nothing)
                If levelsJson > "" Then
                    Try
                        .Levels = JsonConvert.DeserializeObject(Of MediaItemLevels)(levelsJson)
                    Catch ex As Exception
                    End Try
                End If

                .ItemType = SafeItem(Of MediaItemTypes)(mediaItemReader, "ItemType", MediaItemTypes.Music)
                .IsSweeper = SafeItem(Of Boolean)(mediaItemReader, "IsSweeper", False)

                ' Nothing converts to DateTime.MinValue, so a missing or NULL column leaves
                ' CreatedDateTime unchanged. Stored values are UTC and are converted to local
                ' time.
                Dim createdDateUtc As DateTime = SafeItem(Of DateTime)(mediaItemReader, "CreatedDateUtc", Nothing)
                If createdDateUtc > DateTime.MinValue Then
                    .CreatedDateTime = createdDateUtc.ToLocalTime
                End If
                Dim dateModified As DateTime = SafeItem(Of DateTime)(mediaItemReader, "LastModifiedDateUtc", Nothing)
                If dateModified > DateTime.MinValue Then
                    .LastModifiedDateTime = dateModified.ToLocalTime
                End If
                .ItemStatus = SafeItem(Of MediaItem.ItemStatusFlags)(mediaItemReader, "ItemStatus", MediaItem.ItemStatusFlags.None)
                .ItemStatusReference = SafeItem(mediaItemReader, "ItemStatusReference", Nothing)
                ' Timing columns are stored as seconds in doubles. The order of these lines
                ' matters because later fallbacks read earlier results. MediaEnd falls back to
                ' TotalLength, and IntroStart and IntroEnd fall back to MediaStart. For example,
                ' Length 180 and MediaStart 2 with NULL MediaEnd and IntroStart give an end of 180
                ' s and an intro start of 2 s.
                .TotalLength = TimeSpan.FromSeconds(SafeItem(Of Double)(mediaItemReader, "Length", 0))
                .MediaLength.Start = TimeSpan.FromSeconds(SafeItem(Of Double)(mediaItemReader, "MediaStart", 0))
                .MediaLength.End = TimeSpan.FromSeconds(SafeItem(Of Double)(mediaItemReader, "MediaEnd", .TotalLength.TotalSeconds))
                .Intro.Start = TimeSpan.FromSeconds(SafeItem(Of Double)(mediaItemReader, "IntroStart", .MediaLength.Start.TotalSeconds))
                .Intro.Middle = TimeSpan.FromSeconds(SafeItem(Of Double)(mediaItemReader, "IntroMiddle", 0))
                .Intro.End = TimeSpan.FromSeconds(SafeItem(Of Double)(mediaItemReader, "IntroEnd", .MediaLength.Start.TotalSeconds))
                .Hook.Start = TimeSpan.FromSeconds(SafeItem(Of Double)(mediaItemReader, "HookStart", 0))
                .Hook.End = TimeSpan.FromSeconds(SafeItem(Of Double)(mediaItemReader, "HookEnd", 0))
                ' Loops read here are appended to the existing .Loops collection rather than
                ' replacing it. Malformed JSON adds nothing.
                Dim loopsJson As String = SafeItem(mediaItemReader, "Loops", "")
                If loopsJson > "" Then
                    Try
                        Dim loops As ObjectModel.ObservableCollection(Of MediaLoopTiming) = JsonConvert.DeserializeObject(Of ObjectModel.ObservableCollection(Of MediaLoopTiming))(loopsJson)
                        If loops.Count > 0 Then
                            For Each loopTiming As MediaLoopTiming In loops
                                .Loops.Add(loopTiming)
                            Next
                        End If
                    Catch ex As Exception
                    End Try
                End If
                ' The extro always ends at MediaLength.End. Its start falls back to that same
                ' point, so with MediaEnd 178 and no ExtroStart the extro runs from 178 s to 178
                ' s, which has zero length.
                Dim newExtro As New MediaTiming(TimeSpan.FromSeconds(SafeItem(Of Double)(mediaItemReader, "ExtroStart", .MediaLength.End.TotalSeconds)), .MediaLength.End)
                .Extro = newExtro
                .TimeStretchOption = SafeItem(Of Integer)(mediaItemReader, "TimeStretchOption", 0)
                ' Each cue point has a companion media ID. A missing column gives 0.
                .MediaLength.StartMediaId = SafeItem(Of Integer)(mediaItemReader, "MediaStartMediaId", 0)
                .Intro.StartMediaId = SafeItem(Of Integer)(mediaItemReader, "IntroStartMediaId", 0)
                .Intro.MiddleMediaId = SafeItem(Of Integer)(mediaItemReader, "IntroMiddleMediaId", 0)
                .Intro.EndMediaId = SafeItem(Of Integer)(mediaItemReader, "IntroEndMediaId", 0)
                .Hook.StartMediaId = SafeItem(Of Integer)(mediaItemReader, "HookStartMediaId", 0)
                .Hook.EndMediaId = SafeItem(Of Integer)(mediaItemReader, "HookEndMediaId", 0)
                .Extro.StartMediaId = SafeItem(Of Integer)(mediaItemReader, "ExtroStartMediaId", 0)
                .MediaLength.EndMediaId = SafeItem(Of Integer)(mediaItemReader, "MediaEndMediaId", 0)
                .OutCue = SafeItem(mediaItemReader, "OutCue", Nothing)
                .Ending = SafeItem(Of MediaEndingEnum)(mediaItemReader, "Ending", MediaEndingEnum.SoftStart)
                ' The fallback is the item's current colour, so a NULL column keeps whatever
                ' colour the item already had.
                .BackColor = SafeItem(Of System.Windows.Media.Color)(mediaItemReader, "BackColor", .BackColor)
                .TextColor = SafeItem(Of System.Windows.Media.Color)(mediaItemReader, "TextColor", .TextColor)
                .BoundItemMediaId = SafeItem(Of Integer)(mediaItemReader, "BoundItemMediaId", 0)
                .BoundItemPosition = SafeItem(Of BoundItemPositionEnum)(mediaItemReader, "BoundItemPosition", BoundItemPositionEnum.AtEnd)

                ' MinValue is the "not set" marker here, as with the created and modified dates,
                ' and only real values are converted to local time.
                Dim startDate As DateTime = SafeItem(Of DateTime)(mediaItemReader, "StartDateUtc", Nothing)
                If startDate <> DateTime.MinValue Then
                    .StartDateTime = startDate.ToLocalTime
                End If
                Dim endDate As DateTime = SafeItem(Of DateTime)(mediaItemReader, "EndDateUtc", Nothing)
                If endDate <> DateTime.MinValue Then
                    .EndDateTime = endDate.ToLocalTime
                End If

                Dim allInfos As String = SafeItem(mediaItemReader, "AllInfos", "")
                If allInfos > "" Then
                    ' This parse sits outside the inner Try, so malformed AllInfos XML reaches the
                    ' outer handler and the whole call returns Failed.
                    Dim allInfosXml As XElement = XElement.Parse(allInfos)

                    Try
                        ' Each <i> element becomes a MediaItemInfo. Elements whose SetXml returns
                        ' False are dropped rather than failing the item.
                        Dim infoIitems As List(Of XElement) = allInfosXml.Descendants("i").ToList
                        Dim itemInfos As List(Of MediaItemInfo) = infoIitems.Select(Function(x)
                                                                                        Dim item As New MediaItemInfo
                                                                                        If item.SetXml(x) = True Then
                                                                                            Return item
                                                                                        Else
                                                                                            Return Nothing
                                                                                        End If

                                                                                    End Function).Where(Function(i) i IsNot Nothing).ToList

                        Select Case .ContentType
                            ' Only these container-like types carry related items. Their IDs come
                            ' from RelatedItem infos ordered by InfoIndex.
                            Case MediaContentTypesEnum.Clock, MediaContentTypesEnum.EventPlaceholder, MediaContentTypesEnum.GroupVisual, MediaContentTypesEnum.GroupContainer
                                Dim relatedMediaItems As Generic.List(Of Integer) = itemInfos.Where(Function(i) i.InfoType = MediaItemInfo.InfoTypeEnum.RelatedItem).OrderBy(Function(i) i.InfoIndex).Select(Function(i) i.Value).ToList
                                ' The caller's stack is copied, not modified, and this item's own
                                ' ID is added. That way sibling branches do not see each other's
                                ' IDs, but a descendant that refers back to an ancestor is caught.
                                ' For example, A reads B with [A, B], and if B lists A, A is
                                ' removed there.
                                Dim alreadyReadIds As New List(Of Integer)
                                If alreadyReadIdsStack IsNot Nothing Then
                                    alreadyReadIds.AddRange(alreadyReadIdsStack)
                                End If
                                alreadyReadIds.Add(.MediaId)
                                ' The remaining IDs are still loaded after any are removed. The
                                ' only trace of the removal is the RelatedItemsRejected result.
                                Dim removedValues As Integer = relatedMediaItems.RemoveAll(Function(r) alreadyReadIds.Contains(r))
                                If removedValues <> 0 Then
                                    returnValue = FillMediaItemResultEnum.RelatedItemsRejected
                                End If
                                ' The extended alreadyReadIds list is passed down so that every
                                ' nested read checks the full ancestor chain.
                                Dim relatedItems As MediaItems = PrvReadItems(relatedMediaItems, stationId, attributesStationId, True, additionalInfo, extraInfo, alreadyReadIds, silentMode)
                                ' If no related items come back, RelatedMediaItems is left as it
                                ' was and timing is not recalculated.
                                If relatedItems IsNot Nothing AndAlso relatedItems.Count > 0 Then
                                    Select Case .ContentType
                                        Case MediaContentTypesEnum.GroupContainer
                                            .RelatedMediaItems = relatedItems
                                            ' The mere presence of any GroupContainerOptions info
                                            ' requires all related items to be valid. Its value is
                                            ' not read.
                                            If itemInfos.Any(Function(i) i.InfoType = MediaItemInfo.InfoTypeEnum.GroupContainerOptions) = True Then
                                                .RequireAllRelatedMediaItemsToBeValid = True
                                            Else
                                                .RequireAllRelatedMediaItemsToBeValid = False
                                            End If
                                            .UpdateTimingFromRelated()
                                        Case MediaContentTypesEnum.GroupVisual
                                            ' Each RelatedItem info gets its own deep copy, made
                                            ' by a JSON round-trip and tagged with that info's
                                            ' station. This lets one media ID appear once per
                                            ' station without the copies sharing the station tag.
                                            ' Because the dictionary is keyed by station, infos
                                            ' with the same station keep only the last one. A
                                            ' missing station counts as 0.
                                            Dim newRelatedItems As New Generic.Dictionary(Of Integer, GaldeLio.MyriadMediaEngineCore6.MediaItem)
                                            For Each relatedItemInfo As MediaItemInfo In itemInfos
                                                If relatedItemInfo.InfoType = MediaItemInfo.InfoTypeEnum.RelatedItem Then
                                                    Dim item As MediaItem = relatedItems.Where(Function(i) i.MediaId = relatedItemInfo.Value).FirstOrDefault
                                                    If item IsNot Nothing Then
                                                        Dim relatedItem As MediaItem = JsonConvert.DeserializeObject(Of MediaItem)(JsonConvert.SerializeObject(item))
                                                        relatedItem.RelatedMediaItemStationId = relatedItemInfo.StationId.GetValueOrDefault
                                                        newRelatedItems(relatedItem.RelatedMediaItemStationId) = relatedItem
                                                    End If
                                                End If
                                            Next
                                            ' The list PrvReadItems returned is refilled with the
                                            ' per-station copies, replacing the shared instances.
                                            relatedItems.Clear()
                                            relatedItems.AddRange(newRelatedItems.Values.ToList)
                                            .RelatedMediaItems = relatedItems
                                            .UpdateTimingFromRelated()
                                        Case MediaContentTypesEnum.EventPlaceholder
                                            .RelatedMediaItems = relatedItems
                                            ' Unlike the other types, placeholders pass the
                                            ' station ID when recalculating timing.
                                            .UpdateTimingFromRelated(Nothing, stationId, 0)

                                        Case MediaContentTypesEnum.Clock
                                            .RelatedMediaItems = relatedItems
                                            'Set selected related item from info
                                            Dim selectedRelatedItemIndex As Integer = itemInfos.Where(Function(i) i.InfoType = MediaItemInfo.InfoTypeEnum.RelatedItem And i.InfoState = 1).Select(Function(i) i.InfoIndex).FirstOrDefault
                                            .SelectedRelatedMediaItemIndex = selectedRelatedItemIndex
                                            .UpdateTimingFromRelated()
                                    End Select
                                End If
                            Case MediaContentTypesEnum.Command
                                ' Only the CommandText info with index 0 is used. When it is
                                ' absent, CommandText is not touched.
                                Dim commandInfo As MediaItemInfo = itemInfos.Where(Function(i) i.InfoType = MediaItemInfo.InfoTypeEnum.CommandText And i.InfoIndex = 0).FirstOrDefault
                                If commandInfo IsNot Nothing Then
                                    .CommandText = commandInfo.StringValue
                                End If
                            Case Else
                                'not interested here

                        End Select
                        ' Each NowPlaying info holds a JSON array, and their entries are appended
                        ' to the existing NowPlayingItems.
                        Dim nowPlayingList As List(Of MediaItemInfo) = itemInfos.Where(Function(i) i.InfoType = MediaItemInfo.InfoTypeEnum.NowPlaying).ToList
                        If (nowPlayingList IsNot Nothing AndAlso nowPlayingList.Any) Then
                            Try
                                ' IgnoreAndPopulate fills members missing from the JSON with their
                                ' declared default values during deserialisation.
                                Dim jsonSerializerSettings = New JsonSerializerSettings() With {.DefaultValueHandling = DefaultValueHandling.IgnoreAndPopulate}
                                ' The Try surrounds the whole loop, so one malformed entry stops
                                ' the entries after it from being added.
                                For Each nowPlayingString As MediaItemInfo In nowPlayingList
                                    Dim nowPlayingItems As List(Of MediaNowPlayingItem) = JsonConvert.DeserializeObject(Of List(Of MediaNowPlayingItem))(nowPlayingString.StringValue, jsonSerializerSettings)
                                    If nowPlayingItems IsNot Nothing AndAlso nowPlayingItems.Count > 0 Then
                                        .NowPlayingItems.AddRange(nowPlayingItems)
                                    End If
                                Next
                            Catch ex As Exception
                            End Try
                        End If
                    Catch ex As Exception
                    End Try
                End If

                ' Each extra column name is matched to a writable property on the item and set
                ' from the reader. Names with no writable property are skipped. A value whose type
                ' does not fit the property throws, and the call then returns Failed.
                If additionalFields IsNot Nothing Then
                    For Each fieldName As String In additionalFields
                        Dim propertyInfo As System.Reflection.PropertyInfo = BRGetProperty.GetPropertyEx(mediaItem, fieldName)
                        If propertyInfo IsNot Nothing = True AndAlso propertyInfo.CanWrite = True Then
                            propertyInfo.SetValue(mediaItem, SafeItem(mediaItemReader, fieldName, Nothing))
                        End If
                    Next
                End If

                ' An enum `And` result converts to True when any bit is shared, so this reads as a
                ' flag test.
                If additionalInfo And MediaItemAdditionalInfoEnum.Release Then
                    ' A year of 0 or a missing column leaves FirstReleaseYear unchanged.
                    Dim firstReleaseyear As Short = SafeItem(Of Short)(mediaItemReader, "FirstReleaseYear", 0)
                    If firstReleaseyear > 0 Then
                        .FirstReleaseYear = firstReleaseyear
                    End If
                End If

                If additionalInfo And MediaItemAdditionalInfoEnum.Copyright Then
                    With .Copyright
                        .StartOffset = TimeSpan.FromSeconds(SafeItem(Of Double)(mediaItemReader, "StartOffset", 0))
                        .CopyrightTitle = SafeItem(mediaItemReader, "CopyrightTitle", "")
                        .Performer = SafeItem(mediaItemReader, "Performer", "")
                        .RecordingNumber = SafeItem(mediaItemReader, "RecordingNumber", "")
                        .RecordLabel = SafeItem(mediaItemReader, "RecordLabel", "")
                        .ISRC = SafeItem(mediaItemReader, "ISRC", "")
                        .License = SafeItem(mediaItemReader, "License", "")
                        .Composer = SafeItem(mediaItemReader, "Composer", "")
                        .Lyricist = SafeItem(mediaItemReader, "Lyricist", "")
                        .Publisher = SafeItem(mediaItemReader, "Publisher", "")
                        .Promoter = SafeItem(mediaItemReader, "Promoter", "")
                        .Address = SafeItem(mediaItemReader, "Address", "")
                        .PRS = SafeItem(mediaItemReader, "PRS", "")
                        .TotalDuration = TimeSpan.FromSeconds(SafeItem(Of Double)(mediaItemReader, "TotalDuration", 0))
                        ' A positive stored duration is an override. Zero means none, so the value
                        ' falls back to the item length and the override flag is not set. For
                        ' example, TotalDuration 0 with Length 200 gives 200 s and no override.
                        If .TotalDuration > TimeSpan.Zero Then
                            .HasTotalDurationOverride = True
                        Else
                            .TotalDuration = mediaItem.TotalLength
                        End If
                        .MusicDuration = TimeSpan.FromSeconds(SafeItem(Of Double)(mediaItemReader, "MusicDuration", 0))
                        If .MusicDuration > TimeSpan.Zero Then
                            .HasMusicDurationOverride = True
                        Else
                            .MusicDuration = mediaItem.TotalLength
                        End If
                        .Custom1 = SafeItem(mediaItemReader, "Custom1", Nothing)
                        .Custom2 = SafeItem(mediaItemReader, "Custom2", Nothing)
                        .Custom3 = SafeItem(mediaItemReader, "Custom3", Nothing)
                        .Custom4 = SafeItem(mediaItemReader, "Custom4", Nothing)
                    End With
                End If

                ' Unlike the other dates, this one stays in UTC. Its Kind is marked Utc instead of
                ' being converted to local time.
                If extraInfo.HasFlag(MediaItemExtraInfoEnum.MostRecentPlay) Then
                    Dim mostRecentPlayUtc As DateTime = SafeItem(Of DateTime)(mediaItemReader, "MostRecentPlayUtc", Nothing)
                    If mostRecentPlayUtc > DateTime.MinValue Then
                        .MostRecentPlayDateTimeUtc = DateTime.SpecifyKind(mostRecentPlayUtc, DateTimeKind.Utc)
                    End If
                End If

                If (additionalInfo And MediaItemAdditionalInfoEnum.Notes) Then
                    ' The light Notes flag only sets HasNotes from a positive first reference.
                    ' Note contents are loaded only under NotesFull.
                    Dim firstNoteReference As Integer = SafeItem(Of Integer)(mediaItemReader, "FirstNoteReference", 0)
                    If firstNoteReference > 0 Then
                        .HasNotes = True
                    End If
                End If

                ' The three attribute sources are tried in order and are exclusive. AttributesFull
                ' wins over PerStationAttrs, which wins over PerStationCategories.
                If additionalInfo And MediaItemAdditionalInfoEnum.AttributesFull Then
                    'return all attributes
                    Try
                        ' The query runs on a connection of its own from GetNewDbConnection rather
                        ' than on the main reader's connection. Only rows with AttributeIndex 1 or
                        ' more are read, ordered by station, type and index.
                        Using attributeConnection As SqlConnection = _MyriadDatabase.GetNewDbConnection(False)
                            Dim selectAttributes As String = String.Format("SELECT Stationid,AttributeType,AttributeIndex,AttributeNumber,AttributeLevel,ThrowDepth,ThrowCount,InPacket FROM MediaAttributes WHERE MediaId={0} AND AttributeIndex>=1 ORDER BY StationId,AttributeType,AttributeIndex", ToInvariantString(.MediaId))
                            Using attributeCommand As SqlCommand = New SqlCommand(selectAttributes, attributeConnection)
                                Try
                                    Dim attributeReader As SqlDataReader = DatabaseMethods.ExecuteReaderRetry(attributeCommand, 5, 250)
                                    While attributeReader.Read = True
                                        Dim attribute As New ItemAttribute
                                        attribute.StationId = SafeItem(Of Integer)(attributeReader, "StationId", Nothing)
                                        attribute.AttributeIndex = SafeItem(Of Integer)(attributeReader, "AttributeIndex", Nothing)
                                        attribute.AttributeType = SafeItem(Of AttributeTypeInfo.AttributesTypeEnum)(attributeReader, "AttributeType", Nothing)
                                        attribute.AttributeNumber = SafeItem(Of Integer)(attributeReader, "AttributeNumber", Nothing)
                                        attribute.AttributeLevel = SafeItem(Of Integer)(attributeReader, "AttributeLevel", Nothing)
                                        attribute.ThrowDepth = SafeItem(Of Integer)(attributeReader, "ThrowDepth", Nothing)
                                        attribute.ThrowCount = SafeItem(Of Integer)(attributeReader, "ThrowCount", Nothing)
                                        attribute.InPacket = SafeItem(Of Integer)(attributeReader, "InPacket", Nothing)
                                        .ItemAttributes.Add(attribute)
                                    End While
                                    attributeReader.Close()
                                Catch ex As Exception
                                End Try
                            End Using
                        End Using
                    Catch ex As Exception
                    End Try
                ElseIf additionalInfo And MediaItemAdditionalInfoEnum.PerStationAttrs Then
                    ' Each <a> element carries station, type, index, number, level, throw depth,
                    ' throw count and in-packet. The Parse call is outside the per-element Try, so
                    ' malformed XML makes the call return Failed, while a bad element is simply
                    ' skipped.
                    Dim perStationAttributesXml As String = SafeItem(mediaItemReader, "PerStationAttrs", "")
                    If perStationAttributesXml > "" Then
                        Dim allStationAttributes As XElement = XElement.Parse(perStationAttributesXml)
                        For Each attrXml As XElement In allStationAttributes.Descendants("a")
                            Try
                                Dim attrStationId As Integer = attrXml.Elements("s").Value
                                Dim attrType As Integer = attrXml.Elements("t").Value
                                Dim attrIndex As Integer = attrXml.Elements("i").Value
                                Dim attrNumber As Integer = attrXml.Elements("n").Value
                                Dim attrLevel As Integer = attrXml.Elements("l").Value
                                Dim attrThrowD As Integer = attrXml.Elements("d").Value
                                Dim attrThrowC As Integer = attrXml.Elements("c").Value
                                Dim attrInPacket As Integer = attrXml.Elements("p").Value
                                Dim newAttr As New ItemAttribute(attrStationId, attrType, attrIndex, attrNumber, attrLevel, attrThrowD, attrThrowC)
                                newAttr.InPacket = attrInPacket
                                .ItemAttributes.Add(newAttr)
                            Catch ex As Exception
                            End Try
                        Next
                    End If
                ElseIf additionalInfo And MediaItemAdditionalInfoEnum.PerStationCategories Then
                    ' These entries carry no station or type. They are always stored as
                    ' MainCategory attributes for attributesStationId.
                    Dim perStationCategoriesXml As String = SafeItem(mediaItemReader, "PerStationCategories", "")
                    If perStationCategoriesXml > "" Then
                        Dim allStationCategories As XElement = XElement.Parse(perStationCategoriesXml)
                        For Each attrXml As XElement In allStationCategories.Descendants("a")
                            Try
                                Dim attrIndex As Integer = attrXml.Elements("i").Value
                                Dim attrNumber As Integer = attrXml.Elements("n").Value
                                Dim attrLevel As Integer = attrXml.Elements("l").Value
                                Dim attrThrowD As Integer = attrXml.Elements("d").Value
                                Dim attrThrowC As Integer = attrXml.Elements("c").Value
                                Dim attrInPacket As Integer = attrXml.Elements("p").Value
                                Dim newAttr As New ItemAttribute(attributesStationId, AttributeTypeInfo.AttributesTypeEnum.MainCategory, attrIndex, attrNumber, attrLevel, attrThrowD, attrThrowC)
                                newAttr.InPacket = attrInPacket
                                .ItemAttributes.Add(newAttr)
                            Catch ex As Exception
                            End Try
                        Next
                    End If
                End If

                ' This must stay after the attribute blocks, because it reads the first
                ' MainCategory attribute they added for attributesStationId. A positive category
                ' is then looked up to get its description.
                Dim categoryId As Integer = .GetFirstAttribute(attributesStationId, AttributeTypeInfo.AttributesTypeEnum.MainCategory)
                If categoryId > 0 Then
                    Dim station As GaldeLio.MyriadMediaEngineCore6.StationAttribute = _MyriadDatabase.GetStationAttribute(attributesStationId, .ItemType, AttributeTypeInfo.AttributesTypeEnum.MainCategory, categoryId)
                    If station IsNot Nothing Then
                        .IngestCategoryName = station.Description
                    End If
                End If

                If additionalInfo And MediaItemAdditionalInfoEnum.NotesFull Then
                    Try
                        'return all notes
                        Using attributeConnection As SqlConnection = _MyriadDatabase.GetNewDbConnection(False)
                            ' The MediaId is put into the SQL as an invariant-culture string, just
                            ' as in the attribute query.
                            Dim select_Notes As String = String.Format("SELECT * FROM MediaNotes WHERE MediaId={0}", ToInvariantString(.MediaId))
                            Using attributeCommand As SqlCommand = New SqlCommand(select_Notes, attributeConnection)
                                Try
                                    Dim attributeReader As SqlDataReader = DatabaseMethods.ExecuteReaderRetry(attributeCommand, 5, 250)
                                    While attributeReader.Read = True
                                        Dim item As New MediaNote
                                        With item
                                            .Reference = SafeItem(Of Integer)(attributeReader, "Reference", Nothing)
                                            .NoteType = SafeItem(Of NoteType.NotesTypeEnum)(attributeReader, "NoteType", Nothing)
                                            Dim startDateTimeUtc As DateTime = SafeItem(Of DateTime)(attributeReader, "StartDateTimeUtc", Nothing)
                                            ' A date range is set only when a start date is
                                            ' present. A missing end falls back to 23:59:59 on the
                                            ' start's calendar day.
                                            If startDateTimeUtc > DateTime.MinValue Then
                                                .StartDateTime = startDateTimeUtc.ToLocalTime
                                                .EndDateTime = SafeItem(Of DateTime)(attributeReader, "EndDateTimeUtc", .StartDateTime.Date.AddDays(1).AddSeconds(-1)).ToLocalTime
                                                .HasDateRange = True
                                            End If
                                            ' A fallback of -1 seconds marks "no start time". A
                                            ' missing end time falls back to 23:59:59.
                                            Dim startTime As TimeSpan = TimeSpan.FromSeconds(SafeItem(Of Double)(attributeReader, "StartTime", -1))
                                            If startTime >= TimeSpan.Zero Then
                                                .StartTime = startTime
                                                .EndTime = TimeSpan.FromSeconds(SafeItem(Of Double)(attributeReader, "EndTime", New TimeSpan(23, 59, 59).TotalSeconds))
                                                .HasTimeRange = True
                                            End If
                                            .Notes = SafeItem(attributeReader, "Notes", "")
                                        End With
                                        ' The inner With has ended here, so .Notes is the item's
                                        ' notes collection, not the note's own Notes text.
                                        .Notes.Add(item)
                                    End While
                                    attributeReader.Close()
                                Catch ex As Exception
                                End Try
                            End Using
                        End Using
                    Catch ex As Exception
                    End Try
                End If

                'additional info = custom fields
                If additionalInfo And MediaItemAdditionalInfoEnum.CustomFields Then
                    Try
                        ' Each <cf> element has a type in <ft> and a value in <fv>. Types of 0 or
                        ' less are ignored. A repeated type overwrites the earlier value, so the
                        ' last one wins.
                        Dim customFieldsStr As String = SafeItem(mediaItemReader, "customFields", "")
                        If customFieldsStr > "" Then
                            Dim customFields As XElement = XElement.Parse(customFieldsStr)
                            For Each fieldXml As XElement In customFields.Descendants("cf")
                                Try
                                    Dim fieldType As Integer = fieldXml.Elements("ft").Value
                                    If fieldType > 0 Then
                                        Dim fieldValue As String = fieldXml.Elements("fv").Value
                                        If .CustomFields.ContainsKey(fieldType) = True Then
                                            .CustomFields.Item(fieldType) = fieldValue
                                        Else
                                            .CustomFields.Add(fieldType, fieldValue)
                                        End If
                                    End If
                                Catch ex As Exception
                                End Try
                            Next
                        End If
                    Catch ex As Exception
                    End Try
                End If

                ' Either image flag triggers the read. Visualisations are requested only when the
                ' NoVisualisations bit is absent. ImageLocations alone gives True, and both flags
                ' together give False.
                If additionalInfo And (MediaItemAdditionalInfoEnum.ImageLocations Or MediaItemAdditionalInfoEnum.ImageLocationsNoVisualisations) Then
                    Dim visualisationsRequired As Boolean = (additionalInfo And MediaItemAdditionalInfoEnum.ImageLocationsNoVisualisations) = 0
                    Dim images As List(Of MediaImage) = ReadItemImages(mediaItem.MediaId, visualisationsRequired)
                    If images IsNot Nothing AndAlso images.Count > 0 Then
                        mediaItem.SetImageLocations(images)
                    End If
                End If

                If additionalInfo And MediaItemAdditionalInfoEnum.Album Then
                    .AlbumId = SafeItem(Of Integer)(mediaItemReader, "AlbumId", 0)
                    .AlbumTitle = SafeItem(mediaItemReader, "AlbumTitle", "")
                End If

                If additionalInfo And MediaItemAdditionalInfoEnum.DeletedDate Then
                    Dim deleteDate As DateTime = SafeItem(Of DateTime)(mediaItemReader, "DeleteDateUtc", Nothing)
                    If deleteDate > DateTime.MinValue Then
                        .DeleteDateTime = deleteDate.ToLocalTime
                    End If
                End If

                If additionalInfo And MediaItemAdditionalInfoEnum.ItemScheduling Then
                    Dim allSchedulingInString As String = ""
                    ' ItemScheduling is always replaced under this flag. It becomes an empty
                    ' dictionary when the column is empty, never the previous value.
                    Dim itemScheduling As Generic.Dictionary(Of Integer, GaldeLio.MyriadMediaEngineCore6.MediaItemScheduling) = New Generic.Dictionary(Of Integer, GaldeLio.MyriadMediaEngineCore6.MediaItemScheduling)
                    allSchedulingInString = SafeItem(mediaItemReader, "AllScheduling", "")
                    If allSchedulingInString > "" Then
                        itemScheduling = DbCoreShared.FillItemSchedulingFromAllSchedulingString(allSchedulingInString)
                    End If
                    .ItemScheduling = itemScheduling
                End If
                If additionalInfo And MediaItemAdditionalInfoEnum.MusicBrainzId Then
                    .OriginalMediaLocation = SafeItem(mediaItemReader, "OriginalMediaLocation", Nothing)
                    .MusicBrainzId = SafeItem(mediaItemReader, "MusicBrainzId", Nothing)
                End If

                Dim itemGuid As Guid = SafeItem(Of Guid)(mediaItemReader, "guid", Guid.Empty)
                ' An empty GUID in the row leaves the item's existing Guid in place.
                If itemGuid <> Guid.Empty Then
                    .Guid = itemGuid
                End If
                ' This is an equality test, not a bit test. Revision and SourceReference are read
                ' only when exactly ALL was requested, with Revision falling back to 1.
                If additionalInfo = MediaItemAdditionalInfoEnum.ALL Then
                    .Revision = SafeItem(Of Integer)(mediaItemReader, "Revision", 1)
                    .SourceReference = SafeItem(mediaItemReader, "SourceReference", "")
                End If

                If additionalInfo And MediaItemAdditionalInfoEnum.AudioFormat Then
                    Select Case .ContentType
                        ' Only these two types have a file to read from. If reading the file
                        ' fails, AudioFormat keeps its previous value.
                        Case MediaContentTypesEnum.Main, MediaContentTypesEnum.LinkedFile
                            'Read the audio format from the media file
                            Try
                                .AudioFormat = MultimediaMethods.ReadAudioFormatFromAudioFile(.MediaLocation)
                            Catch ex As Exception
                            End Try
                    End Select

                End If

                ' This records which optional parts were requested, so later code can tell what
                ' this fill populated.
                .InformationLevel = additionalInfo
            End With
            ' The result stays Ok unless some related IDs were dropped above.
            Return returnValue
        Catch ex As Exception
            ' Any exception that escapes the inner handlers ends here. The fields already set stay
            ' on the item.
            Return FillMediaItemResultEnum.Failed

        End Try

    End Function

End Class
