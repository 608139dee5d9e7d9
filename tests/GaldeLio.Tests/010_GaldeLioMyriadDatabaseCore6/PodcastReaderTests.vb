Imports System.IO
Imports GaldeLio.MyriadDatabaseCore6
Imports Xunit

Namespace MyriadDatabaseCore6

    ''' <summary>
    ''' A podcast feed read by PodcastReader through the syndication provider, from an RSS file.
    ''' </summary>
    Public Class PodcastReaderTests
        Implements IDisposable

        Private ReadOnly _FeedFile As String = Path.Combine(Path.GetTempPath, Guid.NewGuid.ToString("N") & ".rss")

        Public Sub Dispose() Implements IDisposable.Dispose
            File.Delete(_FeedFile)
        End Sub

        Private Sub WriteFeed(ParamArray items() As String)
            File.WriteAllText(_FeedFile, "<?xml version=""1.0""?><rss version=""2.0"" xmlns:atom=""http://www.w3.org/2005/Atom""><channel>" &
                              "<title>Show</title><link>http://example.com/</link><description>d</description>" &
                              "<atom:link href=""http://example.com/feed"" rel=""self"" type=""application/rss+xml""/>" &
                              String.Concat(items) & "</channel></rss>")
        End Sub

        Private Shared Function Episode(id As String, day As Integer) As String
            Return $"<item><title>{id}</title><guid>{id}</guid><pubDate>{day:00} Mar 2026 10:00:00 GMT</pubDate>" &
                   $"<enclosure url=""http://example.com/{id}.mp3"" length=""1000"" type=""audio/mpeg""/></item>"
        End Function

        <Fact>
        Public Sub FeedGivesTheNewestEpisodeWithItsAudio()
            WriteFeed(Episode("ep1", 2), Episode("ep2", 3))
            Dim reader As New PodcastReader
            Assert.True(reader.Init(New SyndicationPodcastProvider, _FeedFile).Result)

            Assert.True(reader.ReadFeed(Nothing))

            Assert.True(reader.HasNewItem)
            Dim latest = reader.GetLatestItem
            Assert.Equal("ep2", latest.Title)
            Assert.Equal(New Date(2026, 3, 3, 10, 0, 0), latest.PubDateUtc)
            Dim audio = Assert.Single(latest.AudioItems)
            Assert.Equal("http://example.com/ep2.mp3", audio.Link.ToString)
            Assert.Equal("audio/mpeg", audio.Type)
            Assert.Equal({"ep2", "ep1"}, reader.GetAllItems.Select(Function(i) i.UniqueId))
        End Sub

        <Fact>
        Public Sub OnlyANewerEpisodeCountsAsNewAndAFailedReadKeepsTheLastOne()
            WriteFeed(Episode("ep1", 2))
            Dim reader As New PodcastReader
            reader.Init(New SyndicationPodcastProvider, _FeedFile)
            reader.ReadFeed(Nothing)
            reader.GotLatestItem()

            Assert.True(reader.ReadFeed(Nothing))
            Assert.False(reader.HasNewItem)

            WriteFeed(Episode("ep1", 2), Episode("ep2", 3))
            Assert.True(reader.ReadFeed(Nothing))
            Assert.True(reader.HasNewItem)

            File.WriteAllText(_FeedFile, "<rss><channel>")
            Assert.False(reader.ReadFeed(Nothing))
            Assert.False(reader.HasNewItem)
            Assert.IsAssignableFrom(Of Xml.XmlException)(reader.Exception)
            Assert.Equal("ep2", reader.GetLatestItem.Title)
        End Sub

        <Fact>
        Public Sub AtomEntryKeepsItsEnclosure()
            File.WriteAllText(_FeedFile, "<?xml version=""1.0""?><feed xmlns=""http://www.w3.org/2005/Atom""><title>Show</title><id>urn:show</id><updated>2026-03-03T10:00:00Z</updated>" &
                              "<link href=""http://example.com/""/><entry><title>ep1</title><id>ep1</id><updated>2026-03-03T10:00:00Z</updated>" &
                              "<link rel=""enclosure"" href=""http://example.com/ep1.mp3"" length=""1000"" type=""audio/mpeg""/></entry></feed>")
            Dim reader As New PodcastReader
            reader.Init(New SyndicationPodcastProvider, _FeedFile)

            Assert.True(reader.ReadFeed(Nothing))

            Dim audio = Assert.Single(reader.GetLatestItem.AudioItems)
            Assert.Equal("http://example.com/ep1.mp3", audio.Link.ToString)
        End Sub

        <Fact>
        Public Sub InitRefusesAMissingProviderOrAddress()
            Dim reader As New PodcastReader
            Assert.Equal(GaldeLio.MyriadDatabaseCore6.My.Resources.DatabaseResources.NoPodcastProviderSuppliedText, reader.Init(Nothing, _FeedFile).FailMessage)
            Assert.Equal(GaldeLio.MyriadDatabaseCore6.My.Resources.DatabaseResources.NoPodcastUrlSuppliedText, reader.Init(New SyndicationPodcastProvider, " ").FailMessage)
            Assert.False(reader.ReadFeed(Nothing))
        End Sub

    End Class

End Namespace
