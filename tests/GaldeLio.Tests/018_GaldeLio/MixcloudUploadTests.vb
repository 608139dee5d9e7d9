Imports System.IO
Imports GaldeLio.Publishing6.Mixcloud
Imports Xunit

Namespace Publishing6
    Public Class MixcloudUploadTests
        Implements IDisposable

        Private ReadOnly _folder As String = Path.Combine(Path.GetTempPath(), "pub6-" & Guid.NewGuid.ToString("N"))

        Public Sub New()
            InitDebugForTests()
            Directory.CreateDirectory(_folder)
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Try
                Directory.Delete(_folder, True)
            Catch
            End Try
        End Sub

        Private Function MakeFile(name As String, Optional length As Integer = 1000) As String
            Dim filename = Path.Combine(_folder, name)
            File.WriteAllBytes(filename, New Byte(length - 1) {})
            Return filename
        End Function

        ''' <summary>
        ''' Chapters at 0:00 and 1:00 and a track at 3:00, added out of order, then any extra
        ''' section. Sections are set up before they are added: a change to an added section is
        ''' relayed through WPF's dispatcher, which is not here.
        ''' </summary>
        Private Function CompleteUpload(Optional extra As MixcloudUploadSection = Nothing) As MixcloudUpload
            Dim upload As New MixcloudUpload With {
                .Name = "Breakfast Show",
                .AudioFile = MakeFile("show.wav"),
                .PictureFilename = MakeFile("cover.jpg"),
                .IsProAccount = True,
                .PublishTimeType = PublishTimeEnum.Scheduled,
                .PublishDate = Now.AddDays(2)}
            upload.Sections.Add(New MixcloudUploadSection With {.IsChapter = False, .ArtistName = "Artist", .TrackTitle = "Song", .StartTime = TimeSpan.FromMinutes(3)})
            upload.Sections.Add(New MixcloudUploadSection With {.IsChapter = True, .ChapterName = "News", .StartTime = TimeSpan.FromMinutes(1)})
            upload.Sections.Add(New MixcloudUploadSection With {.IsChapter = True, .ChapterName = "Intro"})
            If extra IsNot Nothing Then upload.Sections.Add(extra)
            Return upload
        End Function

        <Fact>
        Public Sub Validate_AcceptsACompleteUploadAndMarksAWaveForConversion()
            Dim upload = CompleteUpload()

            Dim result = upload.Validate()

            Assert.True(result.Result, result.FailOrExceptionMessage)
            Assert.True(upload.AudioFileRequiresConversion)
            ' Sections are kept in start-time order, whatever order they were added in.
            Assert.Equal({"Intro", "News", "Song"}, upload.Sections.Select(Function(s) s.TitleString).ToArray)
        End Sub

        <Fact>
        Public Sub Sections_KeepsEverySectionAddedInOrderThroughAHeldReference()
            Dim upload As New MixcloudUpload
            Dim sections = upload.Sections

            sections.Add(New MixcloudUploadSection With {.IsChapter = True, .ChapterName = "Intro"})
            sections.Add(New MixcloudUploadSection With {.IsChapter = True, .ChapterName = "News", .StartTime = TimeSpan.FromMinutes(1)})

            Assert.Equal({"Intro", "News"}, upload.Sections.Select(Function(s) s.TitleString).ToArray)
        End Sub

        <Fact>
        Public Sub Validate_RefusesEachBadInputWithItsReason()
            Dim upload = CompleteUpload()
            upload.AudioFile = MakeFile("show.flac")
            Assert.Contains("unsupported format", upload.Validate().FailOrExceptionMessage)

            upload = CompleteUpload()
            upload.PublishDate = Nothing
            Assert.Equal("A Publish date must be specified.", upload.Validate().FailOrExceptionMessage)

            upload = CompleteUpload()
            upload.PictureFilename = MakeFile("huge.jpg", 10 * 1024 * 1024 + 1)
            Assert.Contains("larger than the maximum", upload.Validate().FailOrExceptionMessage)

            upload = CompleteUpload(New MixcloudUploadSection With {.ChapterName = "Outro", .ArtistName = "Artist", .StartTime = TimeSpan.FromMinutes(30)})
            Assert.Equal("Section 4 cannot have both Chapter and Track information.", upload.Validate().FailOrExceptionMessage)

            upload = CompleteUpload(New MixcloudUploadSection With {.IsChapter = False, .ChapterName = "", .TrackTitle = "Song", .StartTime = TimeSpan.FromMinutes(30)})
            Assert.Equal("Section 4 requires an artist name.", upload.Validate().FailOrExceptionMessage)
        End Sub

        <Fact>
        Public Sub ValidateAudioFile_RefusesAnAudioFileWhoseLengthCannotBeRead()
            Dim upload = CompleteUpload()
            upload.AudioFile = Path.Combine(_folder, "missing.mp3")

            Assert.False(upload.ValidateAudioFile().Result)

            upload.DoAudioFileVerification = False
            Assert.True(upload.ValidateAudioFile().Result)
        End Sub
    End Class
End Namespace
