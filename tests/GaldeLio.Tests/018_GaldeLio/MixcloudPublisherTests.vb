Imports System.IO
Imports GaldeLio.Publishing6.Mixcloud
Imports Xunit

Namespace Publishing6
    Public Class MixcloudPublisherTests
        Implements IDisposable

        Private ReadOnly _folder As String = Path.Combine(Path.GetTempPath(), "pub6-" & Guid.NewGuid.ToString("N"))
        Private ReadOnly _server As New StandInMixcloudServer()
        Private ReadOnly _originalApiUrl As String = Global.GaldeLio.Publishing6.Properties.Settings.Default.MixcloudApiUrl

        Public Sub New()
            InitDebugForTests()
            Directory.CreateDirectory(_folder)
            Global.GaldeLio.Publishing6.Properties.Settings.Default.MixcloudApiUrl = _server.BaseUrl
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Global.GaldeLio.Publishing6.Properties.Settings.Default.MixcloudApiUrl = _originalApiUrl
            _server.Dispose()
            Try
                Directory.Delete(_folder, True)
            Catch
            End Try
        End Sub

        Private Function MakeFile(name As String, bytes As Byte()) As String
            Dim filename = Path.Combine(_folder, name)
            File.WriteAllBytes(filename, bytes)
            Return filename
        End Function

        Private Function Publisher(token As String) As MixcloudPublisher
            Return New MixcloudPublisher(New MixcloudSettings With {.AccessToken = token})
        End Function

        <Fact>
        Public Async Function PublishItemAsync_SendsTheShowAsOneMultipartRequest() As Task
            Dim audio = Enumerable.Range(0, 50000).Select(Function(i) CByte(i Mod 251)).ToArray
            Dim upload As New MixcloudUpload With {
                .Name = "Breakfast Show",
                .Description = "Monday's show",
                .AudioFile = MakeFile("show.mp3", audio),
                .PictureFilename = MakeFile("cover.jpg", {1, 2, 3}),
                .HostUsername1 = "presenter",
                .IsProAccount = True,
                .PublishTimeType = PublishTimeEnum.KeepUnlisted,
                .DisableComments = True,
                .DoAudioFileVerification = False}
            upload.Tags.Add("radio")
            upload.Tags.Add("breakfast")
            upload.Sections.Add(New MixcloudUploadSection With {.IsChapter = False, .ArtistName = "Artist", .TrackTitle = "Song", .StartTime = TimeSpan.FromSeconds(95.6)})
            upload.Sections.Add(New MixcloudUploadSection With {.IsChapter = True, .ChapterName = "Intro"})

            Dim result = Await Publisher("token-1").PublishItemAsync(upload)

            Assert.True(result.Result, result.FailOrExceptionMessage)
            Dim form = _server.Requests.Single(Function(r) r.Path = "/upload/").Form
            Assert.Equal("show.mp3", form("mp3").FileName)
            Assert.Equal(audio, form("mp3").Bytes)
            Assert.Equal({1, 2, 3}, form("picture").Bytes.Select(Function(b) CInt(b)).ToArray)
            Assert.Equal("Breakfast Show", form("name").Text)
            Assert.Equal("Monday's show", form("description").Text)
            Assert.Equal({"radio", "breakfast"}, {form("tags-0-tag").Text, form("tags-1-tag").Text})
            Assert.Equal("Intro", form("sections-0-chapter").Text)
            Assert.Equal("0", form("sections-0-start_time").Text)
            Assert.Equal("Artist", form("sections-1-artist").Text)
            Assert.Equal("Song", form("sections-1-song").Text)
            Assert.Equal("95", form("sections-1-start_time").Text)
            Assert.Equal("presenter", form("hosts-0-username").Text)
            Assert.Equal("1", form("unlisted").Text)
            Assert.Equal("1", form("disable_comments").Text)
            Assert.False(form.ContainsKey("publish_date"))
            Assert.False(form.ContainsKey("hide_stats"))
        End Function

        <Fact>
        Public Async Function PublishItemAsync_ReturnsMixcloudsRefusalAndSendsNothingInvalid() As Task
            _server.UploadStatus = 400
            _server.UploadAnswer = "{""error"": {""type"": ""UploadError"", ""message"": ""Tag 'x' is not allowed""}}"
            Dim upload As New MixcloudUpload With {.Name = "Show", .AudioFile = MakeFile("show.mp3", {1}), .DoAudioFileVerification = False}

            Dim refused = Await Publisher("token-1").PublishItemAsync(upload)

            Assert.False(refused.Result)
            Assert.Equal("Tag 'x' is not allowed", refused.FailOrExceptionMessage)

            upload.Sections.Add(New MixcloudUploadSection With {.IsChapter = False, .ArtistName = "Artist"})
            Dim invalid = Await Publisher("token-1").PublishItemAsync(upload)

            Assert.Equal("Section 1 requires an song title.", invalid.FailOrExceptionMessage)
            Assert.Single(_server.Requests)
        End Function

        <Fact>
        Public Async Function CheckIsAuthorisedAsync_AsksMixcloudWhoTheTokenBelongsTo() As Task
            Assert.True((Await Publisher("token-1").CheckIsAuthorisedAsync()).Result)
            Assert.Equal("studio", (Await Publisher("token-1").GetAccountNameFromTokenAsync()).Result)

            Assert.False((Await Publisher("expired").CheckIsAuthorisedAsync()).Result)
            Assert.False((Await Publisher("").CheckIsAuthorisedAsync()).Result)
            ' A missing token is refused without asking Mixcloud.
            Assert.Equal(3, _server.Requests.Where(Function(r) r.Path = "/me/").Count())
        End Function
    End Class
End Namespace
