' Fills a MediaItem from XML in two layouts: a current "mediaItem" element through SetXml and an
' older "hdItem" element through SetLegacyXml. DeepCopy clones the item through a Json.NET round
' trip. SetXml reads each setting through ReadSettingFromXml, mostly passing the item's current
' backing field as the third argument. Nested parts such as timings, loops, notes, images and
' scheduling are handed to their own SetXml methods, and only entries whose SetXml returns True
' are kept. Both importers return a boxed Boolean: False for a null or wrongly named element, True
' otherwise. The properties at the end raise NotifyPropertyChanged only when the stored value
' actually changes.
Imports System.ComponentModel
Imports System.Runtime.CompilerServices
Imports System.Runtime.Serialization
Imports GaldeLio.MyriadCore6
Imports GaldeLio.Common6
Imports GaldeLio.Multimedia6
Imports Newtonsoft.Json
Imports System.Xml.Linq
Imports System.Windows.Media


Partial Public Class MediaItem
    Implements INotifyPropertyChanged

#Region "Export import"


    ''' <summary>
    ''' The root's local name is compared case-insensitively, so "MediaItem" and "mediaitem" both
    ''' pass. readTotalLength decides whether totalLength inside the timings element is applied at
    ''' all.
    ''' </summary>
    Public Function SetXml(mediaItemX As XElement, readTotalLength As Boolean) As Object
        If mediaItemX Is Nothing Then Return False
        If mediaItemX.Name.LocalName.ToLower <> "mediaitem" Then Return False


        ' Only two root attributes are recognised; any other attribute name falls through the
        ' Select Case and is ignored.
        For Each Attribute As XAttribute In mediaItemX.Attributes
            Select Case Attribute.Name.LocalName.ToLower
                Case "contenttype"
                    Dim ContentTypeValue As MediaContentTypesEnum = ContentType
                    ' The parse target is seeded with the current ContentType, and the assignment
                    ' happens only on success. An attribute value that matches no enum name or
                    ' number therefore leaves ContentType as it was.
                    If [Enum].TryParse(Of MediaContentTypesEnum)(Attribute.Value, ContentTypeValue) Then
                        ContentType = ContentTypeValue
                    End If

                Case "type"
                    Me.ItemTypeDescription(ItemDescriptionTypeEnum.Remote) = Attribute.Value
            End Select
        Next

        Me.MediaId = ReadSettingFromXml(Of Integer)(mediaItemX, "mediaId", Me._MediaId)
        Me.Guid = ReadSettingFromXml(Of Guid)(mediaItemX, "guid", Me._Guid)


        ' These two reads pass Nothing as the third argument, unlike most reads here, which pass
        ' the current backing field.
        Me.ExternalReference = ReadSettingFromXml(mediaItemX, "externalReference", Nothing)
        Me.SourceReference = ReadSettingFromXml(mediaItemX, "sourceReference", Nothing)

        ' An item that already has a non-blank MediaLocation keeps it; the XML location is only
        ' used to fill an empty one.
        If String.IsNullOrWhiteSpace(Me.MediaLocation) Then Me.MediaLocation = ReadSettingFromXml(mediaItemX, "mediaLocation", "")

        Me.OriginalMediaLocation = ReadSettingFromXml(mediaItemX, "originalMediaLocation", Me._OriginalMediaLocation)

        ' This runs after both location properties are assigned, so any check it makes sees the
        ' imported locations.
        Me.CheckContentExists()

        Me.MusicBrainzId = ReadSettingFromXml(mediaItemX, "musicBrainzId", Me._MusicBrainzId)


        ' Read the media levels:
        Dim JsonMediaItemLevels As String = ReadSettingFromXml(mediaItemX, "levels", Nothing)
        ' In VB a Nothing string compares equal to "", so this test skips both a missing and an
        ' empty levels setting.
        If JsonMediaItemLevels > "" Then
            ' Malformed levels JSON is caught and discarded, and Levels keeps its previous value.
            Try
                Me.Levels = JsonConvert.DeserializeObject(Of MediaItemLevels)(JsonMediaItemLevels)

            Catch ex As Exception

            End Try
        End If

        Me.IsSweeper = ReadSettingFromXml(Of Boolean)(mediaItemX, "isSweeper", Me._IsSweeper)

        Me.Revision = ReadSettingFromXml(Of Integer)(mediaItemX, "revision", Me._Revision)

        Dim TitleX As XElement = mediaItemX.Elements(XName.Get("title")).FirstOrDefault
        If TitleX IsNot Nothing Then
            Me.ItemTitle = ReadSettingFromXml(TitleX, "title", Me._ItemTitle)
            Me.ItemTitleId = Val(ReadSettingFromXml(Of Integer)(TitleX, "id", Me._ItemTitleId))
        End If

        Me.ForceItemSubTitle = ReadSettingFromXml(mediaItemX, "forceItemSubTitle", Me._ForceItemSubTitle)


        Me.ItemDescription = ReadSettingFromXml(mediaItemX, "itemDescription", Me._ItemDescription)
        Me.DisplayAs = ReadSettingFromXml(mediaItemX, "displayAs", Me._DisplayAs)
        Me.DisplayBy = ReadSettingFromXml(mediaItemX, "displayBy", Me._DisplayBy)

        Dim AlbumX As XElement = mediaItemX.Elements(XName.Get("album")).FirstOrDefault
        If AlbumX IsNot Nothing Then
            Me.AlbumTitle = ReadSettingFromXml(AlbumX, "title", Me._AlbumTitle)
            Me.AlbumId = Val(ReadSettingFromXml(Of Integer)(AlbumX, "id", Me._AlbumId))
        End If


        ' Only children of "artists" that carry an "index" attribute are read. The index value is
        ' not used for ordering, so artists are added in document order. A missing id reads as
        ' "0".
        For Each ArtistsX As XElement In mediaItemX.Elements(XName.Get("artists")).Elements.ToList
            If ArtistsX.Attributes(XName.Get("index")).FirstOrDefault IsNot Nothing Then
                Dim Artist = New ArtistInfo(Val(ReadSettingFromXml(ArtistsX, "id", "0")), ReadSettingFromXml(ArtistsX, "name", ""))
                If Artist.HasValue Then
                    Me.AddArtist(Artist)
                End If
            End If
        Next


        Me.BackColor = ReadSettingFromXml(Of Color)(mediaItemX, "backColor", Me._BackColor)
        Me.TextColor = ReadSettingFromXml(Of Color)(mediaItemX, "textColor", Me._TextColor)

        Me.IngestCategoryName = ReadSettingFromXml(mediaItemX, "categoryName", Me._IngestCategoryName)

        ' Each child of "itemAttributes" is parsed by a fresh ItemAttribute, and only those that
        ' parse successfully reach SetAttribute.
        For Each ItemAttributesX As XElement In mediaItemX.Elements(XName.Get("itemAttributes")).Elements.ToList

            Dim Attr As ItemAttribute = New ItemAttribute
            If Attr.SetXml(ItemAttributesX) Then
                Me.SetAttribute(Attr)
            End If
        Next


        Me.CutId = ReadSettingFromXml(mediaItemX, "cutID", Me._CutId)

        ' Nothing for a Date is Date.MinValue, so only dates later than MinValue are applied. An
        ' absent or minimum start, end or delete date leaves the existing value in place.
        Dim StartX As Date = ReadSettingFromXml(Of Date)(mediaItemX, "startDateTime", Nothing)
        If StartX > Date.MinValue Then
            Me.StartDateTime = StartX
        End If

        Dim EndX As Date = ReadSettingFromXml(Of Date)(mediaItemX, "endDateTime", Nothing)
        If EndX > Date.MinValue Then
            Me.EndDateTime = EndX
        End If

        Dim KillX As Date = ReadSettingFromXml(Of Date)(mediaItemX, "deleteDateTime", Nothing)
        If KillX > Date.MinValue Then
            Me.DeleteDateTime = KillX
        End If

        ' The nullable year falls back to its current value or 0, and only positive results are
        ' stored. A year above 32767 would make CShort throw an OverflowException.
        Dim FirstReleaseYearX As Integer = ReadSettingFromXml(Of Integer)(mediaItemX, "firstReleaseYear", If(Me._FirstReleaseYear.HasValue, Me._FirstReleaseYear, 0))
        If FirstReleaseYearX > 0 Then
            Me.FirstReleaseYear = CShort(FirstReleaseYearX)
        End If

        ' Every timing value, including referenceLength and the CheckTimings call, is processed
        ' only when a "timings" element exists.
        Dim PlaybackX As XElement = mediaItemX.Elements(XName.Get("timings")).FirstOrDefault()
        If PlaybackX IsNot Nothing Then
            If readTotalLength Then
                Me.TotalLength = ReadSettingFromXml(Of TimeSpan)(PlaybackX, "totalLength", Me._TotalLength)
            End If
            Me.MediaLength.SetXml(PlaybackX.Elements(XName.Get("mediaLength")).FirstOrDefault)

            ' This step follows MediaLength.SetXml so that it uses the imported end. With no extro
            ' element, the extro collapses to a zero-length span at that end; for example, a media
            ' end of 3:20 gives an extro from 3:20 to 3:20.
            Dim ExtroX As XElement = PlaybackX.Elements(XName.Get("extro", "")).FirstOrDefault
            If ExtroX Is Nothing Then
                Me.Extro.SetStartAndEnd(Me._MediaLength.End, Me._MediaLength.End)
            Else
                Me.Extro.SetXml(ExtroX)
            End If

            Me.Intro.SetXml(PlaybackX.Elements(XName.Get("intro")).FirstOrDefault)
            Me.Hook.SetXml(PlaybackX.Elements(XName.Get("hook")).FirstOrDefault)

            ' Existing loops are replaced only when the XML holds at least one loopInfo entry, so
            ' an item imported without loops keeps the loops it had. Entries whose SetXml fails
            ' are dropped.
            Dim Loops As List(Of XElement) = PlaybackX.Elements(XName.Get("loops")).Elements(XName.Get("loopInfo"))?.ToList
            If Loops IsNot Nothing Then
                If Loops.Any Then
                    Me.Loops.Clear()
                    For Each LoopInfoX As XElement In Loops

                        Dim LoopItem As MediaLoopTiming = New MediaLoopTiming

                        If LoopItem.SetXml(LoopInfoX) Then
                            Me.Loops.Add(LoopItem)
                        End If
                    Next
                End If
            End If
            ' This reads from the root element rather than from timings, yet it is applied only
            ' inside the timings block.
            Me.ReferenceLength = ReadSettingFromXml(Of TimeSpan)(mediaItemX, "referenceLength", Me._ReferenceLength)

            ' This runs last, after media length, extro, intro, hook and loops have all been
            ' assigned.
            Me.CheckTimings()
        End If


        Me.TimeStretchOption = ReadSettingFromXml(Of Integer)(mediaItemX, "timeStretchOption", Me._TimeStretchOption)

        Me.CommandText = ReadSettingFromXml(mediaItemX, "commandText", "")

        ' Related items are appended without clearing the list first, so importing the same XML
        ' twice gives duplicates. Entries with a missing or zero mediaId are skipped. The
        ' stationId is converted through Val, so non-numeric text becomes 0.
        For Each RelMedItemXElement As XElement In mediaItemX.Elements(XName.Get("relatedMediaItems")).Elements.ToList
            Dim MediaId As Integer = ReadSettingFromXml(Of Integer)(RelMedItemXElement, "mediaId", 0)
            If MediaId <> 0 Then
                Dim Sid As XAttribute = RelMedItemXElement.Attributes("stationId").FirstOrDefault
                Dim RelMedItem As MediaItem = New MediaItem(MediaId)
                If Sid IsNot Nothing Then
                    RelMedItem.RelatedMediaItemStationId = Val(Sid.Value)
                End If
                Me.RelatedMediaItems.Add(RelMedItem)

            End If
        Next

        Dim NowPlayingItemsX As List(Of XElement) = mediaItemX.Elements(XName.Get("nowPlayingItems")).Elements.ToList
        ' A non-zero Count converts to True, so the existing now-playing list is cleared only when
        ' the XML holds at least one entry.
        If NowPlayingItemsX.Count Then
            Me.NowPlayingItems.Clear()
            For Each NowPlayingItemX As XElement In NowPlayingItemsX
                Dim NowPlayingItem As MediaNowPlayingItem = New MediaNowPlayingItem

                If NowPlayingItem.SetXml(NowPlayingItemX) Then
                    Me.NowPlayingItems.Add(NowPlayingItem)
                End If
            Next
        End If

        Dim MdCopyrightX As XElement = mediaItemX.Elements(XName.Get("copyright")).FirstOrDefault
        If MdCopyrightX IsNot Nothing Then
            Me.Copyright.SetXml(MdCopyrightX)
        End If

        ' An exception from any custom field ends the whole loop silently, and entries added
        ' before it remain. The index is converted with Val, and fields with empty values are
        ' skipped.
        Try
            For Each CustomFieldX As XElement In mediaItemX.Elements(XName.Get("customFields")).Elements.ToList
                Dim CustomId As XAttribute = CustomFieldX.Attributes("index").FirstOrDefault
                If CustomId IsNot Nothing Then
                    Dim Value As String = ReadSettingFromXml(CustomFieldX, "value", "")
                    If Value > "" Then
                        Me.CustomFields.Add(Val(CustomId.Value), Value)
                    End If
                End If
            Next
        Catch ex As Exception

        End Try

        Me.OutCue = ReadSettingFromXml(mediaItemX, "outCue", Me._OutCue)
        Me.EndingDescription(ItemDescriptionTypeEnum.Remote) = ReadSettingFromXml(mediaItemX, "ending", Me.EndingDescription(ItemDescriptionTypeEnum.Remote))

        ' Created and last-modified dates follow the same rule as the start date: only a value
        ' later than Date.MinValue is applied.
        Dim CreatedX As Date = ReadSettingFromXml(Of Date)(mediaItemX, "created", If(Me._CreatedDateTime.HasValue, Me._CreatedDateTime, Date.MinValue))
        If CreatedX > Date.MinValue Then
            Me.CreatedDateTime = CreatedX
        End If
        Dim modifiedX As Date = ReadSettingFromXml(Of Date)(mediaItemX, "lastModified", If(Me._LastModifiedDateTime.HasValue, Me._LastModifiedDateTime, Date.MinValue))
        If modifiedX > Date.MinValue Then
            Me.LastModifiedDateTime = modifiedX
        End If

        Me.TemporaryReference = ReadSettingFromXml(mediaItemX, "temporaryReference", "")

        ' Notes are replaced only when the "notes" element has at least one child; otherwise the
        ' existing notes stay.
        If HasItems(mediaItemX.Elements(XName.Get("notes")).Elements) Then
            Me.Notes?.Clear()
            For Each NotesX As XElement In mediaItemX.Elements(XName.Get("notes")).Elements.ToList
                Dim Note As MediaNote = New MediaNote
                If Note.SetXml(NotesX) Then
                    Me.Notes.Add(Note)
                End If
            Next
        End If

        ' Images are appended to ImageLocations without clearing it first.
        For Each ImagesX As XElement In mediaItemX.Elements(XName.Get("images")).Elements.ToList
            Dim ImageLocation As MediaImage = New MediaImage
            If ImageLocation.SetXml(ImagesX) Then
                Me.ImageLocations.Add(ImageLocation)
            End If
        Next

        Try
            Dim Scheduling As XElement = mediaItemX.Elements(XName.Get("scheduling")).FirstOrDefault
            If Scheduling IsNot Nothing Then
                ' Schedules are collected in a new dictionary keyed by StationId. Two entries with
                ' the same StationId make Add throw, the Catch swallows it, and ItemScheduling is
                ' then left unreplaced because the assignment below is skipped.
                Dim ItemSchedulings As New Dictionary(Of Integer, MediaItemScheduling)
                For Each StationScheduling As XElement In Scheduling.Elements()
                    Dim SchedulingObj As MediaItemScheduling = New MediaItemScheduling

                    If SchedulingObj.SetXml(StationScheduling) Then
                        ItemSchedulings.Add(SchedulingObj.StationId, SchedulingObj)
                    End If
                Next
                Me.ItemScheduling = ItemSchedulings
            End If
        Catch ex As Exception

        End Try


        Dim BoundX As XElement = mediaItemX.Elements(XName.Get("bound")).FirstOrDefault
        If BoundX IsNot Nothing Then
            Me.BoundItemPosition = ReadSettingFromXml(Of MediaItem.BoundItemPositionEnum)(BoundX, "position", Me._BoundItemPosition)
            Me.BoundItemMediaId = ReadSettingFromXml(Of Integer)(BoundX, "mediaId", Me._BoundItemMediaId)
        End If

        ' True is returned whenever the root element was accepted, however many settings were
        ' actually present.
        Return True
    End Function


    ''' <summary>
    ''' Unlike SetXml, most fields here are assigned from "" or 0 defaults rather than from the
    ''' current values, so missing legacy settings overwrite existing data.
    ''' </summary>
    Public Function SetLegacyXml(hdItemX As XElement) As Object
        If hdItemX Is Nothing Then
            Return False
        End If

        If hdItemX.Name.LocalName.ToLower() <> "hditem" Then
            Return False
        End If

        Dim reference As String = ReadSettingFromXml(hdItemX, "reference", "")
        ' Val reads the leading number, so "123abc" gives 123. A zero or non-numeric reference
        ' leaves MediaId unchanged.
        If Val(reference) <> 0 Then
            MediaId = CInt(Val(reference))
        End If


        ItemTitle = ReadSettingFromXml(hdItemX, "itemTitle", "")

        ' The setting name carries an index predicate selecting artists 1 to 3 in turn. Each
        ' artist found is added with id 0.
        For i = 1 To 3
            Dim ArtistX = ReadSettingFromXml(hdItemX, "artist[@index='" & i & "']/name", "")
            If ArtistX > "" Then Artists.Add(New ArtistInfo(0, ArtistX))
        Next

        ItemDescription = ReadSettingFromXml(hdItemX, "description[@index='" & 1 & "']", "")
        DeleteDateTime = ReadSettingFromXml(Of Date)(hdItemX, "kill", Date.MinValue)


        ' The legacy total length is in whole seconds; for example, 215 becomes 3:35. It must be
        ' set before the audio block, which falls back to TotalLength.
        TotalLength = TimeSpan.FromSeconds(ReadSettingFromXml(Of Integer)(hdItemX, "totalLength", 0))


        ' The Where True clause keeps every element, so this is simply the first "audio" child.
        ' Its start and end are fractional seconds, so 1.5 gives 1.5 seconds.
        Dim AudioX As XElement = (From x In hdItemX.Elements(XName.Get("audio")) Where True Select x).FirstOrDefault
        If AudioX IsNot Nothing Then
            MediaLength.SetStartAndEnd(TimeSpan.FromSeconds(ReadSettingFromXml(Of Single)(AudioX, "start", 0)), TimeSpan.FromSeconds(ReadSettingFromXml(Of Single)(AudioX, "end", 0)))
        Else
            MediaLength.SetStartAndEnd(TimeSpan.Zero, TotalLength)
        End If


        Dim ExtroX As XElement = (From x In hdItemX.Elements(XName.Get("extro")) Where True Select x).FirstOrDefault
        If ExtroX IsNot Nothing Then
            ' The extro ends at MediaLength.End, so this block depends on the audio block having
            ' run first.
            Extro.SetStartAndEnd(TimeSpan.FromSeconds(ReadSettingFromXml(Of Single)(ExtroX, "start", 0)), MediaLength.End)
        End If


        Dim IntroX As XElement = (From x In hdItemX.Elements(XName.Get("intro")) Where True Select x).FirstOrDefault
        If IntroX IsNot Nothing Then
            Intro.SetStartAndEnd(TimeSpan.FromSeconds(ReadSettingFromXml(Of Single)(IntroX, "start", 0)), TimeSpan.FromSeconds(ReadSettingFromXml(Of Single)(IntroX, "end", 0)))
            ' Only the intro carries a middle point; a missing "mid" gives zero.
            Intro.Middle = TimeSpan.FromSeconds(ReadSettingFromXml(Of Single)(IntroX, "mid", 0))
        End If

        Dim HookX As XElement = (From x In hdItemX.Elements(XName.Get("hook")) Where True Select x).FirstOrDefault
        If HookX IsNot Nothing Then
            Hook.SetStartAndEnd(TimeSpan.FromSeconds(ReadSettingFromXml(Of Single)(HookX, "start", 0)), TimeSpan.FromSeconds(ReadSettingFromXml(Of Single)(HookX, "end", 0)))
        End If

        ' The legacy endType text is turned into an ending through GetEndingFromString, treated as
        ' a remote description.
        Ending = GetEndingFromString(ReadSettingFromXml(hdItemX, "endType", ""), ItemDescriptionTypeEnum.Remote)


        MediaLocation = ReadSettingFromXml(hdItemX, "uncFilename", "")
        CutId = ReadSettingFromXml(hdItemX, "cutID", "")
        ' A missing year is stored as 0 rather than being skipped, as SetXml would do.
        FirstReleaseYear = CShort(ReadSettingFromXml(Of Integer)(hdItemX, "year", 0))

        ' Each non-empty legacy notes field becomes a separate MediaNote: studio notes as
        ' Presenter, DAB notes as DigitalRadio and web notes as Web.
        Dim PresenterNotes As String = ReadSettingFromXml(hdItemX, "studioNotes", "")
        If PresenterNotes > "" Then
            Notes.Add(New MediaNote(PresenterNotes, NoteType.NotesTypeEnum.Presenter))
        End If

        Dim RadioNotes As String = ReadSettingFromXml(hdItemX, "dabNotes", "")
        If RadioNotes > "" Then
            Notes.Add(New MediaNote(RadioNotes, NoteType.NotesTypeEnum.DigitalRadio))
        End If

        Dim WebNotes As String = ReadSettingFromXml(hdItemX, "webNotes", "")
        If WebNotes > "" Then
            Notes.Add(New MediaNote(WebNotes, NoteType.NotesTypeEnum.Web))
        End If

        Return True
    End Function


    ''' <summary>
    ''' Creates a deep copy of this media item
    ''' </summary>
    Public Function DeepCopy() As MediaItem
        ' The flag is True only while this item is being serialized and is restored before the
        ' copy is built, so the original keeps its setting. The copy holds only the members that
        ' Json.NET serializes.
        Dim BackupInhibit As Boolean = Me.InhibitAutoCheckContentExists
        Me.InhibitAutoCheckContentExists = True

        ' IgnoreAndPopulate leaves members holding default values out of the JSON. The deserialize
        ' call below passes no settings.
        Dim JSonMediaItem As String = JsonConvert.SerializeObject(Me, New JsonSerializerSettings() With {.DefaultValueHandling = DefaultValueHandling.IgnoreAndPopulate})

        Me.InhibitAutoCheckContentExists = BackupInhibit
        Return JsonConvert.DeserializeObject(Of MediaItem)(JSonMediaItem)
    End Function

