' These types read a podcast feed and report when a newer episode appears. PodcastReader must get
' a provider and a source through Init before ReadFeed will do anything; after that, each ReadFeed
' asks the provider to reload and compares the provider's newest item with the one it kept from
' earlier reads. SyndicationPodcastProvider loads the feed XML and removes Atom links outside
' entries. It then parses the feed and exposes its items newest first as a deferred query, which
' the Items property turns into a cached list. ImporterNewFilesEventArgs carries a set of
' file-information records for an event.
Imports GaldeLio.Common6

Public Class PodcastItem
    Property Title As String
    Property PubDateUtc As DateTime
    Property Link As String
    Property Description As String
    Property UniqueId As String
    ''' <summary>
    ''' This is a deferred query over the feed item's links, so each enumeration projects the
    ''' enclosures again.
    ''' </summary>
    Public AudioItems As IEnumerable(Of PodcastAudioItem)

    Public Class PodcastAudioItem
        Property Link As Uri
        Property Length As Long
        Property Type As String
    End Class
End Class

Public Class PodcastReader
    Private _Provider As IPodcastProvider
    Private _HasNewItem As Boolean
    Private _LatestItem As PodcastItem

    ''' <summary>
    ''' The provider is stored only when both checks pass, so a failed Init keeps whatever provider
    ''' an earlier call had set.
    ''' </summary>
    Public Function Init(provider As IPodcastProvider, sourceUri As String) As BooleanResult
        If provider Is Nothing Then
            Return New BooleanResult() With {
                .FailMessage = My.Resources.DatabaseResources.NoPodcastProviderSuppliedText
            }
        ElseIf String.IsNullOrWhiteSpace(sourceUri) Then
            Return New BooleanResult() With {
                .FailMessage = My.Resources.DatabaseResources.NoPodcastUrlSuppliedText
            }
        Else
            _Provider = provider
            _Provider.SetSourceUri(sourceUri)
            Return BooleanResult.TrueResult()
        End If
    End Function

    Public Function ReadFeed(ct As Threading.CancellationToken) As Boolean
        If _Provider Is Nothing Then Return False

        ' A failed read always clears the new-item flag, but it keeps _LatestItem from earlier
        ' reads.
        Dim success As Boolean = _Provider.ReadFeed(ct)

        If success Then
            Dim latestItem = _Provider.LatestItem
            If latestItem Is Nothing Then
                _HasNewItem = False
            ElseIf _LatestItem Is Nothing Then
                _HasNewItem = True
                _LatestItem = latestItem
            ElseIf latestItem.PubDateUtc > _LatestItem.PubDateUtc Then
                _HasNewItem = True
                _LatestItem = latestItem
            End If
        Else
            _HasNewItem = False
        End If

        Return success
    End Function

    Public Function GetLatestItem() As PodcastItem
        Return _LatestItem
    End Function

    Public Sub GotLatestItem()
        _HasNewItem = False
    End Sub

    Public Function GetAllItems() As List(Of PodcastItem)
        ' DirectCast works because the syndication provider's Items returns its cached List
        ' instance. It yields Nothing when the provider holds no items.
        Return DirectCast(_Provider.Items, List(Of PodcastItem))
    End Function

    Public ReadOnly Property Exception As Exception
        Get
            ' This is Nothing before Init has supplied a provider.
            Return _Provider?.Exception
        End Get
    End Property

    Public ReadOnly Property HasNewItem As Boolean
        Get
            Return _HasNewItem
        End Get
    End Property
End Class

