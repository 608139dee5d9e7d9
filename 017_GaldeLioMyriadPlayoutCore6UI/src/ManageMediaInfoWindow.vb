Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Threading
Imports System.Windows
Imports GaldeLio.Common6.Metrics
Imports GaldeLio.Multimedia6.UI
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadPlayoutCore6.Localisation
Imports Telerik.Windows.Controls

Partial Public Class ManageMediaInfoWindow
    Inherits Window
    Implements INotifyPropertyChanged, IDisposable, IViewTileEditable, System.Windows.Markup.IComponentConnector

#Region "INotifyPropertyChanged"

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    Protected Friend Sub NotifyPropertyChanged(propName As String)
        ' The name is passed on exactly as given, and callers use string literals. Renaming a
        ' property means updating its literal too, or bindings stop refreshing. RaiseEvent
        ' with no subscribers does nothing.
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

#End Region

#Region "Delegate Commands"

#End Region

#Region "Properties"

    Public ReadOnly Property MetricsWatcher As ViewWatcher Implements IViewTileEditable.MetricsWatcher

    Public ReadOnly Property TileTitle As String Implements IViewTile.TileTitle

    Public ReadOnly Property HasRibbon As Boolean Implements IViewTile.HasRibbon

    Public Property IsRibbonMinimised As Boolean Implements IViewTile.IsRibbonMinimised

    Public Property SharedSettings As SharedSettings Implements IViewTile.SharedSettings

    Public Property CurrentUser As MyriadUser Implements IViewTile.CurrentUser

    Public Function SetXml(x As XElement, layoutBasePath As String) As Boolean Implements IViewTile.SetXml
        ' Always reports success and ignores both the element and the base path. This tile
        ' restores nothing from a saved layout.
        Return True
    End Function

    Public Function GetXml() As XElement Implements IViewTile.GetXml
        ' Returning Nothing means this tile adds no state when the layout is saved, which
        ' matches SetXml reading none.
        Return Nothing
    End Function

    Public Sub StartTile() Implements IViewTile.StartTile
    End Sub

    ''' <summary>
    ''' Restart viewing. There was a change in selected media item, layout,
    ''' language or other properties
    ''' </summary>
    Public Sub RestartTile() Implements IViewTile.RestartTile
    End Sub

    ''' <summary>
    ''' Change view from active to idle.
    ''' A view typically becomes idle if it's not visible or when it's on a background tab.
    ''' At this moment data display can be suspended for performance
    ''' gains. 
    ''' </summary>
    Public Sub StopTile(unloading As Boolean) Implements IViewTile.StopTile
    End Sub

    Public Sub ProcessUserLoggingOut() Implements IViewTile.ProcessUserLoggingOut
    End Sub

    ''' <summary>
    ''' A tile can lock to a particular station. In this case only the defined 
    ''' station can be selected and edited. The values insert the station Id.
    ''' The values -1 for no lock,  -2 for lock to the same station as the application window,
    ''' -3 for lock to the station of the module/folder. 
    ''' </summary>
    Public Property LockToStationId As Integer Implements IViewTile.LockToStationId

    Public Property StationId As Integer Implements IViewTile.StationId
        Get
            Return _StationId
        End Get
        Set(value As Integer)
            ' Notifies only on a real change, so assigning the same station again does not
            ' wake listeners.
            If Not _StationId.Equals(value) Then
                _StationId = value
                NotifyPropertyChanged("StationId")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Starts at 0, so assigning 0 before any other value raises no change notification.
    ''' </summary>
    Private _StationId As Integer

    Public Property AttributesStationId As Integer Implements IViewTile.AttributesStationId

    Public Property MyriadDatabase As MyriadDatabase Implements IViewTile.MyriadDatabase
        Get
            Return _MyriadDatabase
        End Get
        Set(value As MyriadDatabase)
            ' The null check stops Equals from being called on an empty field. While the field
            ' is Nothing, every assignment raises MyriadDatabase, even when the new value is
            ' also Nothing. After that, only a value that Equals rejects replaces the field
            ' and notifies.
            If _MyriadDatabase Is Nothing OrElse Not _MyriadDatabase.Equals(value) Then
                _MyriadDatabase = value
                NotifyPropertyChanged("MyriadDatabase")
            End If
        End Set
    End Property
    Private _MyriadDatabase As MyriadDatabase

    Public Property AppCallback As IAppCallback Implements IViewTile.AppCallback

#End Region

#Region "IViewTileEditable"

    Public Event EditItem As IViewTileEditable.EditItemEventHandler Implements IViewTileEditable.EditItem
    Public Event RecordItem As IViewTileEditable.RecordItemEventHandler Implements IViewTileEditable.RecordItem
    Public Event PublishItem As IViewTileEditable.PublishItemEventHandler Implements IViewTileEditable.PublishItem
    Public Event ImportFiles As IViewTileEditable.ImportFilesEventHandler Implements IViewTileEditable.ImportFiles

    Public Property IsBusy As Boolean Implements IViewTileEditable.IsBusy
        Get
            Return _IsBusy
        End Get
        Set(value As Boolean)
            ' The same value is ignored, so repeated busy marks from overlapping operations
            ' raise one notification, not several.
            If Not _IsBusy.Equals(value) Then
                _IsBusy = value
                NotifyPropertyChanged("IsBusy")
                ' Command availability is recomputed only when the busy flag actually flips,
                ' and only after bindings have been told. Assigning the same value again costs
                ' nothing.
                HelperWpf.RaiseAllDelegateCommandCanExecutes(Me)
            End If
        End Set
    End Property
    ''' <summary>
    ''' Starts False, so setting IsBusy to False at startup neither notifies nor refreshes
    ''' command availability.
    ''' </summary>
    Private _IsBusy As Boolean

    ''' <summary>
    ''' Determines whether deleted items are visible in the tile.
    ''' </summary>
    Public Property ShowDeletedItems As Boolean Implements IViewTileEditable.ShowDeletedItems
        Get
            Return _ShowDeletedItems
        End Get
        Set(value As Boolean)
            If Not _ShowDeletedItems.Equals(value) Then
                _ShowDeletedItems = value
                NotifyPropertyChanged("ShowDeletedItems")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Starts False, so hiding deleted items before any other change raises no notification.
    ''' </summary>
    Private _ShowDeletedItems As Boolean

#End Region

#Region "RefreshResultsCommand"

    Private _RefreshResultsCommand As Prism.Commands.DelegateCommand

#End Region

#Region "ViewType"

    Private _ShowArtistGroups As Boolean
    Private _ViewType As ViewTypeEnum

#End Region

#Region "Media Info Type"

#Region "Artists"

    Private _AllArtists As List(Of ArtistInfo)
    ''' <summary>
    ''' Unlike the full List above, this ObservableCollection raises collection-change events.
    ''' Only changes made here reach bound views; editing the List alone does not.
    ''' </summary>
    Private _VisibleArtists As ObservableCollection(Of ArtistInfo)
    Private _ArtistViewType As ArtistViewTypeEnum
    ''' <summary>
    ''' ReadOnly lets this be assigned only during construction, so every waiter and signaller
    ''' always shares the same event instance.
    ''' </summary>
    Private ReadOnly _VisibleArtistsAvailable As ManualResetEventSlim
    Private _SelectedArtist As ArtistInfo
    Private _SelectedArtistArtistGroups As ObservableCollection(Of ArtistGroupInfo)
    Private _SelectedArtistSelectedArtistGroup As ArtistGroupInfo
    Private _RemoveSelectedArtistFromArtistGroupCommand As Prism.Commands.DelegateCommand(Of ArtistGroupInfo)
    Private _SelectedArtistArtistGroupsDoubleClickCommand As Prism.Commands.DelegateCommand(Of Object)
    Private _ArtistExternalInfoSaveNeeded As Boolean
    Private _ArtistWikipedia As String
    Private _ArtistBlueskyHandle As String
    Private _ArtistInstagram As String
    Private _ArtistTwitter As String
    ''' <summary>
    ''' Prism's generic DelegateCommand takes only reference types or Nullable value types, so
    ''' the enum parameter is nullable. A button bound without a CommandParameter passes
    ''' Nothing.
    ''' </summary>
    Private _OpenArtistWebsiteCommand As Prism.Commands.DelegateCommand(Of ArtistExternalInfo.ExternalInfoTypesEnum?)
    Private _SaveArtistExternalInfoCommand As Prism.Commands.DelegateCommand
    Private _ReadArtistsItemsCts As CancellationTokenSource
    Private _ReadArtistInfoCts As CancellationTokenSource
    Private _SelectedArtists As List(Of ArtistInfo)
    Private _SelectedArtistMediaItems As MediaItems
    Private _SelectedArtistSelectedMediaItem As MediaItem
    Private _EditSelectedMediaItemCommand As Prism.Commands.DelegateCommand(Of MediaItem)
    Private _HandleSearchResultsDoubleClickCommand As Prism.Commands.DelegateCommand(Of Object)
    Private _RenameArtistCommand As Prism.Commands.DelegateCommand
    Private _AddArtistCommand As Prism.Commands.DelegateCommand
    Private _DeleteArtistsCommand As Prism.Commands.DelegateCommand
    Private _DeleteUnusedArtistsCommand As Prism.Commands.DelegateCommand
    Private _MergeArtistsCommand As Prism.Commands.DelegateCommand
    Private _TitleCaseArtistsCommand As Prism.Commands.DelegateCommand
    Private _RunArtistHistoryReportCommand As Prism.Commands.DelegateCommand

