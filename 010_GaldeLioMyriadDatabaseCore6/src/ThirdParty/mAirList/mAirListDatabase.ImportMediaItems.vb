' Imports mAirList tracks into the Myriad media database, one track at a time. Tracks and cue
' markers are loaded first. Each track then gets a media ID from the import mode, is
' range-checked, and has its audio file located across the known storages. Where audio import
' applies, that file is imported first and the resulting media item gets the track's title,
' timings, cue markers, mapped attributes, notes and hour restrictions. The item is then written
' to the database, and any icon image is attached. The returned count covers only items whose
' write succeeded.
Imports System.IO
Imports Newtonsoft.Json
Imports GaldeLio.Common6
Imports GaldeLio.Common6.DebugFunctions
Imports GaldeLio.Common6.General
Imports GaldeLio.Common6.Strings
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadMediaEngineCore6

Namespace ThirdParty.mAirList

  Partial Public Class mAirListDatabase
#Region "  READ SONGS TABLE "

#Region "  Import Media Items "
    ''' <summary>
    ''' Imports the audio files into the Myriad database
    ''' </summary>
    ''' <param name="headerOnlyImport">Indicates if importing only headers (ie. for networkn database).</param>
    ''' <returns>Returns the number of media items that were imported.</returns>
    Public Async Function ImportMediaItemsAsync(startMediaId As Integer, endMediaId As Integer, progress As ProgressClass, importMode As mAirListDatabase.ImportModeEnum, headerOnlyImport As Boolean) As Task(Of Integer)
      ' Counts only tracks whose media item was written successfully, so skipped or failed tracks
      ' never add to it.
      Dim result As Integer
      Dim progressItem As String
      ' A single parameter object is built once and reused for every track's audio import, with
      ' its properties set again before each call.
      Dim mediaItemParams = New MyriadMedia.ImportMediaFileParams
      Dim externalReference As String = Nothing, mediaAudio As Object = Nothing
      Dim importFileName As String
      Dim mediaId As Integer
      Dim mediaItem As MediaItem

      ' The requested range and import mode are kept in the class's fields before tracks are read.
      _StartMediaId = startMediaId
      _EndMediaId = endMediaId
      _ImportMode = importMode

      If progress Is Nothing Then progress = New ProgressClass

      ' Tracks and cue markers load concurrently, and both must finish before the loop, because it
      ' reads Tracks and CueMarkers for every track.
      Await Task.WhenAll(ReadTracksAsync(), ReadTrackCueMarkers())

      For trackNum = 0 To Tracks.Count - 1
        Dim track = Tracks(trackNum)

        ' InternalIdAsMediaId reuses the mAirList internal index as the Myriad media ID. The other
        ' two modes take the first free ID for the track's item type and store either the internal
        ' index or the external ID as the external reference.
        Select Case importMode
          Case ImportModeEnum.InternalIdAsMediaId
            mediaId = track.Idx
            externalReference = track.ExternalId
          Case ImportModeEnum.InternalIdAsExternalReference
            mediaId = _MyriadDatabase.Media.FindFirstAvailableIdByItemType(track.MyriadItemType, False, False, True)
            externalReference = track.Idx
          Case ImportModeEnum.ExternalIdAsExternalReference
            mediaId = _MyriadDatabase.Media.FindFirstAvailableIdByItemType(track.MyriadItemType, False, False, True)
            externalReference = track.ExternalId
        End Select

        ' A zero or negative ID means no free media ID was found for this item type, so the track
        ' is skipped without touching progress.
        If mediaId <= 0 Then
          Append2(DebugMode.Information, String.Format("Track {0} will not import as no available Media Id", track.Idx))
          Continue For
        End If

        ' Skipped tracks still advance progress. For example, with range 1000 to 1999 a track
        ' whose ID resolves to 2500 is skipped here.
        If mediaId < startMediaId OrElse mediaId > endMediaId Then
          Append2(DebugMode.Information, String.Format("Track {0} ({1}) will not import as outside of range ({2} - {3})", track.Idx, track.Title, startMediaId, endMediaId))
          progress.CurrentActionCaption = String.Format(My.Resources.DatabaseResources.Skipping0Text, track.Title)
          progress.CurrentActionProgress = CDbl(trackNum) / CDbl(Tracks.Count) * 100
          Continue For
        End If

        progress.CurrentActionCaption = String.Format(My.Resources.DatabaseResources.Importing0Text, track.Title)

        ' Set only when a file is actually found on disk, and it decides below whether audio can
        ' be imported.
        Dim audioIsFullPath As Boolean = False

        mediaItem = Nothing

        ' First try the storage whose Idx matches the track's storage number, and only for audio
        ' tracks with a storage number and a file name.
        If track.MyriadContentType = MediaContentTypesEnum.MediaContentType_Audio AndAlso track.Storage > 0 AndAlso Not String.IsNullOrWhiteSpace(track.Filename) Then
          Dim matchingStorage = Storages.FirstOrDefault(Function(m) m.Idx = track.Storage)
          If matchingStorage IsNot Nothing Then
            importFileName = Path.Combine(matchingStorage.DefaultLocation, track.Filename)
            If CheckFileExists(importFileName) Then
              audioIsFullPath = True
              mediaAudio = importFileName
            End If
          End If
          ' Fallback: scan every storage in list order and take the first location where the
          ' relative file name exists.
          If Not audioIsFullPath Then
            For Each storage In Storages
              importFileName = Path.Combine(storage.DefaultLocation, track.Filename)
              If CheckFileExists(importFileName) Then
                audioIsFullPath = True
                mediaAudio = importFileName
                Exit For
              End If
            Next
          End If
        End If

        ' Audio is imported only for full, not header-only, imports when the database playout mode
        ' is Disabled and the track is audio. In every other case the header is written with no
        ' audio.
        If headerOnlyImport = False AndAlso _MyriadDatabase.DatabaseSettings.Media.DatabasePlayoutMode = DatabasePlayoutModeEnum.Disabled AndAlso track.MyriadContentType = MediaContentTypesEnum.MediaContentType_Audio Then
          If audioIsFullPath Then
            progress.CurrentActionCaption = String.Format(My.Resources.DatabaseResources.ImportingAudioFor0Text, track.Title)
            mediaItemParams.IsHeaderOnlyImport = headerOnlyImport
            mediaItemParams.Flags = MyriadMedia.ImportMediaFileParams.ImportFlags.ReadInformation
            mediaItemParams.NormaliseModeOverride = MyriadMedia.ImportItemBase.NormaliseModeOverrideEnum.Disabled
            mediaItemParams.SkipAdjacentMetadataFilesCheck = True ' Don't import any ACL etc files adjacent to the audio files.
            ' On success the media item returned by the audio import becomes the base item, so its
            ' read information is kept and then overlaid with the mAirList fields below. On
            ' failure the header is still written from a new item.
            Dim importResult = Await _MyriadDatabase.Media.ImportMediaFileAsync(mediaId, CStr(mediaAudio), mediaItemParams, True)
            If importResult.Success Then
              Append2(DebugMode.Information, String.Format("Successfully imported Track {0} - '{1}' audio file to Myriad database", track.Idx, track.Title))
              mediaItem = importResult.MediaItem
            Else
              Append2(DebugMode.Information, String.Format("Failed to import Track {0} - '{1}' audio file to Myriad database: {2}", track.Idx, track.Title, importResult.FailureReason))
            End If
          Else
            ' With audio import required but no file found on any storage, the whole track is
            ' skipped and no header is written.
            progress.CurrentActionProgress = CDbl(trackNum) / CDbl(Tracks.Count) * 100
            Append2(DebugMode.Information, String.Format("Failed to import Track {0} - '{1}' because audio file '{2}' not found", track.Idx, track.Title, track.Filename))
            Continue For
          End If
        End If

        ' Header-only imports, non-audio tracks and failed audio imports start from an empty item.
        If mediaItem Is Nothing Then mediaItem = New MediaItem

        mediaItem.MediaId = mediaId
        mediaItem.ExternalReference = externalReference
        mediaItem.ItemTitle = track.Title
        mediaItem.ItemType = track.MyriadItemType
        mediaItem.ContentType = track.MyriadContentType
        ' mAirList durations are in seconds. The media length starts at zero until a CUEIN marker
        ' moves its start.
        mediaItem.TotalLength = TimeSpan.FromSeconds(track.TotalDuration)
        mediaItem.MediaLength = New MediaTiming(TimeSpan.Zero, TimeSpan.FromSeconds(track.Duration))
        Select Case track.MyriadContentType
          Case MediaContentTypesEnum.MediaContentType_MediaStream
            ' Stream items store their location as JSON, with the track's file name used as the
            ' stream URL.
            mediaItem.MediaLocation = JsonConvert.SerializeObject(New MediaItemStreamLocation With {.Url = track.Filename})
        End Select

        ' Added before the mappings run, so an ArtistName mapping adds a second artist rather than
        ' replacing this one.
        If Not String.IsNullOrWhiteSpace(track.Artist) Then mediaItem.Artists.Add(New ArtistInfo(0, track.Artist))

        If Not String.IsNullOrWhiteSpace(track.Comment) Then
          ' Carriage returns become line feeds, so a CRLF pair becomes two line feeds. Any
          ' multi-line comment goes to a note, and a single line becomes the description.
          track.Comment = track.Comment.Replace(vbCr, vbLf)
          If track.Comment.IndexOf(vbLf) >= 0 Then
            mediaItem.Notes.Add(New MediaNote(track.Comment, NoteType.NotesTypeEnum.Note))
          Else
            mediaItem.ItemDescription = track.Comment
          End If
        End If

        If Not String.IsNullOrWhiteSpace(track.EndType) Then
          ' Compared case-insensitively. An end type other than C, F or LF leaves the item's
          ' ending at its default.
          Select Case track.EndType.ToUpper
            Case "C"
              mediaItem.Ending = MediaEndingEnum.Track_C
            Case "F"
              mediaItem.Ending = MediaEndingEnum.Track_F
            Case "LF"
              mediaItem.Ending = MediaEndingEnum.Track_LF
          End Select
        End If

        If Not String.IsNullOrWhiteSpace(track.Color) Then
          Try
            ' WPF's ColorConverter parses named colours or hex strings such as "#FF0000". An
            ' unparsable value is logged and the back colour is left unchanged.
            mediaItem.BackColor = CType(System.Windows.Media.ColorConverter.ConvertFromString(track.Color), System.Windows.Media.Color)
          Catch ex As Exception
            Append2(DebugMode.Information, String.Format("Failed to convert color '{0}' for track {1}: {2}", track.Color, track.Idx, ex.Message))
          End Try
        End If

        ' Marker values are seconds. Several marker kinds are matched but ignored, and markers are
        ' applied in the order the collection yields them.
        If HasItems(CueMarkers) AndAlso CueMarkers.ContainsKey(track.Idx) Then
          Dim fade As Integer = 0, endc As Integer = 0, hookin As Integer = 0, hookout As Integer = 0
          For Each cm In CueMarkers(track.Idx)
            Select Case cm.Key.ToUpper
              Case "CUEIN" : mediaItem.MediaLength.Start = TimeSpan.FromSeconds(cm.Value)
              ' CUEOUT, FADEOUT and STARTNEXT all write the extro point, so whichever of them
              ' comes last wins. Values are rounded to whole seconds by CInt.
              Case "CUEOUT" : mediaItem.MediaLength.End = TimeSpan.FromSeconds(cm.Value) : endc = CInt(cm.Value)
              Case "FADEIN"
              Case "FADEEND"
              Case "FADEOUT" : endc = CInt(cm.Value)
              Case "HOOKFADE"
              Case "HOOKIN"
                If mediaItem.Hook Is Nothing Then mediaItem.Hook = New MediaTiming()
                mediaItem.Hook.Start = TimeSpan.FromSeconds(cm.Value)
              Case "HOOKOUT"
                If mediaItem.Hook Is Nothing Then mediaItem.Hook = New MediaTiming()
                mediaItem.Hook.End = TimeSpan.FromSeconds(cm.Value)
              Case "STARTNEXT" : endc = CInt(cm.Value)
              ' The intro ends at the largest ramp value. For example, ramps of 5, 12 and 8
              ' seconds give an intro from 0 to 12 seconds.
              Case "RAMP1", "RAMP2", "RAMP3" : If cm.Value > fade Then fade = CInt(cm.Value)
              Case "LOOPIN" : hookin = CInt(cm.Value)
              Case "LOOPOUT" : hookout = CInt(cm.Value)
              Case "OUTRO"
            End Select
          Next
          If fade > 0 Then mediaItem.Intro = New MediaTiming(TimeSpan.Zero, TimeSpan.FromSeconds(fade))
          ' A loop is created only when both LOOPIN and LOOPOUT are positive. For example, 30 and
          ' 45 give a normal loop from 30 s to 45 s.
          If hookin > 0 AndAlso hookout > 0 Then mediaItem.Loops.Add(New MediaLoopTiming(TimeSpan.FromSeconds(hookin), TimeSpan.FromSeconds(hookout), MediaLoopTiming.ModeEnum.Normal, 10, True))
          ' The extro is set only for a positive point, so a marker at zero adds no extro.
          If endc > 0 Then mediaItem.Extro = New MediaTiming(TimeSpan.FromSeconds(endc))
        End If

        ' Each mapping copies one mAirList attribute either into a media field or into Myriad
        ' attributes on the item.
        For Each mapping In Mappings.Mappings
          Dim mappingAttribISource As mAirListAttribute = TryCast(mapping.Source.Tag, mAirListAttribute)
          ' Mappings whose source tag is not an mAirListAttribute are ignored.
          If mappingAttribISource Is Nothing Then Continue For
          Select Case mapping.Destination.DestinationType
            Case DestinationAttribute.DestinationTypeEnum.MediaField
              Dim value As String = Nothing
              Select Case mappingAttribISource.Kind
                Case mAirListAttribute.KindEnum.MultiCheck
                  ' Multi-check values are ';'-separated and may be wrapped in '#'. For example
                  ' "#Rock#;#Pop#" becomes "Rock;Pop". An absent attribute ends up empty and is
                  ' skipped below.
                  value = track.Attributes.FirstOrDefault(Function(a) a.Key = mappingAttribISource.Name).Value
                  Dim values() = Split(value, ";")
                  For k = 0 To values.Count - 1
                    values(k) = values(k).TrimStart(CChar("#")).TrimEnd(CChar("#"))
                  Next
                  value = Join(values, ";")
                Case mAirListAttribute.KindEnum.Special_Storage
                  ' The storage-name special attribute resolves the track's storage and maps its
                  ' name rather than reading a track attribute.
                  Dim storage = Storages.FirstOrDefault(Function(m) m.UID = track.Storage)
                  If storage IsNot Nothing Then
                    value = storage.Name
                  End If
                Case Else
                  value = track.Attributes.FirstOrDefault(Function(a) a.Key = mapping.Source.Name).Value
              End Select
              If Not String.IsNullOrWhiteSpace(value) Then
                Select Case mapping.Destination.MediaField.Name
                  Case "ItemTitle" : mediaItem.ItemTitle = value
                  Case "ArtistName" : mediaItem.Artists.Add(New ArtistInfo(0, value))
                  Case "Description" : mediaItem.ItemDescription = value
                  Case "Album" : mediaItem.AlbumTitle = value
                  ' Val reads the leading number, so "1998 remaster" gives 1998 and non-numeric
                  ' text gives 0.
                  Case "Year" : mediaItem.FirstReleaseYear = CShort(Val(value))
                  ' In the other modes the external reference already holds the mAirList
                  ' identifier, so a mapping must not overwrite it.
                  Case "ExternalReference" : If importMode = ImportModeEnum.InternalIdAsMediaId Then mediaItem.ExternalReference = value
                  ' Each mapped technical note is prefixed with the source attribute name, giving
                  ' one note per mapping.
                  Case "TechnicalNotes" : mediaItem.Notes.Add(New MediaNote(mappingAttribISource.Name & ": " & value, NoteType.NotesTypeEnum.TechnicalNote))
                  Case "Copyright.CopyrightTitle" : mediaItem.Copyright.CopyrightTitle = value
                  Case "Copyright.Performer" : mediaItem.Copyright.Performer = value
                  Case "Copyright.RecordingNumber" : mediaItem.Copyright.RecordingNumber = value
                  Case "Copyright.RecordLabel" : mediaItem.Copyright.RecordLabel = value
                  Case "Copyright.Composer" : mediaItem.Copyright.Composer = value
                  Case "Copyright.Publisher" : mediaItem.Copyright.Publisher = value
                  Case "Copyright.PRS" : mediaItem.Copyright.PRS = value
                  Case "Copyright.ISRC" : mediaItem.Copyright.ISRC = value
                  Case "Copyright.License" : mediaItem.Copyright.License = value
                  Case "Copyright.Lyricist" : mediaItem.Copyright.Lyricist = value
                  Case "Copyright.Promoter" : mediaItem.Copyright.Promoter = value
                  Case "Copyright.Address" : mediaItem.Copyright.Address = value
                  Case "Copyright.Custom1" : mediaItem.Copyright.Custom1 = value
                  Case "Copyright.Custom2" : mediaItem.Copyright.Custom2 = value
                  Case "Copyright.Custom3" : mediaItem.Copyright.Custom3 = value
                  Case "Copyright.Custom4" : mediaItem.Copyright.Custom4 = value
                  ' A secondary category is ignored when mapped to a media field.
                  Case "SecondaryCategory"
                  Case Else
                    If mapping.Destination.MediaField.Name.StartsWith("CustomField") Then
                      ' The number after "CustomField" picks the field. For example "CustomField3"
                      ' gives 3, while a non-numeric suffix gives 0 and is skipped.
                      Dim customFieldNum As Double = Val(mapping.Destination.MediaField.Name.Substring("CustomField".Length))
                      If customFieldNum > 0 Then
                        mediaItem.CustomFields.Add(CInt(customFieldNum), value)
                      End If
                    End If
                End Select
              End If
            ' Attribute mappings can yield several values, and each is looked up among the
            ' attributes already imported into Myriad.
            Case DestinationAttribute.DestinationTypeEnum.MediaAttribute
              Dim valueList = New List(Of String)
              Select Case mappingAttribISource.Kind
                Case mAirListAttribute.KindEnum.MultiCheck
                  Dim value1 = track.Attributes.Where(Function(a) a.Key = mappingAttribISource.Name).Select(Function(ta) ta.Value).FirstOrDefault
                  If Not String.IsNullOrWhiteSpace(value1) Then
                    Dim values = Split(value1, ";").ToList
                    For k = 0 To values.Count - 1
                      ' Unlike the media-field path, this trims spaces and removes every '#', so "
                      ' #Rock# " becomes "Rock".
                      values(k) = values(k).Trim.Replace("#", "")
                    Next
                    valueList.AddRange(values)
                  End If
                Case mAirListAttribute.KindEnum.Special_Storage
                  Dim storage = Storages.FirstOrDefault(Function(m) m.UID = track.Storage)
                  If storage IsNot Nothing Then
                    valueList.Add(storage.Name)
                  End If
                Case Else
                  Dim value1 = track.Attributes.FirstOrDefault(Function(a) a.Key = mapping.Source.Name).Value
                  If Not String.IsNullOrWhiteSpace(value1) Then valueList.Add(value1)
              End Select
              For Each value In valueList
                ' Values with no imported attribute whose Identifier matches are ignored.
                Dim mainAttribute = ImportedAttributes.FirstOrDefault(Function(ia) ia.Identifier = value)
                If mainAttribute IsNot Nothing Then
                  ' Secondary-category attributes are set directly with an order of 2. All others
                  ' are added through AddAttribute.
                  If mapping.Destination.MediaAttribute.Description = "Secondary Category" Then
                    ' This ensures immediately that the attribute is ordered 2.
                    Dim ia = New ItemAttribute(0, mainAttribute.AttributeType, 2, mainAttribute.AttributeNumber, 1, 0, 0)
                    mediaItem.SetAttribute(ia)
                  Else
                    mediaItem.AddAttribute(0, mainAttribute.AttributeType, mainAttribute.AttributeNumber)
                  End If
                End If
              Next
          End Select
        Next

        ' Collects a technical note listing each unmapped attribute with an "ma-" prefix, plus the
        ' track type and the identifiers not already stored elsewhere.
        progressItem = "mAirList Attributes:" & vbLf
        For Each mAirListAttribute In track.Attributes
          Dim mapping = Mappings.Mappings.FirstOrDefault(Function(m) m.Source.Name = mAirListAttribute.Key)
          If mapping Is Nothing Then
            progressItem &= String.Format("ma-{0}: {1}", mAirListAttribute.Key, mAirListAttribute.Value) & vbLf
          End If
        Next
        progressItem &= String.Format("ma-Type: {0}", track.Type) & vbLf
        ' In InternalIdAsMediaId mode the internal index is already the media ID, so it is left
        ' out of the note.
        If importMode <> ImportModeEnum.InternalIdAsMediaId Then
          progressItem &= String.Format("ma-InternalId: {0}", track.Idx) & vbLf
        End If
        If Not String.IsNullOrWhiteSpace(track.ExternalId) Then
          progressItem &= String.Format("ma-ExternalId: {0}", track.ExternalId) & vbLf
        End If

        mediaItem.Notes.Add(New MediaNote(progressItem, NoteType.NotesTypeEnum.TechnicalNote))

        ' Replaces any scheduling on the item with a fresh dictionary and fills entry 0 with one
        ' restriction set per day, days 1 to 7.
        If track.HourRestrictions IsNot Nothing Then
          mediaItem.ItemScheduling = New Dictionary(Of Integer, MediaItemScheduling)
          Dim MediaItemScheduling = mediaItem.GetScheduling(0, True)
          Dim DayOfWeek As New Dictionary(Of Integer, Integer) From {{1, 1}, {2, 2}, {3, 3}, {4, 4}, {5, 5}, {6, 6}, {7, 7}}
          For Each dow In DayOfWeek
            Dim DayHR = New DayHourRestriction
            DayHR.DayOfWeek = dow.Value
            For i = 0 To 23
              ' Restrictions are a flat list of 24 hours per day. For example, day 3 hour 5 reads
              ' index (3 - 1) * 24 + 5 = 53.
              Dim HR = track.HourRestrictions.Get((dow.Key - 1) * 24 + i)
              ' A false hour becomes -1 and a true hour becomes 0.
              DayHR.HourRestrictions(i) = If(HR = False, -1, 0)
            Next
            MediaItemScheduling.DayHourRestrictions(dow.Value) = DayHR
          Next
        End If

        ' Written with all additional info and with metadata written to the file. Only a
        ' successful write counts toward the result and allows the image import.
        If _MyriadDatabase.Media.WriteItem(mediaItem, MediaItemAdditionalInfoEnum.AllInfo, MyriadMedia.WriteMediaItemFlags.WriteMetadataToFile) Then
          MediaEngCoreShared.AppLog.Add(AppLogItemStruct.SourceTypeEnum.System, "mAirListImport", String.Format("Imported '{0}' into Media ID {1}", track.Title, mediaId))

          ' The written media ID is stored back on the track object.
          track.MediaId = mediaItem.MediaId

          result += 1

          ' The icon is read only when its path exists on disk. Any exception during image import
          ' is logged and does not stop the loop.
          If Not String.IsNullOrWhiteSpace(track.IconPath) AndAlso CheckFileExists(track.IconPath) Then
            Try
              Using imagestream = File.OpenRead(track.IconPath)
                Dim importResult = _MyriadDatabase.Media.ImportImageForMediaItemFromStream(mediaItem.MediaId, imagestream, 1)
                ' A missing result or a non-empty failure message counts as a failed image import.
                If importResult Is Nothing OrElse importResult.FailOrExceptionMessage() > "" Then
                  Append2(DebugMode.Information, String.Format("Failed to import image {0} for Track {1} - '{2}': {3}", track.IconPath, track.Idx, track.Title, importResult?.FailOrExceptionMessage()))
                Else
                  Append2(DebugMode.Information, String.Format("Imported image {0} for Track {1} - '{2}'", track.IconPath, track.Idx, track.Title))
                End If
              End Using
            Catch ex As Exception
              Append2(DebugMode.Information, String.Format("Failed to import image {0} for Track {1} - '{2}':", track.IconPath, track.Idx, track.Title))
              AppendException2(ex)
            End Try
          End If

        Else
          Append2(DebugMode.Information, String.Format("Failed to write Track {0} - '{1}' to database", track.Idx, track.Title))
          MediaEngCoreShared.AppLog.Add(AppLogItemStruct.SourceTypeEnum.System, "mAirListImport", String.Format(My.Resources.DatabaseResources.FAILEDToImport0IntoMediaID1Text, track.Title, mediaId))
        End If

        ' Progress is the zero-based track index over the track count. For example, the third of
        ' five tracks reports 40, so the last track reports 80 rather than 100.
        progress.CurrentActionProgress = CDbl(trackNum) / CDbl(Tracks.Count) * 100

      Next

      ' Returns how many tracks were written, counting neither out-of-range tracks nor tracks with
      ' no audio file found.
      Return result
    End Function

#End Region


#End Region


  End Class

End Namespace
