Imports System.ComponentModel

Namespace MyriadNewsDatabaseCore6.Capture

''' <summary>
''' One Twitter account or RSS feed of a news source, as a row of the TwitterRssFeeds table: where
''' its stories come from, the category and priority they get, and how far it has been read.
''' </summary>
Public Class TwitterRssInfo
    Implements INotifyPropertyChanged

    ''' <summary>
    ''' Stored in the FeedType column.
    ''' </summary>
    Public Enum FeedTypeEnum As Integer
        Twitter = 0
        Rss = 1
    End Enum

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Every change marks the feed as edited, so WriteTwitterRssFeedsAsync saves it.
    ''' </summary>
    Private Sub NotifyEditedPropertyChanged(propName As String)
        IsEdited = True
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

    ''' <summary>
    ''' 0 until the feed is first written to the database.
    ''' </summary>
    Public Property Reference As Integer

    Public Property IsEdited As Boolean

    Private _SourceUri As String
    ''' <summary>
    ''' The feed's address, or the Twitter account's screen name.
    ''' </summary>
    Public Property SourceUri As String
        Get
            Return _SourceUri
        End Get
        Set(value As String)
            If _SourceUri <> value Then
                _SourceUri = value
                NotifyEditedPropertyChanged(NameOf(SourceUri))
            End If
        End Set
    End Property

    Private _CaptureImages As Boolean
    Public Property CaptureImages As Boolean
        Get
            Return _CaptureImages
        End Get
        Set(value As Boolean)
            If _CaptureImages <> value Then
                _CaptureImages = value
                NotifyEditedPropertyChanged(NameOf(CaptureImages))
            End If
        End Set
    End Property

    Private _Category As Integer
    ''' <summary>
    ''' The reference of the story category its stories get.
    ''' </summary>
    Public Property Category As Integer
        Get
            Return _Category
        End Get
        Set(value As Integer)
            If _Category <> value Then
                _Category = value
                NotifyEditedPropertyChanged(NameOf(Category))
            End If
        End Set
    End Property

    Private _Priority As Integer
    Public Property Priority As Integer
        Get
            Return _Priority
        End Get
        Set(value As Integer)
            If _Priority <> value Then
                _Priority = value
                NotifyEditedPropertyChanged(NameOf(Priority))
            End If
        End Set
    End Property

    ''' <summary>
    ''' The last item read from the feed; newer items are captured after it.
    ''' </summary>
    Public Property LastValue As String
    Public Property LastRetrievalDateUtc As Date?

End Class

End Namespace
