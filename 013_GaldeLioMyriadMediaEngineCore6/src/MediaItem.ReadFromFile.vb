' Builds a media item's timing, content type and descriptive metadata from one file on disk, and
' reports how much it managed to fill in. It clears the timings first, picks a path from the file
' extension, and treats broadcast WAV files whose SCOT chunk carries certain flag bits as SS32
' rotators whose related items are listed inside the file. For other audio files it works out the
' duration, then optionally layers on metadata in a fixed order: TagLib tags, APE cue items,
' RadioHostFileReader cue points, and the SCOT, cart and bext chunks. Later sources overwrite
' earlier ones. Loop points are clamped and CheckTimings runs only when the result is better than
' BasicOnly.
Imports System.ComponentModel
Imports System.IO
Imports System.Text
Imports GaldeLio.Common6
Imports GaldeLio.Multimedia6
Imports TagLib
Imports GaldeLio.MyriadCore6
Imports Newtonsoft.Json

Partial Public Class MediaItem
    Implements INotifyPropertyChanged


    ''' <summary>
    ''' attempt to read data from a file - and everything else about how to cart this up and add it to a MediaDb
    ''' </summary>
    ''' <remarks>
    ''' This has been known to look at the RADIOHOST marker in mp3 files, which is set to ignore the TagLib information
    ''' and instead reads the CUE points set in Myriad.
    ''' </remarks>
    Public Function ReadFromFile(filename As String, readMetadata As Boolean, silentMode As Boolean) As ReadFromFileResultEnum
        ' A zero or negative length from GetFileLength stops here, before any field of the item
        ' has been touched.
        If GetFileLength(filename) <= 0 Then
            Return ReadFromFileResultEnum.Failed
        End If

        ' Resets every timing before reading, so values from an earlier read cannot leak into this
        ' one. Extro is collapsed onto TotalLength, which is now zero.
        Me.TotalLength = TimeSpan.Zero
        Me.MediaLength.SetStartAndEnd(TimeSpan.Zero, TimeSpan.Zero)
        Me.Extro.SetStartAndEnd(Me.TotalLength, Me.TotalLength)
        Me.ReferenceLength = TimeSpan.Zero

        ' Starts as Failed and is only raised by metadata readers. A file that yields no metadata
        ' therefore reaches the BasicOnly return at the end, not Failed.
        Dim readFromFileResult As ReadFromFileResultEnum = ReadFromFileResultEnum.Failed
        ' The media type comes from the file extension alone, not from the file's contents.
        Dim format As MultimediaApi.MediaTypeEnum = MultimediaApi.GetMediaTypeFromFileExtension(filename)
        Select Case format
            Case MultimediaApi.MediaTypeEnum.Unknown
                Return ReadFromFileResultEnum.Failed

            Case MultimediaApi.MediaTypeEnum.Audio
                Dim formatType As AudioFormat.FormatTypeEnum = MultimediaMethods.GetAudioFormatTypeFromFileExtension(filename)
                If formatType = AudioFormat.FormatTypeEnum.Unknown Then
                    Return ReadFromFileResultEnum.Failed
                End If

                ' The parsed RIFF reader is kept for the chunk-based metadata stage near the end
                ' of the method. It is set back to Nothing when loading fails, so that stage is
                ' skipped.
                Dim riff As RiffReader = Nothing
                Dim foundSS32 = False
                If formatType = AudioFormat.FormatTypeEnum.Broadcast_Wav Then
                    riff = New RiffReader()
                    With riff
                        If riff.LoadFromFile(filename) Then
                            If .HasScotChunk Then
                                Dim scotChunk As ScotRIFFChunk = .ScotChunk
                                Me.ExternalReference = GetSS32ReferenceFromFilename(filename)

                                ' The file is treated as an SS32 rotator when either the &H10 bit
                                ' or the &H1 bit of the SCOT attrib character's code is set. Such
                                ' an item gets zero timings, a locator content type and no
                                ' playable audio.
                                If (Asc(scotChunk.attrib) And &H10) <> 0 OrElse (Asc(scotChunk.attrib) And &H1) <> 0 Then
                                    foundSS32 = True
                                    Me.TotalLength = TimeSpan.Zero
                                    Me.MediaLength = New MediaTiming(TimeSpan.Zero, TimeSpan.Zero)
                                    Me.Extro.SetStartAndEnd(TimeSpan.Zero, TimeSpan.Zero)
                                    Me.ItemDescription = "** SS32 Rotator **"
                                    Me.ContentType = MediaContentTypesEnum.Locator Or MediaContentTypesEnum.MusicServersStatic

                                    Me.AudioDataIsKnownInvalid = True

                                    Try
                                        ' The whole file is read into memory. Files of 512 bytes
                                        ' or fewer are not scanned for entries.
                                        Dim data As Byte() = IO.File.ReadAllBytes(filename)
                                        If data.Length > 512 Then
                                            ' FirstOrDefault yields 0 when the "data" pattern is
                                            ' absent, which the next line treats as not found.
                                            ' Fewer than 32 bytes after the match is also
                                            ' rejected.
                                            Dim dataAt As Integer = RadioHostFileReader.PatternAt(data, Encoding.ASCII.GetBytes("data")).FirstOrDefault
                                            If dataAt = 0 OrElse (data.Length - dataAt) < 32 Then Exit Try
                                            ' The offsets are chained from the match position. For
                                            ' example, "data" at 100 gives forAt 108 and stypAt
                                            ' 120, a 32-bit length read from bytes 120 to 123, and
                                            ' entry text starting at byte 124.
                                            Dim forAt As Integer = dataAt + 8
                                            Dim stypAt As Integer = forAt + 12
                                            Dim stypLength As Integer = BitConverter.ToInt32(data, stypAt)
                                            Dim step1 As Integer = stypAt + 4
                                            ' LINQ Take stops at the end of the array, so a length
                                            ' larger than the remaining bytes yields a shorter
                                            ' string. A negative length yields an empty string,
                                            ' which the next line rejects.
                                            Dim entriesString As String = Encoding.ASCII.GetString(data.Skip(step1).Take(stypLength).ToArray())
                                            If String.IsNullOrWhiteSpace(entriesString) Then Exit Try

                                            ' Entries are read as 12-character slots spaced 13
                                            ' characters apart. If fewer than 12 characters
                                            ' remain, Substring throws and the surrounding Catch
                                            ' ends the scan, keeping the entries already added.
                                            For recordPosition = 0 To entriesString.Length - 1 Step 13
                                                If recordPosition >= entriesString.Length - 1 Then Exit For
                                                Dim entry As String = entriesString.Substring(recordPosition, 12)
                                                ' Blank slots and slots starting with a null
                                                ' character are skipped. Otherwise the entry is cut
                                                ' at its first null, so "ABC" followed by nulls
                                                ' becomes "ABC".
                                                If String.IsNullOrWhiteSpace(entry) OrElse entry(0) = vbNullChar Then Continue For
                                                Dim sep As Integer = entry.IndexOf(vbNullChar, StringComparison.Ordinal)
                                                If sep > 0 Then
                                                    entry = entry.Substring(0, sep)
                                                End If
                                                If entry > "" Then
                                                    ' Each entry becomes a related item that carries
                                                    ' only an ExternalReference.
                                                    Me.RelatedMediaItems.Add(New MediaItem With {.ExternalReference = entry})
                                                End If
                                            Next

                                        End If
                                    Catch ex As Exception

                                    End Try
                                End If

                            End If
                        Else
                            riff = Nothing
                        End If
                    End With
                End If

                ' Duration and the Audio content type are worked out only for ordinary audio,
                ' because a rotator keeps its zeroed timings.
                If Not foundSS32 Then

                    Dim lengthResult As TimeSpanResult = MultimediaMethods.ReadAudioFileLength(filename)

                    ' A missing length result is mapped to minus one second, so it fails on the
                    ' next check just like a negative length.
                    Dim duration As TimeSpan = If(lengthResult IsNot Nothing, lengthResult.Result, TimeSpan.FromSeconds(-1))
                    If duration < TimeSpan.Zero Then
                        Return ReadFromFileResultEnum.Failed
                    End If

                    ' The audio format is read only for non-standard MP3 files whose names convert
                    ' to ASCII.
                    If formatType <> AudioFormat.FormatTypeEnum.Standard_Mp3 AndAlso StringWillConvertToASCII(filename) Then
                        Me.AudioFormat = MultimediaMethods.ReadAudioFormatFromAudioFile(filename)

                        ' A zero duration falls back to the sample count divided by the sample
                        ' rate. For example, 1,323,000 samples at 44,100 Hz gives 30 seconds. Any
                        ' failure here leaves the zero duration in place.
                        If duration <= TimeSpan.Zero AndAlso Me.AudioFormat IsNot Nothing AndAlso Me.AudioFormat.SampleRate > 0 Then
                            Try
                                Dim samples As ULong = MultimediaMethods.ReadAudioFileSampleCount(filename, silentMode)
                                If samples > 0 Then
                                    duration = TimeSpan.FromSeconds(samples / Me.AudioFormat.SampleRate)
                                End If
                            Catch ex As Exception

                            End Try
                        End If
                    End If
                    ' The playable range spans the whole duration, and the extro starts and ends
                    ' at the very end.
                    Me.TotalLength = duration
                    Me.MediaLength = New MediaTiming(TimeSpan.Zero, duration)
                    Me.Extro.SetStartAndEnd(duration, duration)
                    Me.ContentType = MediaContentTypesEnum.Audio
                End If
                Me.MediaLocation = filename
                ' Both flags are combined into one value with Or.
                Me.ContentExists = ContentExistsEnum.True_Normal Or ContentExistsEnum.True_SlowRead
                Me.LocalContentExists = ContentExistsEnum.Unknown

                ' Metadata reading is skipped entirely for rotators, and when the caller passes
                ' readMetadata as False.
                If readMetadata Then
                    If Not foundSS32 Then
                        Try
                            Dim taggly As TagLib.File = TagLib.File.Create(filename)
                            If taggly IsNot Nothing Then

                                Dim tag = taggly.Tag
                                Try
                                    ' TagLib's own duration is used only when the earlier length
                                    ' reading left TotalLength at zero. The full-length timings
                                    ' are then rebuilt from it.
                                    If Me.TotalLength <= TimeSpan.Zero AndAlso taggly.Properties.Duration > TimeSpan.Zero Then
                                        Me.TotalLength = taggly.Properties.Duration
                                        Me.MediaLength = New MediaTiming(TimeSpan.Zero, Me.TotalLength)
                                        Me.Extro.SetStartAndEnd(Me.TotalLength, Me.TotalLength)
                                    End If
                                Catch ex As Exception
                                End Try
                                Me.ItemTitle = SanitiseString(If(tag.Title, ""))

                                For Each aA In tag.Performers
                                    Me.Artists.Add(New ArtistInfo(0, If(aA, "")))
                                Next

                                ' Album artists are a fallback, used only when the performer list
                                ' added no artists and a first album artist exists. VB's And
                                ' evaluates both sides.
                                If Me.Artists.Count = 0 And tag.FirstAlbumArtist > "" Then
                                    For Each aA In tag.AlbumArtists
                                        Me.Artists.Add(New ArtistInfo(0, SanitiseString(If(aA, ""))))
                                    Next
                                End If

                                Dim al As String = If(tag.Album, "")
                                ' An album value that starts with this fixed prefix, compared
                                ' case-insensitively, is not stored as the album title.
                                If al > "" AndAlso al.StartsWith("PlayoutONE Meta Data", StringComparison.InvariantCultureIgnoreCase) = False Then
                                    Me.AlbumTitle = SanitiseString(al)
                                End If

                                Me.MusicBrainzId = SanitiseString(If(tag.MusicBrainzTrackId, ""))
                                Me.Copyright.Composer = SanitiseString(If(tag.JoinedComposers, ""))
                                Me.Copyright.License = SanitiseString(If(tag.Copyright, ""))
                                Me.Copyright.Publisher = SanitiseString(If(tag.Publisher, ""))
                                Me.Copyright.ISRC = SanitiseString(If(tag.ISRC, ""))
                                ' Only comments of three or more characters are kept, and they are
                                ' stored as a presenter note.
                                If taggly.Tag.Comment > "" AndAlso taggly.Tag.Comment.Length >= 3 Then
                                    Me.Notes.Add(New MediaNote(SanitiseString(taggly.Tag.Comment), NoteType.NotesTypeEnum.Presenter))
                                End If

                                If tag.Subtitle > "" Then
                                    Me.ItemDescription = SanitiseString(tag.Subtitle)
                                End If

                                Dim bpm = tag.BeatsPerMinute

                                Me.IngestCategoryName = tag.FirstGenre
                                If tag.Year > 0 Then
                                    Me.FirstReleaseYear = tag.Year
                                End If

                                ' Each embedded picture is copied to its own temporary file, and
                                ' the file names are collected in TemporaryImageFiles. If the MIME
                                ' type matches none of the patterns, the extension stays empty. A
                                ' failure on one picture is reported and the loop moves on to the
                                ' next.
                                If tag.Pictures.Length > 0 Then
                                    For Each p In tag.Pictures
                                        Try
                                            Using mbs As New MemoryStream(p.Data.Data)
                                                Dim imageExtension As String = ""
                                                If p.MimeType Like "image/*jpeg*" Then
                                                    imageExtension = "jpg"
                                                ElseIf p.MimeType Like "image/*bmp*" Then
                                                    imageExtension = "bmp"
                                                ElseIf p.MimeType Like "image/gif" Then
                                                    imageExtension = "gif"
                                                ElseIf p.MimeType Like "image/png" Then
                                                    imageExtension = "png"
                                                End If
                                                Dim tempName As String = GetTempFilename(imageExtension)
                                                Using fs = IO.File.Create(tempName)
                                                    mbs.CopyTo(fs)
                                                End Using
                                                TemporaryImageFiles.Add(tempName)
                                            End Using
                                        Catch ex As Exception
                                            ReportError(String.Format("reading a picture embedded in the file '{0}'", filename), ex, silentMode, False)
                                        End Try
                                    Next
                                End If

                                ' A title or at least one artist name is enough to raise the
                                ' result to BasicOnly.
                                If Me._ItemTitle > "" Or Me.ArtistNames > "" Then
                                    readFromFileResult = ReadFromFileResultEnum.BasicOnly
                                End If

                                Try
                                    ' GetTag is called with False, so it returns Nothing when the
                                    ' file has no APE tag, and this whole block is skipped.
                                    Dim apeTag As TagLib.Ape.Tag = DirectCast(taggly.GetTag(TagTypes.Ape, False), TagLib.Ape.Tag)
                                    If apeTag IsNot Nothing Then
                                        Dim segueDbItem As TagLib.Ape.Item = apeTag.GetItem("SegueDb")
                                        ' Cue and Segue are honoured only when a SegueDb item is
                                        ' present and its numeric value is above zero. All APE
                                        ' times are whole milliseconds read through CInt. For
                                        ' example, a Cue of "1500" moves MediaLength.Start to 1.5
                                        ' seconds.
                                        If Not String.IsNullOrWhiteSpace(segueDbItem?.ToString()) AndAlso Val(segueDbItem.ToString()) > 0 Then
                                            Dim cueItem As TagLib.Ape.Item = apeTag.GetItem("Cue")
                                            If cueItem IsNot Nothing Then
                                                Try
                                                    Dim cueTime As TimeSpan = TimeSpan.FromMilliseconds(CInt(cueItem.ToString()))
                                                    If cueTime > TimeSpan.Zero Then
                                                        Me.MediaLength.Start = cueTime
                                                    End If
                                                Catch ex As Exception
                                                End Try
                                            End If
                                            Dim segueItem As TagLib.Ape.Item = apeTag.GetItem("Segue")
                                            If segueItem IsNot Nothing Then
                                                Try
                                                    Dim segueTime As TimeSpan = TimeSpan.FromMilliseconds(CInt(segueItem.ToString()))
                                                    If segueTime > TimeSpan.Zero Then
                                                        Me.Extro.Start = segueTime
                                                    End If
                                                Catch ex As Exception
                                                End Try
                                            End If
                                        End If

                                        ' Intro is measured from the media start. For example, a
                                        ' Cue of 1500 ms and an Intro of 8000 ms give an Intro.End
                                        ' of 9.5 seconds.
                                        Dim introItem As TagLib.Ape.Item = apeTag.GetItem("Intro")
                                        If introItem IsNot Nothing Then
                                            Try
                                                Dim introTime As TimeSpan = TimeSpan.FromMilliseconds(CInt(introItem.ToString()))
                                                If introTime > TimeSpan.Zero Then
                                                    Me.Intro.End = Me.MediaLength.Start + introTime
                                                End If
                                            Catch ex As Exception
                                            End Try
                                        End If

                                        Dim hookStartItem As TagLib.Ape.Item = apeTag.GetItem("HookStart")
                                        Dim hookLengthItem As TagLib.Ape.Item = apeTag.GetItem("HookLen")
                                        ' Both hook items must be present. A HookStart of 60000
                                        ' and a HookLen of 10000 give a hook from 60 to 70
                                        ' seconds. A zero or negative length is ignored.
                                        If hookStartItem IsNot Nothing And hookLengthItem IsNot Nothing Then
                                            Try
                                                Dim hookStartTime As TimeSpan = TimeSpan.FromMilliseconds(CInt(hookStartItem.ToString()))
                                                Dim hookLength As TimeSpan = TimeSpan.FromMilliseconds(CInt(hookLengthItem.ToString()))
                                                If hookStartTime >= TimeSpan.Zero AndAlso hookLength > TimeSpan.Zero Then
                                                    Me.Hook.Start = hookStartTime
                                                    Me.Hook.End = hookStartTime.Add(hookLength)
                                                End If
                                            Catch ex As Exception
                                            End Try
                                        End If

                                        Dim eanItem As TagLib.Ape.Item = apeTag.GetItem("EAN/UPC")
                                        If eanItem IsNot Nothing Then
                                            Try
                                                If eanItem.ToString() > "" Then
                                                    Me.Copyright.RecordingNumber = eanItem.ToString()
                                                End If
                                            Catch ex As Exception
                                            End Try
                                        End If

                                        ' Each call passes the value already taken from the main
                                        ' tag as its third argument.
                                        Me.Copyright.ISRC = GetApeTag(apeTag, "ISRC", Me.Copyright.ISRC)
                                        Me.Copyright.RecordLabel = GetApeTag(apeTag, "Label", Me.Copyright.RecordLabel)
                                        Me.Copyright.Lyricist = GetApeTag(apeTag, "Writer", Me.Copyright.Lyricist)
                                        Me.Copyright.Composer = GetApeTag(apeTag, "Composer", Me.Copyright.Composer)
                                        Me.Copyright.Publisher = GetApeTag(apeTag, "Publisher", Me.Copyright.Publisher)
                                    End If
                                Catch ex As Exception
                                End Try

                            End If
                        Catch ex As Exception
                            ' This reports failures from TagLib itself with silent set to True,
                            ' whatever the caller passed as silentMode.
                            ReportError(String.Format("tagLib checking for any tag information in the file '{0}'", filename), ex, True, False)
                        End Try 'taglib
                    End If

                    ' Broadcast WAV and broadcast MP3 files are also run through
                    ' RadioHostFileReader. Its cue points overwrite the timings set above.
                    If formatType = AudioFormat.FormatTypeEnum.Broadcast_Wav OrElse formatType = AudioFormat.FormatTypeEnum.Broadcast_Mp3 Then
                        Dim brInfo As New RadioHostFileReader
                        Try
                            If brInfo.ReadFromFile(filename) Then
                                With brInfo.Info
                                    ' If only from a CUEEXTRO tag, then questionable
                                    Dim extroBasedOnLength As TimeSpan = Me.MediaLength.End
                                    ' The extro is normally measured from MediaLength.End. The
                                    ' reader's End is used instead when IsTimeNear, with 0.5 as
                                    ' its third argument, says it is not near TotalLength.
                                    If IsTimeNear(.End, Me.TotalLength, 0.5) = False Then
                                        extroBasedOnLength = .End
                                    End If
                                    ' Only a negative offset moves the extro, and only when the
                                    ' result is still positive. For example, an end of 180 s with
                                    ' an offset of -10 s puts Extro.Start at 170 s.
                                    If .ExtroOffset() < TimeSpan.Zero Then
                                        Append($"overriding EXTRO by {.ExtroOffset}", DebugMode.Verbose, DebugIndent.None)

                                        Dim brExtro As TimeSpan = extroBasedOnLength + .ExtroOffset
                                        If brExtro > TimeSpan.Zero Then
                                            Me.Extro.Start = brExtro
                                        End If
                                    End If

                                    If .CuePoints IsNot Nothing Then

                                        ' Only positive cue times override anything. A talk-time
                                        ' start collapses the intro onto that point, and a
                                        ' talk-time end then extends it.
                                        Dim introStart = (From i In .CuePoints Where i.Type = RadioHostFileReader.CuePoint.CuePointTypeEnum.TalkTimeStart).FirstOrDefault
                                        If introStart.CueTime > TimeSpan.Zero Then
                                            Append($"overriding introStart to {introStart.CueTime}", DebugMode.Verbose, DebugIndent.None)
                                            Me.Intro.SetStartAndEnd(introStart.CueTime, introStart.CueTime)

                                            Dim introEnd = (From i In .CuePoints Where i.Type = RadioHostFileReader.CuePoint.CuePointTypeEnum.TalkTimeEnd).FirstOrDefault
                                            If introEnd.CueTime > TimeSpan.Zero Then
                                                Append($"overriding introEnd to {introEnd.CueTime}", DebugMode.Verbose, DebugIndent.None)
                                                Me.Intro.End = introEnd.CueTime
                                            End If
                                        End If

                                        ' A plain TalkTime point sets only the intro end, and only
                                        ' when neither the APE Intro item nor a talk-time end has
                                        ' already set one.
                                        If Me.Intro.End = TimeSpan.Zero Then

                                            Dim intro = (From i In .CuePoints Where i.Type = RadioHostFileReader.CuePoint.CuePointTypeEnum.TalkTime).FirstOrDefault
                                            If intro.CueTime > TimeSpan.Zero Then
                                                Append($"overriding intro (End only) to {intro.CueTime}", DebugMode.Verbose, DebugIndent.None)

                                                Me.Intro.End = intro.CueTime
                                            End If
                                        End If

                                        ' The hook follows the same pattern: the refrain start
                                        ' collapses the hook to a point, and a positive refrain
                                        ' end widens it.
                                        Dim hookStart = (From i In .CuePoints Where i.Type = RadioHostFileReader.CuePoint.CuePointTypeEnum.RefrainStart).FirstOrDefault
                                        If hookStart.CueTime > TimeSpan.Zero Then
                                            Append($"overriding hookStart to {hookStart.CueTime}", DebugMode.Verbose, DebugIndent.None)

                                            Me.Hook.SetStartAndEnd(hookStart.CueTime, hookStart.CueTime)

                                            Dim hookEnd = (From i In .CuePoints Where i.Type = RadioHostFileReader.CuePoint.CuePointTypeEnum.RefrainEnd).FirstOrDefault
                                            If hookEnd.CueTime > TimeSpan.Zero Then
                                                Append($"overriding hookEnd to {hookEnd.CueTime}", DebugMode.Verbose, DebugIndent.None)
                                                Me.Hook.End = hookEnd.CueTime
                                            End If
                                        End If

                                    End If

                                    ' CheckTimings runs after all the cue overrides and before the
                                    ' title is rebuilt.
                                    Me.CheckTimings()

                                    ' For these broadcast files the title and artists come from
                                    ' the file name, replacing anything TagLib found. " - " is
                                    ' tried first and then " # ", so "Artist - Song" gives the
                                    ' artist "Artist" and the title "Song".
                                    Me.ItemTitle = ""
                                    Me.Artists.Clear()
                                    Dim fileBasedName As String = Path.GetFileNameWithoutExtension(filename)
                                    Dim splitPoint As Integer = fileBasedName.IndexOf(" - ")
                                    If splitPoint < 0 Then
                                        splitPoint = fileBasedName.IndexOf(" # ")
                                    End If
                                    ' A separator at position 0 has no artist text before it, so
                                    ' the name falls through to the plain split below.
                                    If splitPoint > 0 Then
                                        Me.AddArtist(0, fileBasedName.Substring(0, splitPoint))
                                        Try
                                            Me.ItemTitle = fileBasedName.Substring(splitPoint + 3)
                                        Catch ex As Exception
                                            Me.ItemTitle = fileBasedName
                                        End Try
                                    Else
                                        Dim name As String = Path.GetFileNameWithoutExtension(filename)
                                        ' Without a spaced separator the name is split on a bare
                                        ' "-", or on "#" if that gives only one part. Only the
                                        ' first two parts are used, so "A-B-C" gives the artist
                                        ' "A" and the title "B".
                                        Dim bothNames As String() = name.Split("-")
                                        If bothNames.Count <= 1 Then
                                            bothNames = name.Split("#")
                                        End If
                                        Select Case bothNames.Count
                                            Case 0
                                            Case 1
                                                Me.ItemTitle = bothNames(0).Trim
                                            Case Else
                                                Me.AddArtist(0, bothNames(0).Trim)
                                                Me.ItemTitle = bothNames(1).Trim
                                        End Select
                                    End If
                                End With
                            End If
                        Catch ex As Exception
                        End Try
                    End If

                    ' Chunk-based and Opus metadata are applied last. Each reader only replaces
                    ' the result if it comes back with something other than Failed.
                    Select Case formatType
                        Case AudioFormat.FormatTypeEnum.Standard_Mp3

                        Case AudioFormat.FormatTypeEnum.Broadcast_Wav
                            If riff Is Nothing Then Exit Select
                            With riff
                                ' The enum comparisons rely on the order of its values. The SCOT
                                ' chunk is used only while the result is still below
                                ' SimpleMetadata, and the cart chunk only while it is below
                                ' FullFromCartChunk.
                                If readFromFileResult < ReadFromFileResultEnum.SimpleMetadata AndAlso .HasScotChunk Then
                                    Dim foundSimpleMetadata As ReadFromFileResultEnum = Me.FillFromScotChunk(.ScotChunk)
                                    If foundSimpleMetadata <> ReadFromFileResultEnum.Failed Then
                                        readFromFileResult = foundSimpleMetadata
                                        ' Marks an item whose metadata came from the SCOT chunk.
                                        Me.TemporaryReference = "SCOTCHUNK"
                                    End If
                                End If
                                ' The audio format is saved before the cart and bext chunks are
                                ' read and is put back afterwards. Whatever either fill method
                                ' does to AudioFormat is therefore undone.
                                Dim bFormat = Me.AudioFormat
                                If readFromFileResult < ReadFromFileResultEnum.FullFromCartChunk AndAlso .HasCartChunk Then
                                    Dim foundFull As ReadFromFileResultEnum = Me.FillFromCartChunk(.CartChunk, .CartChunkTagText)
                                    If foundFull <> ReadFromFileResultEnum.Failed Then
                                        readFromFileResult = foundFull
                                    End If
                                End If
                                ' The bext chunk is the last fallback. It sets SimpleMetadata only
                                ' if nothing better was found and FillFromBextChunk returns True.
                                If readFromFileResult < ReadFromFileResultEnum.SimpleMetadata AndAlso .HasBextChunk AndAlso Me.FillFromBextChunk(.BextChunk, .BextChunkCodingHistory) Then
                                    readFromFileResult = ReadFromFileResultEnum.SimpleMetadata
                                End If
                                Me.AudioFormat = bFormat
                            End With

                        Case AudioFormat.FormatTypeEnum.Opus
                            ' For Opus, whatever FillFromOpusMetadata returns becomes the result.
                            ' When no metadata is read, the result is left unchanged.
                            Dim metadata As MetadataTag = MultimediaMethods.ReadMetadataWithTagLib(filename)?.Result
                            If metadata IsNot Nothing Then
                                readFromFileResult = Me.FillFromOpusMetadata(metadata)
                            End If

                    End Select

                End If

            ' Video files get no processing here, so they leave with the BasicOnly result at the
            ' end.
            Case MultimediaApi.MediaTypeEnum.Video

        End Select

        ' Loop clamping and the final CheckTimings run only for results above BasicOnly.
        If readFromFileResult > ReadFromFileResultEnum.BasicOnly Then
            For Each thisLoop In Me.Loops
                If thisLoop.Start > TimeSpan.Zero Then
                    Dim duration As TimeSpan = TimeSpan.FromSeconds(4)
                    ' For each loop with a positive start, ToRange is given 4 seconds and
                    ' _TotalLength for the start. For the end it is given the new start plus 0.1
                    ' seconds and _TotalLength.
                    thisLoop.Start = ToRange(thisLoop.Start, duration, Me._TotalLength)
                    thisLoop.End = ToRange(thisLoop.End, thisLoop.Start.Add(TimeSpan.FromSeconds(0.1)), Me._TotalLength)
                End If
            Next

            Me.CheckTimings()

            Return readFromFileResult
        End If

        ' Reached when no metadata source gave more than BasicOnly. This covers Video files and
        ' audio files without usable tags, so they report BasicOnly rather than Failed.
        Return ReadFromFileResultEnum.BasicOnly
    End Function

End Class