#End Region

#Region "ArtistGroups"

    Private _ArtistGroups As ObservableCollection(Of ArtistGroupInfo)
    Private _AddArtistGroupCommand As Prism.Commands.DelegateCommand
    Private _DeleteArtistGroupCommand As Prism.Commands.DelegateCommand(Of ArtistGroupInfo)
    Private _RestoreArtistGroupCommand As Prism.Commands.DelegateCommand(Of ArtistGroupInfo)
    Private _RenameArtistGroupCommand As Prism.Commands.DelegateCommand
    Private _SelectedArtistGroup As ArtistGroupInfo
    Private _SelectedArtistGroupArtist As ArtistInfo
    Private _SelectedArtistGroupsArtistDoubleClickCommand As Prism.Commands.DelegateCommand(Of Object)
    Private _RemoveArtistFromGroupCommand As Prism.Commands.DelegateCommand(Of ArtistInfo)
    Private _ImportArtistGroupsCommand As Prism.Commands.DelegateCommand
    Private _ExportSelectedArtistGroupsCommand As Prism.Commands.DelegateCommand
    Private _DownloadArtistGroupsCommand As Prism.Commands.DelegateCommand

#End Region

#Region "ItemTitles"

    Private _AllItemTitles As List(Of ItemTitleInfo)
    ''' <summary>
    ''' Same split as for artists: the full List raises no change events, and only this
    ''' observable subset updates bound views.
    ''' </summary>
    Private _VisibleItemTitles As ObservableCollection(Of ItemTitleInfo)
    Private _ItemTitleViewType As MyriadMedia.MediaFieldInUseEnum
    Private _SelectedItemTitle As ItemTitleInfo
    Private _ReadItemTitlesItemsCts As CancellationTokenSource
    Private _SelectedItemTitles As List(Of ItemTitleInfo)
    Private _SelectedItemTitleMediaItems As MediaItems
    Private _SelectedItemTitleSelectedMediaItem As MediaItem
    Private _EditSelectedTitleMediaItemCommand As Prism.Commands.DelegateCommand(Of MediaItem)
    Private _RenameItemTitleCommand As Prism.Commands.DelegateCommand
    Private _AddItemTitleCommand As Prism.Commands.DelegateCommand
    Private _DeleteItemTitlesCommand As Prism.Commands.DelegateCommand
    Private _DeleteUnusedItemTitlesCommand As Prism.Commands.DelegateCommand
    Private _MergeItemTitlesCommand As Prism.Commands.DelegateCommand
    Private _TitleCaseItemTitlesCommand As Prism.Commands.DelegateCommand

#End Region

    Private _ImportArtistGroupsFromSelectorCommand As Prism.Commands.DelegateCommand
    Private _ImportArtistGroupsFromAutoTrackCommand As Prism.Commands.DelegateCommand

#End Region

#Region "IDisposable"

    Private disposedValue As Boolean

#End Region

End Class
