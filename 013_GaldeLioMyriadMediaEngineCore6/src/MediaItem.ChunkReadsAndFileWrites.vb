' Fills this media item's metadata from tags read out of audio files, and writes the item's
' metadata back into WAV and MP3 files. Three fill routines take a metadata tag object, a BEXT
' chunk or a scot chunk. The BEXT and scot routines mostly set only fields that are still empty,
' so they can run after other sources without overwriting them. WriteToFile picks a path by file
' extension: WAV files get a CART chunk (embedded item XML plus post timers in samples) followed
' by a BEXT chunk, MP3 files get TagLib tags, and PCM files are left untouched. The peak file
' header is refreshed only after a write succeeds.
Imports System.Collections.Generic
Imports System.Collections.ObjectModel
Imports System.Text.RegularExpressions
Imports System.Xml.Linq
Imports GaldeLio.Common6
Imports GaldeLio.Common6.UI
Imports GaldeLio.MyriadCore6
Imports GaldeLio.Multimedia6
Imports GaldeLio.Smx6
Imports CsvHelper.Configuration.Attributes
Imports Newtonsoft.Json
Imports System.IO
Imports NodaTime
Imports System.Windows.Media
Imports GaldeLio.Common6.Enums
Imports GaldeLio.Licensing6
Imports GaldeLio.Licensing6.Enums
Imports GaldeLio.MyriadCore6.Enums
Imports GaldeLio.MyriadCoreGrpc6.Enums
Imports GaldeLio.SmoothStream6.Enums
Imports Prism.Mvvm

