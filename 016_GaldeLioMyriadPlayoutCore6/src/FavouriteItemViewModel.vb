Imports System.ComponentModel
Imports System.Runtime.Serialization
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadMediaEngineCore6

''' <summary>
''' One key of a favourites set (or a quick play assignment): its 1-based index, the set type, the
''' media item assigned to it, and the player it was last cued into. With AttachToMediaItemEvents,
''' changes of the item are passed on as changes of this view model.
''' </summary>
<DataContract(Name:="favouriteItem")>
Public Class FavouriteItemViewModel
    Inherits MediaItemViewModel

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(favouriteIndex As Integer, setType As DbCoreShared.FavouritesTypeEnum)
        MyBase.New()
        Me.FavouriteIndex = favouriteIndex
        Me.SetType = setType
    End Sub

    Public Sub New(favouriteIndex As Integer, setType As DbCoreShared.FavouritesTypeEnum, mediaItem As MediaItem)
        Me.New(favouriteIndex, setType)
        Me.MediaItem = mediaItem
    End Sub

    <DataMember(Name:="favouriteIndex")>
    Public Property FavouriteIndex As Integer

    <DataMember(Name:="setType")>
    Public Property SetType As DbCoreShared.FavouritesTypeEnum

    Private _AttachedItem As MediaItem
    Private _AttachToMediaItemEvents As Boolean = True
    Public Property AttachToMediaItemEvents As Boolean
        Get
            Return _AttachToMediaItemEvents
        End Get
        Set(value As Boolean)
            If _AttachToMediaItemEvents <> value Then
                _AttachToMediaItemEvents = value
                AttachItem()
            End If
        End Set
    End Property

    Private Sub AttachItem()
        Dim wanted = If(_AttachToMediaItemEvents, MediaItem, Nothing)
        If _AttachedItem Is wanted Then Exit Sub
        If _AttachedItem IsNot Nothing Then RemoveHandler _AttachedItem.PropertyChanged, AddressOf AttachedItem_PropertyChanged
        _AttachedItem = wanted
        If _AttachedItem IsNot Nothing Then AddHandler _AttachedItem.PropertyChanged, AddressOf AttachedItem_PropertyChanged
    End Sub

    Private Sub AttachedItem_PropertyChanged(sender As Object, e As PropertyChangedEventArgs)
        NotifyPropertyChanged(e.PropertyName)
    End Sub

    Private Sub Me_PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Handles Me.PropertyChanged
        If e.PropertyName = NameOf(MediaItem) Then AttachItem()
    End Sub

    Private _MediaPlayer As MediaPlayerBase
    ''' <summary>
    ''' The player the item was last cued into, so the key can show its progress.
    ''' </summary>
    Public Property MediaPlayer As MediaPlayerBase
        Get
            Return _MediaPlayer
        End Get
        Set(value As MediaPlayerBase)
            If _MediaPlayer IsNot value Then
                _MediaPlayer = value
                NotifyPropertyChanged(NameOf(MediaPlayer))
            End If
        End Set
    End Property

    Private _UseItemTypeColors As Boolean
    Public Property UseItemTypeColors As Boolean
        Get
            Return _UseItemTypeColors
        End Get
        Set(value As Boolean)
            If _UseItemTypeColors <> value Then
                _UseItemTypeColors = value
                NotifyPropertyChanged(NameOf(UseItemTypeColors))
            End If
        End Set
    End Property

    Private _UseCategoryColors As Boolean
    Public Property UseCategoryColors As Boolean
        Get
            Return _UseCategoryColors
        End Get
        Set(value As Boolean)
            If _UseCategoryColors <> value Then
                _UseCategoryColors = value
                NotifyPropertyChanged(NameOf(UseCategoryColors))
            End If
        End Set
    End Property

End Class
