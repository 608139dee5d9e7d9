Imports GaldeLio.MyriadNewsDatabaseCore6.Stories
Imports Xunit

<Collection("Common6 debug log")>
Public Class NewsMLItemCollectionTests

    Public Sub New()
        InitDebugForTests()
    End Sub

    Private Const NewsMLv1Story As String =
"<NewsML>
  <NewsEnvelope><Priority FormalName=""4"" /></NewsEnvelope>
  <NewsItem>
    <Identification>
      <NewsIdentifier><ProviderId>ap.org</ProviderId><NewsItemId>AP-123</NewsItemId></NewsIdentifier>
    </Identification>
    <NewsManagement><ThisRevisionCreated>2024-03-05T14:30:00Z</ThisRevisionCreated><Urgency FormalName=""3"" /></NewsManagement>
    <NewsComponent>
      <NewsLines><HeadLine>Bridge reopens</HeadLine><ByLine>Jo Reporter</ByLine></NewsLines>
      <DescriptiveMetadata>
        <Property FormalName=""Category"" Value=""Local"" />
        <Property FormalName=""Out Words"" Value=""ends here"" />
      </DescriptiveMetadata>
      <NewsComponent>
        <ContentItem>
          <MediaType FormalName=""Text"" />
          <DataContent><nitf><body><body.content><p>First line</p><p>Second</p></body.content></body></nitf></DataContent>
        </ContentItem>
      </NewsComponent>
      <NewsComponent>
        <Role FormalName=""Main"" />
        <ContentItem Href=""photo.jpg""><MediaType FormalName=""Photo"" /></ContentItem>
      </NewsComponent>
      <ContentItem Href=""clip.mp3""><MediaType FormalName=""Audio"" /></ContentItem>
    </NewsComponent>
  </NewsItem>
</NewsML>"

    <Fact>
    Public Sub NewsMLv1StoryIsReadIntoOneItem()
        Dim items As New NewsMLItemCollection
        Assert.True(items.AddFromString(NewsMLv1Story, "story.xml"))

        Dim item = Assert.Single(items)
        Assert.Equal("Bridge reopens", item.Title)
        Assert.Equal("<p>First line</p>" & vbCrLf & "<p>Second</p>" & vbCrLf, item.Body)
        Assert.Equal("Jo Reporter", item.Author)
        Assert.Equal("AP-123", item.ExternalReference)
        Assert.Equal(New Date(2024, 3, 5, 14, 30, 0, DateTimeKind.Utc), item.CreateDateUtc)
        Assert.Equal("Local", item.Category)
        Assert.Equal("ends here", item.OutWords)
        Assert.Equal(1, item.Priority)
        Assert.Equal("3", item.PriorityText)
        Assert.Equal("clip.mp3", Assert.Single(item.AudioFiles).RemoteLocation)
        Assert.Equal("photo.jpg", Assert.Single(item.ImageFiles).RemoteLocation)
    End Sub

    <Fact>
    Public Sub NewsMLv1FallsBackForTitleAndAuthor()
        Dim xml = "<NewsML><NewsItem><Identification><NewsIdentifier><ProviderId>reuters.com</ProviderId></NewsIdentifier></Identification>" &
                  "<NewsManagement><FirstCreated>20240305T143000</FirstCreated></NewsManagement></NewsItem></NewsML>"
        Dim items As New NewsMLItemCollection
        items.AddFromString(xml, "story.xml")

        Dim item = Assert.Single(items)
        Assert.Equal("Untitled Story", item.Title)
        Assert.Equal("reuters.com", item.Author)
        Assert.Equal("20240305T143000", item.XmlDate)
    End Sub

    Private Const G2Story As String =
"<newsMessage xmlns=""http://iptc.org/std/nar/2006-10-01/"">
  <itemSet>
    <newsItem guid=""urn:g2:1"" standard=""NewsML-G2"">
      <itemMeta>
        <itemClass qcode=""ninat:text"" />
        <pubStatus qcode=""stat:usable"" />
        <versionCreated>2024-06-01T08:00:00Z</versionCreated>
        <title>Council vote</title>
      </itemMeta>
      <contentMeta>
        <urgency>2</urgency>
        <subject qcode=""cat:Politics"" />
        <creator><name>Desk</name></creator>
      </contentMeta>
      <contentSet>
        <inlineData contenttype=""text/plain"">The council voted.</inlineData>
        <remoteContent href=""Audio/Vote.MP3"" contenttype=""audio/mpeg"" />
      </contentSet>
    </newsItem>
  </itemSet>
