Imports System.Threading
Imports CodeHollow.FeedReader
Imports GaldeLio.MyriadNewsDatabaseCore6.Capture

Namespace MyriadNewsDatabaseCore6.Sources

''' <summary>
''' Stories from RSS (and Atom) feeds: each item of each feed of the source is one story, with the
''' category and priority its feed gives. The feeds are rows of the TwitterRssFeeds table, read by
''' the news database with the source.
''' </summary>
Public Class TextSourceRss
    Inherits NewsSourceTextBase

    Public Property RssFeeds As New List(Of TwitterRssInfo)

    ''' <summary>
    ''' An item is known by its feed and its id (or its link when it has none). A feed that can't be
    ''' read is logged and the others are still read.
    ''' </summary>
    Friend Overrides Async Function GetNewStoriesAsync(source As NewsSource, cancellationToken As CancellationToken) As Task(Of List(Of NewStoryInfo))
        Me.Source = source
        _cancellationToken = cancellationToken
        Dim stories As New List(Of NewStoryInfo)

        For Each rssFeed In RssFeeds.Where(Function(f) Not String.IsNullOrWhiteSpace(f.SourceUri))
            If cancellationToken.IsCancellationRequested Then Exit For
            Dim feed As Feed
            Try
                feed = Await FeedReader.ReadAsync(rssFeed.SourceUri)
                rssFeed.LastRetrievalDateUtc = Date.UtcNow
            Catch ex As Exception
                source.AddToLog($"Error reading the feed '{rssFeed.SourceUri}': {ex.Message}")
                Continue For
            End Try

            ' Oldest first, so the stories are filed in the order they were published.
            For Each item In feed.Items.OrderBy(Function(i) i.PublishingDate.GetValueOrDefault)
                Dim uniqueReference As String = $"{rssFeed.SourceUri}|{If(String.IsNullOrWhiteSpace(item.Id), item.Link, item.Id)}"
                If source.Configuration.AlreadyProcessedStory(uniqueReference) Then Continue For

                Dim storyResult = source.NewsDatabase.GetNewStory()
                If storyResult?.Result Is Nothing Then Continue For
                Dim story = storyResult.Result
                story.Title = If(item.Title, "").Trim
                story.Body = If(String.IsNullOrWhiteSpace(item.Content), item.Description, item.Content)
                story.HyperLink = item.Link
                story.Category = rssFeed.Category
                story.Priority = rssFeed.Priority
                If item.PublishingDate.HasValue Then story.CreatedDateUtc = item.PublishingDate.Value.ToUniversalTime

                Dim info As New NewStoryInfo With {
                    .Type = NewStoryInfo.NewStoryTypeEnum.StoryObject,
                    .StoryObject = story,
                    .SourceItem = rssFeed.SourceUri,
                    .ExternalReference = If(item.Id, item.Link),
                    .UniqueReference = uniqueReference}

                If rssFeed.CaptureImages Then
                    Dim rss20 = TryCast(item.SpecificItem, Feeds.Rss20FeedItem)
                    If rss20?.Enclosure IsNot Nothing AndAlso If(rss20.Enclosure.MediaType, "").StartsWith("image/", StringComparison.InvariantCultureIgnoreCase) Then
                        info.Attachments.Add(New RemoteAttachment With {.RemoteLocation = rss20.Enclosure.Url, .MimeType = rss20.Enclosure.MediaType})
                    End If
                End If

                stories.Add(info)
            Next
        Next

        Return stories
    End Function

End Class

End Namespace
