Imports System.ComponentModel
Imports System.Runtime.Serialization
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadMediaEngineCore6

''' <summary>
''' A media item as the library lists show it: the item, whether it is selected, and the station's
''' attributes and item type details for it (filled by DbCoreShared.SetMediaItemViewModelFromDatabase).
''' With attachEventHandlers, changes of the item are passed on as changes of this view model.
''' </summary>
<DataContract>
Public Class MediaItemViewModel
    Implements INotifyPropertyChanged

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
    Protected Friend Sub NotifyPropertyChanged(propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

    ''' <summary>
    ''' NoContent: the item holds no audio.
    ''' </summary>
    Public Enum ContentStatusEnum
        NoContent = 0
        HasContent = 1
    End Enum

    Private ReadOnly _AttachEventHandlers As Boolean

    Public Sub New()
    End Sub

    Public Sub New(mediaItem As MediaItem, attachEventHandlers As Boolean)
        _AttachEventHandlers = attachEventHandlers
        Me.MediaItem = mediaItem
    End Sub

    Private _MediaItem As MediaItem
    <DataMember>
    Public Property MediaItem As MediaItem
        Get
            Return _MediaItem
        End Get
        Set(value As MediaItem)
            If _MediaItem Is value Then Return
            If _AttachEventHandlers AndAlso _MediaItem IsNot Nothing Then RemoveHandler _MediaItem.PropertyChanged, AddressOf MediaItem_PropertyChanged
            _MediaItem = value
            If _AttachEventHandlers AndAlso _MediaItem IsNot Nothing Then AddHandler _MediaItem.PropertyChanged, AddressOf MediaItem_PropertyChanged
            NotifyPropertyChanged(NameOf(MediaItem))
            NotifyPropertyChanged(String.Empty)
        End Set
    End Property

    ''' <summary>
    ''' A view model of a deep copy of the media item, attached to it as this one is.
    ''' </summary>
    Public Function DeepCopy() As MediaItemViewModel
        Return New MediaItemViewModel(_MediaItem?.DeepCopy, _AttachEventHandlers)
    End Function

    Private Sub MediaItem_PropertyChanged(sender As Object, e As PropertyChangedEventArgs)
        NotifyPropertyChanged(e.PropertyName)
    End Sub

    Public ReadOnly Property MediaId As Integer
        Get
            Return If(_MediaItem?.MediaId, 0)
        End Get
    End Property

    Private _IsSelected As Boolean
    Public Property IsSelected As Boolean
        Get
            Return _IsSelected
        End Get
        Set(value As Boolean)
            If _IsSelected = value Then Return
            _IsSelected = value
            NotifyPropertyChanged(NameOf(IsSelected))
        End Set
    End Property

    ' Whether the item's view colours it by its item type and by its category, as a log item's does.
    Private _UseItemTypeColors As Boolean = True
    Public Property UseItemTypeColors As Boolean
        Get
            Return _UseItemTypeColors
        End Get
        Set(value As Boolean)
            If _UseItemTypeColors = value Then Return
            _UseItemTypeColors = value
            NotifyPropertyChanged(NameOf(UseItemTypeColors))
        End Set
    End Property

    Private _UseCategoryColors As Boolean
    Public Property UseCategoryColors As Boolean
        Get
            Return _UseCategoryColors
        End Get
        Set(value As Boolean)
            If _UseCategoryColors = value Then Return
            _UseCategoryColors = value
            NotifyPropertyChanged(NameOf(UseCategoryColors))
        End Set
    End Property

    <DataMember> Public Property StationId As Integer
    <DataMember> Public Property AttributesStationId As Integer
    Public Property ItemTypeInfo As MyriadItemTypeDetailsClass
    Public Property RecentPlayWarningThreshold As TimeSpan?

    Private _CategoryAttribute As StationAttribute
    Public Property CategoryAttribute As StationAttribute
        Get
            Return _CategoryAttribute
        End Get
        Set(value As StationAttribute)
            _CategoryAttribute = value
            NotifyPropertyChanged(NameOf(CategoryAttribute))
            NotifyPropertyChanged(NameOf(FirstCategoryAttributeName))
        End Set
    End Property

    Private _SecondCategoryAttribute As StationAttribute
    Public Property SecondCategoryAttribute As StationAttribute
        Get
            Return _SecondCategoryAttribute
        End Get
        Set(value As StationAttribute)
            _SecondCategoryAttribute = value
            NotifyPropertyChanged(NameOf(SecondCategoryAttribute))
            NotifyPropertyChanged(NameOf(SecondCategoryAttributeName))
        End Set
    End Property

    Public Property TypeAttribute As StationAttribute
    Public Property GenderAttribute As StationAttribute
    Public Property EraAttribute As StationAttribute
    Public Property TagAttributes As List(Of StationAttribute)
    Public Property EnergyAttribute As StationAttribute
    Public Property TempoAttribute As StationAttribute
    Public Property TextureAttribute As StationAttribute
    Public Property MoodAttribute As StationAttribute
    Public Property BurnoutAttribute As StationAttribute
    Public Property CharacteristicPercentages As ItemCharacteristicPercentages

    <DataMember>
    Public ReadOnly Property FirstCategoryAttributeName As String
        Get
            Return _CategoryAttribute?.Description
        End Get
    End Property

    <DataMember>
    Public ReadOnly Property SecondCategoryAttributeName As String
        Get
            Return _SecondCategoryAttribute?.Description
        End Get
    End Property

    ''' <summary>
    ''' The descriptions of the item's other attributes, as the media report lists them.
    ''' </summary>
    Public ReadOnly Property FirstTypeAttributeName As String
        Get
            Return TypeAttribute?.Description
        End Get
    End Property
    Public ReadOnly Property FirstGenderAttributeName As String
        Get
            Return GenderAttribute?.Description
        End Get
    End Property
    Public ReadOnly Property FirstEraAttributeName As String
        Get
            Return EraAttribute?.Description
        End Get
    End Property

    ''' <summary>
    ''' Whether the item has an attribute of each type, as the library's search results tree asks.
    ''' </summary>
    Public ReadOnly Property HasCategoryAttribute As Boolean
        Get
            Return _CategoryAttribute IsNot Nothing
        End Get
    End Property
    Public ReadOnly Property HasTypeAttribute As Boolean
        Get
            Return TypeAttribute IsNot Nothing
        End Get
    End Property
    Public ReadOnly Property HasGenderAttribute As Boolean
        Get
            Return GenderAttribute IsNot Nothing
        End Get
    End Property
    Public ReadOnly Property HasEraAttribute As Boolean
        Get
            Return EraAttribute IsNot Nothing
        End Get
    End Property
    Public ReadOnly Property HasTagAttributes As Boolean
        Get
            Return TagAttributes IsNot Nothing AndAlso TagAttributes.Count > 0
        End Get
    End Property
    Public ReadOnly Property HasEnergyAttribute As Boolean
        Get
            Return EnergyAttribute IsNot Nothing
        End Get
    End Property
    Public ReadOnly Property HasTempoAttribute As Boolean
        Get
            Return TempoAttribute IsNot Nothing
        End Get
    End Property
    Public ReadOnly Property HasTextureAttribute As Boolean
        Get
            Return TextureAttribute IsNot Nothing
        End Get
    End Property
    Public ReadOnly Property HasMoodAttribute As Boolean
        Get
            Return MoodAttribute IsNot Nothing
        End Get
    End Property
    Public ReadOnly Property HasBurnoutAttribute As Boolean
        Get
            Return BurnoutAttribute IsNot Nothing
        End Get
    End Property

    Public ReadOnly Property ItemTitle As String
        Get
            Return _MediaItem?.ItemTitle
        End Get
    End Property

    Public ReadOnly Property ItemSubTitle As String
        Get
            Return _MediaItem?.ItemSubTitle
        End Get
    End Property

    Public ReadOnly Property ItemDescription As String
        Get
            Return _MediaItem?.ItemDescription
        End Get
    End Property

    Public ReadOnly Property AlbumTitle As String
        Get
            Return _MediaItem?.AlbumTitle
        End Get
    End Property

    Public ReadOnly Property ExternalReference As String
        Get
            Return _MediaItem?.ExternalReference
        End Get
    End Property

    Public ReadOnly Property ItemType As MediaItemTypes
        Get
            Return If(_MediaItem Is Nothing, CType(0, MediaItemTypes), _MediaItem.ItemType)
        End Get
    End Property

    ''' <summary>
    ''' The item's media file, for exporting it.
    ''' </summary>
    Public ReadOnly Property MediaFile As MediaItemFile
        Get
            Return If(_MediaItem Is Nothing, Nothing, New MediaItemFile(_MediaItem))
        End Get
    End Property

    ''' <summary>
    ''' A media item's audio file as the database's media store holds it.
    ''' </summary>
    Public Class MediaItemFile
        Private ReadOnly _Item As MediaItem
        Public Sub New(item As MediaItem)
            _Item = item
        End Sub
        ''' <summary>
        ''' Copies the file to exportFilename, or converts it when audioFormat is given.
        ''' </summary>
        Public Function ExportToFile(exportFilename As String, audioFormat As Multimedia6.AudioFormat, myriadDatabase As MyriadDatabase, progress As Common6.ProgressClass) As Boolean
            Return myriadDatabase.Media.ExportMediaFile(_Item.MediaId, exportFilename, New MyriadMedia.ExportFileParams With {.Item = _Item, .AudioFormat = audioFormat, .Progress = progress})
        End Function
    End Class

    Public ReadOnly Property ContentType As MediaContentTypesEnum
        Get
            Return If(_MediaItem Is Nothing, CType(0, MediaContentTypesEnum), _MediaItem.ContentType)
        End Get
    End Property

    Public ReadOnly Property Ending As MediaEndingEnum
        Get
            Return If(_MediaItem Is Nothing, CType(0, MediaEndingEnum), _MediaItem.Ending)
        End Get
    End Property

    Public ReadOnly Property Extro As TimeSpan
        Get
            Return If(_MediaItem?.Extro Is Nothing, TimeSpan.Zero, _MediaItem.Extro.Start)
        End Get
    End Property

    Public ReadOnly Property TotalLength As TimeSpan
        Get
            Return If(_MediaItem Is Nothing, TimeSpan.Zero, _MediaItem.TotalLength)
        End Get
    End Property

    Public ReadOnly Property IntroEnd As TimeSpan
        Get
            Return If(_MediaItem?.Intro Is Nothing, TimeSpan.Zero, _MediaItem.Intro.End)
        End Get
    End Property

    Public ReadOnly Property HasHook As Boolean
        Get
            Return _MediaItem?.Hook IsNot Nothing AndAlso _MediaItem.Hook.Length > TimeSpan.Zero
        End Get
    End Property

    Public ReadOnly Property FirstReleaseYearString As String
        Get
            Return If(_MediaItem?.FirstReleaseYear > 0, _MediaItem.FirstReleaseYear.Value.ToString, "")
        End Get
    End Property

    Public ReadOnly Property HasPlayableContent As Boolean
        Get
            Return _MediaItem IsNot Nothing AndAlso _MediaItem.HasPlayableContent
        End Get
    End Property

    Public ReadOnly Property ContentStatus As ContentStatusEnum
        Get
            Return If(HasPlayableContent, ContentStatusEnum.HasContent, ContentStatusEnum.NoContent)
        End Get
    End Property

    ''' <summary>
    ''' Set when the read found audio of this media id that no library item owns.
    ''' </summary>
    Private _HasOrphanedMedia As Boolean
    Public Property HasOrphanedMedia As Boolean
        Get
            Return _HasOrphanedMedia
        End Get
        Set(value As Boolean)
            If _HasOrphanedMedia = value Then Return
            _HasOrphanedMedia = value
            NotifyPropertyChanged(NameOf(HasOrphanedMedia))
        End Set
    End Property
End Class
