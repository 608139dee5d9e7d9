Imports System.IO
Imports System.Net
Imports System.Threading
Imports GaldeLio.MyriadNewsDatabaseCore6
Imports GaldeLio.MyriadNewsDatabaseCore6.Capture
Imports GaldeLio.MyriadNewsDatabaseCore6.Database
Imports GaldeLio.MyriadNewsDatabaseCore6.Processing
Imports GaldeLio.MyriadNewsDatabaseCore6.Sources
Imports Xunit

<Collection("Common6 debug log")>
Public Class NewsSourceTests
    Implements IDisposable

    Private ReadOnly _Data As String = Path.Combine(Path.GetTempPath(), "NewsSourceTests-" & Guid.NewGuid.ToString("N"))

    ''' <summary>
    ''' A news database with no server behind it: its constructor starts the metrics watcher, which
    ''' needs WPF, so the object is made without it. The sources use only its new-story method here.
    ''' </summary>
    Private ReadOnly _Database As NewsDatabase = DirectCast(Runtime.Serialization.FormatterServices.GetUninitializedObject(GetType(NewsDatabase)), NewsDatabase)

    Public Sub New()
        InitDebugForTests()
        Directory.CreateDirectory(_Data)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Try : Directory.Delete(_Data, True) : Catch : End Try
    End Sub

    Private Function NewSource(text As NewsSourceTextBase, type As NewsSourceTextBase.TextSourceTypeEnum) As NewsSource
        Dim source As New NewsSource With {.NewsDatabase = _Database, .Name = "Wire", .IsEnabled = False}
        source.Configuration = New NewsSourceConfiguration With {
            .NewsSource = source,
            .TextConfiguration = text,
            .TextConfigurationType = type,
            .AudioConfigurationType = NewsSourceAudioBase.AudioSourceTypeEnum.None}
        Return source
    End Function

    <Fact>
    Public Sub PriorityCodeIsFoundByItsTextAtTheStartOrAnywhere()
        Dim config As New NewsSourceConfiguration With {.PriorityCodes = New List(Of NewsPriorityCode) From {
            New NewsPriorityCode With {.PriorityReference = 1, .TextToMatch = ""},
            New NewsPriorityCode With {.PriorityReference = 2, .TextToMatch = "URGENT"},
            New NewsPriorityCode With {.PriorityReference = 3, .TextToMatch = "FLASH"}}}

        Assert.Equal(2, config.FindPriorityCode("flash: fire at the docks", False))
        Assert.Equal(0, config.FindPriorityCode("news flash", False))
        Assert.Equal(2, config.FindPriorityCode("news flash", True))
        Assert.Equal(1, config.FindPriorityCode("Urgent", True))
        Assert.Equal(0, config.FindPriorityCode("", True))
    End Sub

    <Fact>
    Public Async Function FolderScanReadsNewStoriesAndKnowsTheCapturedOnes() As Task
        Dim folder = Path.Combine(_Data, "in")
        Directory.CreateDirectory(Path.Combine(folder, "sport"))
        Directory.CreateDirectory(Path.Combine(folder, "archive"))
        File.WriteAllText(Path.Combine(folder, "a.txt"), "Title: one")
        File.WriteAllText(Path.Combine(folder, "b.txt"), "Title: two")
        File.WriteAllText(Path.Combine(folder, "skip.doc"), "Title: not a story file")
        File.WriteAllText(Path.Combine(folder, "sport", "c.txt"), "Title: three")
        File.WriteAllText(Path.Combine(folder, "archive", "d.txt"), "Title: old")
        ' The list of stories captured before.
        Dim processedList = Path.Combine(_Data, "wire.dsl")
        File.WriteAllText(processedList, "10:b.txt" & Environment.NewLine)

        Dim text As New TextSourceFiles
        text.ModStoryFileFilename.RawSuffix = ".txt"
        text.IncludeFolders.Add("sport")
        Dim source = NewSource(text, NewsSourceTextBase.TextSourceTypeEnum.Folder)
        source.Configuration.FullTextPath = folder
        source.Configuration.LoadProcessedStoryList(processedList)

        Dim stories = Await text.GetNewStoriesAsync(source, CancellationToken.None)
        Assert.Equal({"10:a.txt", "10:b.txt", "12:c.txt"}, stories.Select(Function(s) s.UniqueReference).OrderBy(Function(r) r))
        Assert.Equal("Title: one", stories.Single(Function(s) s.ExternalReference = "a.txt").StoryText)
        Assert.Equal("Title: three", stories.Single(Function(s) s.ExternalReference = "c.txt").StoryText)
        ' A story already captured is listed without its text, and the source skips it.
        Assert.Null(stories.Single(Function(s) s.ExternalReference = "b.txt").StoryText)
        Assert.True(source.Configuration.AlreadyProcessedStory("10:b.txt"))

        source.Configuration.AddStoryToProcessedList("10:a.txt")
        Assert.Equal({"10:b.txt", "10:a.txt"}, File.ReadAllLines(processedList))
    End Function

    <Fact>
    Public Sub AudioFilesAreTakenByTheirExtensionAndFolder()
        Dim audio As New AudioSourceFiles
        audio.ImportAudioFilenameExtensions.AddRange({"mp3", " wav"})
        Assert.True(audio.IsAllowedAudioExtension(".MP3"))
        Assert.True(audio.IsAllowedAudioExtension("wav"))
        Assert.False(audio.IsAllowedAudioExtension(".txt"))

        ' With no lists every folder is scanned; an excluded folder wins over the included ones.
        Assert.True(audio.CanScanFolder("bulletins"))
        audio.IncludeFolders.Add("bulletins")
        Assert.False(audio.CanScanFolder("sport"))
        audio.ExcludeFolders.Add("Archive")
        Assert.False(audio.CanScanFolder("archive"))
        Assert.True(audio.CanScanFolder("sport"))
    End Sub

    <Fact>
    Public Async Function RssFeedItemsBecomeStoriesWithTheFeedsCategoryAndPriority() As Task
        Dim feedFile = Path.Combine(_Data, "feed.xml")
        File.WriteAllText(feedFile,
            "<?xml version=""1.0""?><rss version=""2.0""><channel><title>Local</title>" &
            "<item><title>Second</title><link>http://example.org/2</link><guid>id-2</guid><description>Later</description><pubDate>Tue, 05 Mar 2024 15:00:00 GMT</pubDate></item>" &
            "<item><title> First </title><link>http://example.org/1</link><guid>id-1</guid><description>Earlier</description><pubDate>Tue, 05 Mar 2024 14:00:00 GMT</pubDate></item>" &
            "</channel></rss>")

        Using listener As New HttpListener
            Dim uri = $"http://127.0.0.1:{18000 + New Random().Next(2000)}/feed/"
            listener.Prefixes.Add(uri)
            listener.Start()
            Dim serve = Task.Run(Sub()
                                     Dim context = listener.GetContext()
                                     Dim body = File.ReadAllBytes(feedFile)
                                     context.Response.ContentType = "application/rss+xml"
                                     context.Response.OutputStream.Write(body, 0, body.Length)
                                     context.Response.Close()
                                 End Sub)

            Dim rss As New TextSourceRss
            rss.RssFeeds.Add(New TwitterRssInfo With {.SourceUri = uri, .Category = 7, .Priority = 2})
            Dim source = NewSource(rss, NewsSourceTextBase.TextSourceTypeEnum.RssFeed)
            source.Configuration.LoadProcessedStoryList(Path.Combine(_Data, "feeds.dsl"))
            source.Configuration.AddStoryToProcessedList($"{uri}|id-2")

            Dim stories = Await rss.GetNewStoriesAsync(source, CancellationToken.None)
            Await serve

            Dim info = Assert.Single(stories)
            Assert.Equal(NewStoryInfo.NewStoryTypeEnum.StoryObject, info.Type)
            Assert.Equal($"{uri}|id-1", info.UniqueReference)
            Assert.Equal("First", info.StoryObject.Title)
            Assert.Equal("Earlier", info.StoryObject.Body)
            Assert.Equal(7, info.StoryObject.Category)
            Assert.Equal(2, info.StoryObject.Priority)
            Assert.NotNull(rss.RssFeeds(0).LastRetrievalDateUtc)
        End Using
    End Function

    <Fact>
    Public Async Function AttachmentAnsweredWithAnErrorStatusIsNotTakenAsDownloaded() As Task
        Using listener As New HttpListener
            Dim uri = $"http://127.0.0.1:{18000 + New Random().Next(2000)}/files/"
            listener.Prefixes.Add(uri)
            listener.Start()
            Dim serve = Task.Run(Sub()
                                     Dim context = listener.GetContext()
                                     context.Response.StatusCode = 404
                                     context.Response.Close()
                                 End Sub)

            Dim source = NewSource(New TextSourceFiles, NewsSourceTextBase.TextSourceTypeEnum.Folder)
            Dim info As New NewStoryInfo With {.StoryObject = New GaldeLio.MyriadDatabaseCore6.News.Stories.Story With {.Title = "Fire"}}
            info.Attachments.Add(New RemoteAttachment With {.RemoteLocation = uri & "missing.jpg"})
            Dim download = GetType(NewsSource).GetMethod("DownloadStoryAttachmentFilesAsync", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
            Await DirectCast(download.Invoke(source, {info}), Task)
            Await serve

            Assert.Equal("", info.Attachments(0).LocalTempLocation)
        End Using
    End Function

End Class