#End Region


    ''' <summary>
    ''' With EmitDefaultValue set to False, data-contract serialization omits this member while it
    ''' holds its default value.
    ''' </summary>
    <DataMember(EmitDefaultValue:=False)>
    Public Property InformationLevel As MediaItemAdditionalInfoEnum
        Get
            Return _InformationLevel
        End Get
        Set(value As MediaItemAdditionalInfoEnum)
            If Not _InformationLevel.Equals(value) Then
                _InformationLevel = value
                NotifyPropertyChanged("InformationLevel")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Data-contract serialization uses the name "FromDb" for this property.
    ''' </summary>
    <DataMember(EmitDefaultValue:=False, Name:="FromDb")>
    Public Property SavedInDatabase As Boolean
        Get
            Return _SavedInDatabase
        End Get
        Set(value As Boolean)
            If Not _SavedInDatabase.Equals(value) Then
                _SavedInDatabase = value
                NotifyPropertyChanged("SavedInDatabase")
            End If
        End Set
    End Property

    <DataMember(EmitDefaultValue:=False, Name:="IsEdited")>
    Public Property IsEdited As Boolean
        Get
            Return _IsEdited
        End Get
        Set(value As Boolean)
            If Not _IsEdited.Equals(value) Then
                _IsEdited = value
                NotifyPropertyChanged("IsEdited")
            End If
        End Set
    End Property

    Public Property TemporaryReference As String
        Get
            Return _TemporaryReference
        End Get
        Set(value As String)
            ' A Nothing backing field always takes this branch, so setting Nothing over Nothing
            ' still raises a change notification.
            If _TemporaryReference Is Nothing OrElse Not _TemporaryReference.Equals(value) Then
                _TemporaryReference = value
                NotifyPropertyChanged("TemporaryReference")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Data-contract serialization uses the short name "RmiSid". SetXml fills this property for
    ''' related items from their stationId attribute.
    ''' </summary>
    <DataMember(EmitDefaultValue:=False, Name:="RmiSid")>
    Public Property RelatedMediaItemStationId As Integer
        Get
            Return _RelatedMediaItemStationId
        End Get
        Set(value As Integer)
            If Not _RelatedMediaItemStationId.Equals(value) Then
                _RelatedMediaItemStationId = value
                NotifyPropertyChanged("RelatedMediaItemStationId")
            End If
        End Set
    End Property

End Class
