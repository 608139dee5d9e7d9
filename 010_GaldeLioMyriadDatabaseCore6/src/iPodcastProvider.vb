Imports System.Threading

''' <summary>
''' Expected order: SetSourceUri, then ReadFeed with a token that can cancel it; Items needs a true
''' return, and Exception holds the cause after a failed load.
''' </summary>
Public Interface IPodcastProvider

    ''' <summary>
    ''' Sets the source Uri for the podcast
    ''' </summary>
    Sub SetSourceUri(uri As String)

    ''' <summary>
    ''' Reads the feed from the source provider
    ''' </summary>
    Function ReadFeed(ct As CancellationToken) As Boolean

    ''' <summary>
    ''' The loaded items form the feed. ReadFeed must have been called, and returned true prior to this.
    ''' </summary>
    ReadOnly Property Items As IEnumerable(Of PodcastItem)

    ReadOnly Property LatestItem As PodcastItem

    ''' <summary>
    ''' A reference to any exception that has taken place, if there were any problems loading the feed.
    ''' </summary>
    ReadOnly Property Exception As Exception

End Interface