</newsMessage>"

    <Fact>
    Public Sub NewsMLG2ItemIsRead()
        Dim items As New NewsMLItemCollection
        Assert.True(items.AddFromString(G2Story, "g2.xml"))

        Dim item = Assert.Single(items)
        Assert.Equal("Council vote", item.Title)
        Assert.Equal("Desk", item.Author)
        Assert.Equal("urn:g2:1", item.ExternalReference)
        Assert.Equal(2, item.Priority)
        Assert.Equal("Politics", item.Category)
        Assert.Equal(New Date(2024, 6, 1, 8, 0, 0, DateTimeKind.Utc), item.CreateDateUtc)
        Assert.Equal("The council voted.", item.Body)
        Assert.Equal("Audio/Vote.MP3", Assert.Single(item.AudioFiles).RemoteLocation)
    End Sub

    <Fact>
    Public Sub CancelledG2ItemIsSkipped()
        Dim items As New NewsMLItemCollection
        items.AddFromString(G2Story.Replace("stat:usable", "stat:canceled"), "g2.xml")
        Assert.Empty(items)
    End Sub

    <Fact>
    Public Sub SkippedG2ItemsLeaveTheOtherItemsOfTheMessage()
        Dim item = G2Story.Substring(G2Story.IndexOf("<newsItem"), G2Story.IndexOf("</itemSet>") - G2Story.IndexOf("<newsItem"))
        Dim xml = G2Story.Replace("</itemSet>",
                                  item.Replace("stat:usable", "stat:canceled").Replace("Council vote", "Cancelled") &
                                  item.Replace("ninat:text", "ninat:picture").Replace("Council vote", "Picture") &
                                  item.Replace("Council vote", "Second vote") & "</itemSet>")
        Dim items As New NewsMLItemCollection
        items.AddFromString(xml, "g2.xml")

        Assert.Equal({"Council vote", "Second vote"}, items.Select(Function(i) i.Title))
    End Sub

    <Fact>
    Public Sub G2ItemOfAnotherStandardIsRefused()
        Dim items As New NewsMLItemCollection
        Assert.Throws(Of FormatException)(Function() items.AddFromString(G2Story.Replace("NewsML-G2", "NITF"), "g2.xml"))
    End Sub

    <Fact>
    Public Sub DocumentThatIsNotNewsMLAddsNothing()
        Dim items As New NewsMLItemCollection
        Assert.False(items.AddFromString("<rss><channel /></rss>", "feed.xml"))
        Assert.Empty(items)
    End Sub

    <Fact>
    Public Sub CustomSectionCarriesEveryStoryField()
        Dim custom = "<prinoVikCustom><guid>6f1c0e0e-3f7a-4a55-9d3a-2b8f0c1d2e3f</guid><priority>3</priority><outCue>back to you</outCue>" &
                     "<externalReference>P3-77</externalReference><startDate>2024-06-01T09:00:00</startDate>" &
                     "<endDate>2024-06-02T09:00:00</endDate><killDate>2024-06-03T09:00:00</killDate></prinoVikCustom>"
        Dim items As New NewsMLItemCollection
        items.AddFromString(G2Story.Replace("</newsItem>", custom & "</newsItem>"), "g2.xml")

        Dim item = Assert.Single(items)
        Assert.True(item.HasPSquaredCustomFields)
        Assert.Equal("6f1c0e0e-3f7a-4a55-9d3a-2b8f0c1d2e3f", item.Guid)
        Assert.Equal(3, item.Priority)
        Assert.Equal("back to you", item.OutWords)
        Assert.Equal("P3-77", item.ExternalReference)
        Assert.Equal(New Date(2024, 6, 3, 9, 0, 0), item.DeleteDateUtc.Value)
    End Sub

    <Fact>
    Public Sub EachG2ItemTakesItsOwnCustomSection()
        Dim item = G2Story.Substring(G2Story.IndexOf("<newsItem"), G2Story.IndexOf("</itemSet>") - G2Story.IndexOf("<newsItem"))
        Dim xml = G2Story.Replace("</newsItem>", "<prinoVikCustom><priority>3</priority></prinoVikCustom></newsItem>").
            Replace("</itemSet>", item.Replace("</newsItem>", "<prinoVikCustom><priority>4</priority></prinoVikCustom></newsItem>") & "</itemSet>")
        Dim items As New NewsMLItemCollection
        items.AddFromString(xml, "g2.xml")

        Assert.Equal({3, 4}, items.Select(Function(i) i.Priority))
    End Sub

    <Fact>
    Public Sub CompactXmlDateWithZoneIsConvertedToUtc()
        Dim items As New NewsMLItemCollection
        ' The compact form the AAP writes: 05/03/2024 14:30:00 at UTC+10.
        Dim result = items.GetDateUtcFromXmlDate("20240305T143000+1000")
        Assert.Equal(New Date(2024, 3, 5, 4, 30, 0), result)
    End Sub

End Class