Partial Public Class MediaItem
    Implements System.ComponentModel.INotifyPropertyChanged

    ''' <summary>The debug level of the file read and write methods below.</summary>
    Private Const debugModeCurrent As DebugMode = DebugMode.Normal

#Region "Read from Media Item Blob / XML"

#Region "Read From File"


    ''' <summary>
    ''' Prefers the item XML embedded in the tag and falls back to the tag's plain fields. It
    ''' returns AdvancedMetadata when the XML is applied, SimpleMetadata when the fallback runs, and
    ''' the enum's default value when metadata is Nothing.
    ''' </summary>
    Private Function FillFromOpusMetadata(metadata As MetadataTag) As ReadFromFileResultEnum
        Dim result As ReadFromFileResultEnum
        Dim xmlRead As Boolean
        EnterMethod2(debugModeCurrent, "")
        '' read XML first
        If metadata?.MediaItemXml IsNot Nothing Then
            
            Try
                Dim itemXml As XElement = XElement.Parse(metadata.MediaItemXml)
                ' Only a True from SetXml skips the plain fields. A False leaves result at
                ' AdvancedMetadata until the fallback below replaces it with SimpleMetadata.
                xmlRead = CBool(SetXml(itemXml, False))
                result = ReadFromFileResultEnum.AdvancedMetadata
            Catch ex As Exception
                ' A parse or apply failure is logged and swallowed, so xmlRead stays False and the
                ' plain tag fields are used instead.
                AppendException2(ex)
            End Try
        End If
        If Not xmlRead AndAlso metadata IsNot Nothing Then
            ItemTitle = metadata.Title
            ItemDescription = metadata.Subtitle
            ' Checking IsValueCreated reads only lists that were already populated, so an unfilled
            ' lazy list is not created here.
            If metadata.Performers.IsValueCreated Then
                For Each perf In metadata.Performers.Value
                    ' VB string comparison treats Nothing as "", so both null and empty performer
                    ' names are skipped.
                    If perf > "" Then
                        AddArtist(0, perf)
                    End If
                Next
            End If
            
            AlbumTitle = metadata.Album
            If metadata.Composers.IsValueCreated Then
                ' Several composers become one string, e.g. {"A", "B"} gives "A;B".
                Copyright.Composer = Join(metadata.Composers.Value.ToArray, ";")
            End If
            Copyright.Performer = metadata.Copyright
            If metadata.Genres.IsValueCreated Then
                ' Only the first genre is kept, and an empty list yields Nothing.
                IngestCategoryName = metadata.Genres.Value.FirstOrDefault
            End If
            
            Copyright.ISRC = metadata.ISRC
            ' Unlike the fields above, which are overwritten, an existing publisher is kept.
            If String.IsNullOrWhiteSpace(Copyright.Publisher) Then
                Copyright.Publisher = metadata.Publisher
            End If
            ' A year of zero or less is treated as absent, so any existing FirstReleaseYear stays.
            If metadata.Year > 0 Then
                FirstReleaseYear = metadata.Year
            End If
            result = ReadFromFileResultEnum.SimpleMetadata
        End If
        ExitMethod2(debugModeCurrent, "")
        Return result
    End Function

    ''' <summary>
    ''' Sets the title and revision only when they are still blank or zero. It then adds a technical
    ''' note with the originator details, plus a second note when coding history is present. It
    ''' always returns True, and each call adds new notes, so calling it twice duplicates them.
    ''' </summary>
    Private Function FillFromBextChunk(bextChunk As BEXTCHUNK, codingHistory As String) As Boolean
        If String.IsNullOrWhiteSpace(ItemTitle) Then
            ' Appending "" turns a Nothing result into an empty string.
            ItemTitle = SanitiseString(bextChunk.Description.Trim) & ""
        End If
        
        If Revision = 0 Then
            Revision = bextChunk.Version
        End If
        Dim output As New System.Text.StringBuilder
        output.AppendLine("Broadcast Wave Information:")
        output.AppendLine($"Originator : {bextChunk.Originator.Trim}")
        output.AppendLine($"Reference : {bextChunk.OriginatorReference.Trim}")
        output.AppendLine($"Date : {bextChunk.OriginationDate.Trim}")
        output.AppendLine($"Time : {bextChunk.OriginationTime.Trim}")
        Notes.Add(New MediaNote(output.ToString, NoteType.NotesTypeEnum.Technical))
        If codingHistory > "" Then
            Notes.Add(New MediaNote("Coding history : " & vbLf & codingHistory, NoteType.NotesTypeEnum.Technical))
        End If
        Return True
    End Function

    ''' <summary>
    ''' Copies scot chunk values only into fields that are still unset or untrimmed, and always
    ''' reports SimpleMetadata.
    ''' </summary>
    Private Function FillFromScotChunk(scotChunk As ScotRIFFChunk) As ReadFromFileResultEnum
        Dim result As ReadFromFileResultEnum = ReadFromFileResultEnum.SimpleMetadata
        If String.IsNullOrWhiteSpace(ItemTitle) Then
            ItemTitle = Trim(SanitiseString(scotChunk.Name)) & ""
        End If
        
        ' An artist is added only when the list is empty. And evaluates both sides, so
        ' scotChunk.Artist must not be Nothing.
        If Artists.Count = 0 And scotChunk.Artist.Trim > "" Then
            Artists.Add(New ArtistInfo(0, SanitiseString(scotChunk.Artist.Trim)))
        End If
        If String.IsNullOrWhiteSpace(ItemDescription) Then
            ItemDescription = Trim(scotChunk.Trivia) & ""
        End If
        ' Date.MinValue in the chunk means no date, so it never overwrites an unset value.
        If Not StartDateTime.HasValue AndAlso scotChunk.SDate > Date.MinValue Then
            StartDateTime = scotChunk.SDate
        End If
        If Not EndDateTime.HasValue AndAlso scotChunk.KDate > Date.MinValue Then
            EndDateTime = scotChunk.KDate
        End If
        
        ' The end is taken only while the current end is untrimmed and the chunk end lies strictly
        ' inside the file. For example, with a total of 3:00, an end of 3:00 and a chunk EndTime
        ' of 2:55, the end becomes 2:55.
        If MediaLength.End >= TotalLength AndAlso scotChunk.EndTime > TimeSpan.Zero AndAlso scotChunk.EndTime < TotalLength Then
            MediaLength.End = scotChunk.EndTime
        End If
        ' This runs after the end is set, so the range check uses the possibly trimmed end. The
        ' start is taken only while it is still zero.
        If MediaLength.Start = TimeSpan.Zero AndAlso scotChunk.StartTime > TimeSpan.Zero AndAlso IsInRange(scotChunk.StartTime, TimeSpan.Zero, MediaLength.End) Then
            MediaLength.Start = scotChunk.StartTime
        End If
        
        If scotChunk.Intro > "" Then
            ' sometimes contains other crap
            Try
                ' Val reads the leading number and ignores the rest, e.g. "12.5 sec" gives 12.5,
                ' while text with no leading digits gives 0.
                Dim introSeconds As Double = Val(scotChunk.Intro)
                Intro.End = TimeSpan.FromSeconds(introSeconds)
            Catch ex As Exception
            End Try
        End If
        If scotChunk.eomstrt > 0 Then
            ' eomstrt counts tenths of a second, e.g. 45 gives 4.5 s. The extro then starts 4.5 s
            ' after the media start and runs to the media end.
            Dim tmp = TimeSpan.FromSeconds(scotChunk.eomstrt / 10)
            If IsInRange(tmp, TimeSpan.Zero, MediaLength.Length) Then
                Extro.SetStartAndEnd(MediaLength.Start + tmp, MediaLength.End)
            End If
        End If
        ' The chunk's ending text is used only when no ending type has been set.
        If _Ending = MediaEndingEnum.NotSet Then
            EndingDescription = scotChunk.End
        End If
        If Not FirstReleaseYear.HasValue And scotChunk.Year.HasValue Then
            FirstReleaseYear = scotChunk.Year
        End If
        Return result
    End Function

#End Region

#Region "Write to file"

    ''' <summary>
    ''' Returns False without writing when the file is missing or empty. Otherwise it dispatches on
    ''' the file extension, and a PCM or unrecognised format also ends with False. After a
    ''' successful write it refreshes the peak file header.
    ''' </summary>
    Public Function WriteToFile(filename As String, Optional silentMode As Boolean = False) As Boolean
        EnterMethod(debugModeCurrent, $"filename: {filename}")
        If GetFileLength(filename) <= 0 Then
            ExitMethod("file doesn't exist")
            Return False
        End If
        Dim result As Boolean = False
        Select Case GetAudioFormatTypeFromFileExtension(filename)
            Case AudioFormat.FormatTypeEnum.Wav
                result = WriteToWAVFile(filename, silentMode)
            Case AudioFormat.FormatTypeEnum.Mp3
                Try
                    Dim file As TagLib.File = TagLib.File.Create(filename)
                    If file IsNot Nothing Then
                        With file
                            If .Writeable Then
                                With .Tag
                                    .Title = ItemTitle
                                    If Artists.Count >= 1 Then
                                        ' Only non-empty artist names are written. With no
                                        ' artists, the file's existing performers are left as they
                                        ' are.
                                        .Performers = (From a In Artists Where a.ArtistName > "" Select a.ArtistName).ToArray
                                    End If
                                    
                                    .Subtitle = ItemDescription
                                    .Album = AlbumTitle
                                    If _Copyright IsNot Nothing Then
                                        .Publisher = _Copyright.Publisher
                                        If _Copyright.Composer > "" Then
                                            .Composers = ({_Copyright.Composer})
                                        End If
                                        .Publisher = _Copyright.Publisher
                                        .Copyright = _Copyright.License
                                        .ISRC = _Copyright.ISRC
                                    End If
                                    If IngestCategoryName > "" Then
                                        .Genres = ({IngestCategoryName})
                                    End If
                                    
                                    ' GetValueOrDefault writes 0 when no release year is known.
                                    .Year = _FirstReleaseYear.GetValueOrDefault
                                    ' The first presenter note, if any, becomes the tag comment.
                                    Dim tmp = (From n In _Notes Where n.NoteType = NoteType.NotesTypeEnum.Presenter Select n).FirstOrDefault
                                    If tmp IsNot Nothing Then
                                        .Comment = tmp.Notes
                                    End If
                                End With
                                ' Saves only when TagLib reports the file as writeable. Otherwise
                                ' result stays False and no error is reported.
                                .Save()
                                result = True
                            End If
                        End With
                    End If
                Catch ex As Exception
                    ' Any TagLib failure, including an unsupported file, is reported here with
                    ' silentMode passed through, and result stays False.
                    ReportError($"writing the metadata to the file '{filename}'", ex, silentMode, False)
                End Try
            Case AudioFormat.FormatTypeEnum.Pcm
                '' do nothing, cannot write metadata to PCM files
        End Select
        If result Then
            Append("Updating PeakFile Header for " & filename)
            ' The peak file header is refreshed only after a successful metadata write.
            PeakFile.UpdatePeakFileHeader(filename, "")
            ExitMethod("success")
            Return True
        End If
        ExitMethod("failed")
        Return False
    End Function

    ''' <summary>
    ''' Builds and writes a CART chunk, then a BEXT chunk. It returns True if either write succeeds,
    ''' and the BEXT write is attempted even when the CART write fails.
    ''' </summary>
    Private Function WriteToWAVFile(filename As String, silentMode As Boolean) As Boolean
        EnterMethod2(debugModeCurrent, $"Filename: {filename}")
        Dim result As Boolean = False
        '' check file exists
        If GetFileLength(filename) <= 0 Then
            ExitMethod2(debugModeCurrent, "File not found")
            Return False
        End If
        '' get audio format info
        Dim format As AudioFormat = Nothing
        Try
            ' A format read failure is swallowed. format then stays Nothing, and the post timer
            ' block below is skipped.
            format = ReadAudioFormatFromAudioFile(filename)
        Catch ex As Exception
        End Try
        Dim originator As String = $"{Environment.UserName} on {Environment.MachineName}"
        ' look at CART chunk
        Dim myCartChunk As New GaldeLio.Multimedia6.CARTCHUNK
        myCartChunk.Initialize()
        '' Start adding to the CART chunk and BEXT chunks
        myCartChunk.Version = "0101"
        ' A blank title falls back to the item description.
        If Trim(ItemTitle) > "" Then
            myCartChunk.Title = ItemTitle
        Else
            myCartChunk.Title = _ItemDescription
        End If
        
        If _Artists IsNot Nothing AndAlso _Artists.Count > 0 Then myCartChunk.Artist = _Artists.First.ArtistName
        
        ' Reads the extended ingest category through the item's default indexed property.
        myCartChunk.Category = Me(ItemDescriptionTypeEnum.IngestCategoryExtended)
        myCartChunk.Classification = _IngestCategoryName
        myCartChunk.CutID = ToInvariantString(_MediaId)
        Try
            ' The ISRC custom field is stored in the CART URL field, and lookup errors are
            ' ignored.
            If CustomFields.ContainsKey(CustomMdFieldTypeEnum.ISRC) Then
                myCartChunk.URL = CustomFields(CustomMdFieldTypeEnum.ISRC)
            End If
        Catch ex As Exception

        End Try
        myCartChunk.ProducerAppID = "GaldeLio CartChunk Interface"
        Dim thisAppBase As New Microsoft.VisualBasic.ApplicationServices.ApplicationBase
        ' Uses the version of the running application.
        myCartChunk.ProducerAppVersion = "v" & thisAppBase.Info.Version.ToString
        If _StartDateTime IsNot Nothing Then
            ' Stores the date as yyyy-MM-dd and the time of day as 24-hour hh:mm:ss, e.g.
            ' 14:05:09.
            myCartChunk.StartDate = _StartDateTime.Value.Date.ToString("yyyy-MM-dd")
            myCartChunk.StartTime = _StartDateTime.Value.TimeOfDay.ToString("hh\:mm\:ss")
        End If
        If _EndDateTime IsNot Nothing Then
            myCartChunk.EndDate = _EndDateTime.Value.Date.ToString("yyyy-MM-dd")
            myCartChunk.EndTime = _EndDateTime.Value.TimeOfDay.ToString("hh\:mm\:ss")
        End If
        '' Output Xml
        Dim tmpXml As String
        Try
            ' The de-localised item XML is embedded with the CART chunk, and an empty string is
            ' used if building it fails.
            tmpXml = Me.Xml(FieldContentsTypeEnum.DeLocalised).ToString
        Catch ex As Exception
            tmpXml = ""
        End Try
        
        '' Write UserDef CartChunk Element
        Dim tmp2 As String = ""
        If BackColor <> DefaultBackColor Then
            ' Only non-default colours are written, as "&H" plus six hex digits plus "&". For
            ' example, an RGB value of 65280 gives Hex "FF00", padded to "&H00FF00&".
            tmp2 = AddStringSection2(tmp2, "BackColor", "&H" & Hex(ToRgb(_BackColor)).PadLeft(6, "0"c) & "&", "=", False, " ")
        End If
        If TextColor <> DefaultTextColor Then
            tmp2 = AddStringSection2(tmp2, "ForeColor", "&H" & Hex(ToRgb(_TextColor)).PadLeft(6, "0"c) & "&", "=", False, " ")
        End If
        ' EndingType is always added, even when the description is empty.
        tmp2 = AddStringSection2(tmp2, "EndingType", Me.EndingDescription, "=", False, " ")
        myCartChunk.UserDef = tmp2
        If Me.OutCue > "" Then
            myCartChunk.OutCue = OutCue.Trim
        End If
        '' POST TIMERS ARE A MESS IN SPEC AND NO INDUSTRY STANDARD EXISTS
        If format IsNot Nothing AndAlso format.SampleRate > 0 Then
            ' update post timers
            Dim PostIndex As Integer = -1  ' CURRENT index / next slot to add
            ' PostIndex holds the last filled slot, starting at -1, and each guard keeps it within
            ' the PostTimer array. The order sets priority when slots run out: audio start, audio
            ' end, intro points, extro, hook, then loop.
            If _MediaLength.Start > TimeSpan.Zero And PostIndex < myCartChunk.PostTimer.Count - 1 Then
                PostIndex += 1
                ' Positions are sample counts, e.g. 44100 Hz × 1.5 s = 66150.
                myCartChunk.PostTimer(PostIndex) = New MultimediaMethods.CART_TIMER_TAG("AUDs", format.SampleRate * _MediaLength.Start.TotalSeconds)
            End If
            ' AUDe is written only when the end has been trimmed below the total length.
            If _MediaLength.End < _TotalLength And PostIndex < myCartChunk.PostTimer.Count - 1 Then
                PostIndex += 1
                myCartChunk.PostTimer(PostIndex) = New MultimediaMethods.CART_TIMER_TAG("AUDe", format.SampleRate * _MediaLength.End.TotalSeconds)
            End If
            If _Intro.Start > TimeSpan.Zero And PostIndex < myCartChunk.PostTimer.Count - 1 Then
                PostIndex += 1
                myCartChunk.PostTimer(PostIndex) = New MultimediaMethods.CART_TIMER_TAG("INTs", format.SampleRate * _Intro.Start.TotalSeconds)
            End If
            If _Intro.Middle > TimeSpan.Zero And PostIndex < myCartChunk.PostTimer.Count - 1 Then
                PostIndex += 1
                myCartChunk.PostTimer(PostIndex) = New MultimediaMethods.CART_TIMER_TAG("INTm", format.SampleRate * _Intro.Middle.TotalSeconds)
            End If
            If _Intro.End > TimeSpan.Zero And PostIndex < myCartChunk.PostTimer.Count - 1 Then
                PostIndex += 1
                myCartChunk.PostTimer(PostIndex) = New MultimediaMethods.CART_TIMER_TAG("INTe", format.SampleRate * _Intro.End.TotalSeconds)
            End If
            ' SEG1 is written only when the extro starts before the media end.
            If _Extro.Start > TimeSpan.Zero And _Extro.Start < _MediaLength.End And PostIndex < myCartChunk.PostTimer.Count - 1 Then
                PostIndex += 1
                myCartChunk.PostTimer(PostIndex) = New MultimediaMethods.CART_TIMER_TAG("SEG1", format.SampleRate * _Extro.Start.TotalSeconds)
            End If
            ' Start and end markers are written as a pair. For example, with 8 slots and PostIndex
            ' 4, 6 < 7 holds and slots 5 and 6 are filled. With PostIndex 5, 7 < 7 fails and no
            ' pair is written.
            If PostIndex + 2 < myCartChunk.PostTimer.Count - 1 And _Hook.HasLength Then
                ' add end of hook
                PostIndex += 1
                myCartChunk.PostTimer(PostIndex) = New MultimediaMethods.CART_TIMER_TAG("MRK" & 1, format.SampleRate * _Hook.Start.TotalSeconds)
                PostIndex += 1
                myCartChunk.PostTimer(PostIndex) = New MultimediaMethods.CART_TIMER_TAG("MRK" & 2, format.SampleRate * _Hook.End.TotalSeconds)
            End If
            If Loops.Count > 0 Then
                ' Only the first loop is written, as MRK3 and MRK4.
                Dim tmp As MediaLoopTiming = _Loops.First
                If PostIndex + 2 < myCartChunk.PostTimer.Count - 1 And tmp.HasLength Then
                    ' add first loop marker
                    PostIndex += 1
                    myCartChunk.PostTimer(PostIndex) = New MultimediaMethods.CART_TIMER_TAG("MRK" & 3, format.SampleRate * tmp.Start.TotalSeconds)
                    PostIndex += 1
                    myCartChunk.PostTimer(PostIndex) = New MultimediaMethods.CART_TIMER_TAG("MRK" & 4, format.SampleRate * tmp.End.TotalSeconds)
                End If
            End If
            '' clear other slots
            For i As Int32 = PostIndex + 1 To myCartChunk.PostTimer.Count - 1
                ' Unused slots are reset to an empty id with position -1, so earlier timers are
                ' not left in the chunk.
                myCartChunk.PostTimer(i) = New MultimediaMethods.CART_TIMER_TAG("", -1)
            Next
        End If
        Append("Writing CART Chunk")
        
        ' result becomes True as soon as the CART chunk is written.
        If WriteCartChunk(filename, myCartChunk, tmpXml, True) Then
            result = True
        End If
        Dim bextChunk As New BEXTCHUNK
        bextChunk.Initialize()
        
        '' Start adding to bext chunk    
        bextChunk.Description = Me.SimpleTitle(False)
        bextChunk.Originator = originator
        bextChunk.OriginatorReference = ToInvariantString(_MediaId)
        ' The origination date and time record the moment of writing, not the item's start or end
        ' dates.
        bextChunk.OriginationDate = Now.Date.ToString("yyyy-MM-dd")
        bextChunk.OriginationTime = Now.TimeOfDay.ToString("hh\:mm\:ss")
        ' Should match the version in the SQL database
        bextChunk.Version = CShort(Math.Min(_Revision, Short.MaxValue))
        Append("Writing BEXT Chunk")
        ' A successful BEXT write also yields True, even if the CART write failed.
        If WriteBEXTChunk(filename, bextChunk, True) Then
            result = True
        End If
        ExitMethod2(debugModeCurrent, "Result:" & result.ToString)
        Return result
    End Function

#End Region

#End Region


End Class