Public Class SyndicationPodcastProvider
    Implements IPodcastProvider

    Private _sourceUri As String
    Private _items As List(Of PodcastItem)
    Private _itemsEnumerable As IEnumerable(Of PodcastItem)
    Private _feed As System.ServiceModel.Syndication.SyndicationFeed
    Private _Exception As Exception

    Public ReadOnly Property Exception As Exception Implements IPodcastProvider.Exception
        Get
            Return _Exception
        End Get
    End Property

    Public ReadOnly Property Items As IEnumerable(Of PodcastItem) Implements IPodcastProvider.Items
        Get
            If _itemsEnumerable Is Nothing Then Return Nothing

            ' The deferred query runs once here and the list is reused until the next read or
            ' failure resets both fields.
            If _items Is Nothing Then
                _items = _itemsEnumerable.ToList
            End If
            Return _items
        End Get
    End Property

    Public ReadOnly Property LatestItem As PodcastItem Implements IPodcastProvider.LatestItem
        Get
            ' The cached list is used when present, so the query is not projected again.
            If _items IsNot Nothing Then Return _items.FirstOrDefault
            Dim itemsEnumerable As IEnumerable(Of PodcastItem) = _itemsEnumerable
            If itemsEnumerable Is Nothing Then Return Nothing
            Return itemsEnumerable.FirstOrDefault
        End Get
    End Property

    Public Sub SetSourceUri(uri As String) Implements IPodcastProvider.SetSourceUri
        _sourceUri = uri
    End Sub

    Public Function ReadFeed(ct As Threading.CancellationToken) As Boolean Implements IPodcastProvider.ReadFeed
        Try
            ReadFeedInternal()
            _Exception = Nothing
        Catch ex As Exception
            ' On any failure all parsed state is dropped, so LatestItem and Items return Nothing
            ' until a later read succeeds.
            _itemsEnumerable = Nothing
            _items = Nothing
            _feed = Nothing
            _Exception = ex
        End Try

        Return _Exception Is Nothing
    End Function

    Private Sub ReadFeedInternal()
        ' These are cleared first so that items from an earlier read never outlive a new load
        ' attempt.
        _items = Nothing
        _itemsEnumerable = Nothing

        Dim doc As XDocument = XDocument.Load(_sourceUri)
        'the SyndicationFeed class can pick the wrong link from the feed metadata
        'stripping the atom links out of the feed makes it fall back to the main link
        Try
            ' This removes Atom link elements at every level of the document except those directly
            ' inside Atom entries.
            Dim root As XNamespace = "http://www.w3.org/2005/Atom"
            ' The links are materialized with ToList before removal, because removing nodes while
            ' Descendants is still enumerating would disturb the iteration.
            Dim linksToRemove = doc.Descendants(root + "link") _
                .Where(Function(l) l.Parent Is Nothing OrElse l.Parent.Name <> root + "entry").ToList
            For Each link In linksToRemove
                link.Remove()
            Next
        Catch ex As Exception
            'oh well
        End Try

        Using reader = doc.CreateReader
            _feed = System.ServiceModel.Syndication.SyndicationFeed.Load(reader)

            ' Sorting by PublishDate descending puts the newest entry first, and LatestItem relies
            ' on that order. A missing title or summary becomes an empty string. The item link is
            ' the first one with no relationship type or with "alternate".
            _itemsEnumerable = _feed.Items _
                .OrderByDescending(Function(item) item.PublishDate) _
                .Select(Function(feedItem) As PodcastItem
                            Dim newItem As New PodcastItem() With {
                                .Title = If(feedItem.Title?.Text, ""),
                                .Description = If(feedItem.Summary?.Text, ""),
                                .PubDateUtc = feedItem.PublishDate.UtcDateTime,
                                .Link = feedItem.Links.FirstOrDefault(Function(l) l.RelationshipType Is Nothing OrElse l.RelationshipType = "alternate")?.Uri?.ToString,
                                .UniqueId = feedItem.Id
                            }
                            ' Only links marked "enclosure" become audio items, keeping their URI,
                            ' length and media type.
                            newItem.AudioItems = feedItem.Links _
                                .Where(Function(l) l.RelationshipType = "enclosure") _
                                .Select(Function(link) As PodcastItem.PodcastAudioItem
                                            Return New PodcastItem.PodcastAudioItem() With {
                                                .Link = link.Uri,
                                                .Length = link.Length,
                                                .Type = link.MediaType
                                            }
                                        End Function)
                            Return newItem
                        End Function)
        End Using
    End Sub
End Class

''' <summary>
''' These event arguments hand listeners the file-information collection given to the constructor.
''' </summary>
Public Class ImporterNewFilesEventArgs
    Inherits System.EventArgs

    Property Files As IEnumerable(Of ImporterGroups.ImporterGroup.FileInformation)

    Sub New(files As IEnumerable(Of ImporterGroups.ImporterGroup.FileInformation))
        MyBase.New()
        Me.Files = files
    End Sub
End Class
