#Region " Imports "

Imports GaldeLio.Common6
Imports GaldeLio.Common6.ExtensionMethods
Imports GaldeLio.Common6.Metrics
Imports GaldeLio.Directory6
Imports GaldeLio.Localisation
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.Stations
Imports GaldeLio.MyriadDatabaseCore6.UI
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadPlayoutCore6.Hardware
Imports Prism.Commands
Imports Telerik.Windows.Controls
Imports Telerik.Windows.Controls.Primitives
Imports Telerik.Windows.Data
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.IO
Imports System.Threading
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports GaldeLio.MyriadPlayoutCore6.UI.MediaLibraryView
Imports GaldeLio.Multimedia6
Imports GaldeLio.AudioMonitorCore6
Imports System.Linq

#End Region

Partial Public Class MediaLibraryView
	Inherits UserControl
	Implements INotifyPropertyChanged, IViewTileEngine, IViewTileSmartInfoSource, IViewTileEditable, IViewRibbon, IViewTileReplication, IViewTileDirectory, IViewTilePlayout, IViewTileQae, IViewTileDatabaseBasic, IViewTileStation, IViewTileHardware, IViewTilePreferences, IViewTileNotification

#Region " Declarations "

	''' <summary>
	''' Bindings match the name passed in PropertyChanged against the property name, so a
	''' misspelt name leaves bound controls stale without any error.
	''' </summary>
	Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

	Private _IsRibbonMinimised As Boolean

	Private _SharedSettings As SharedSettings
	Private _MediaEngine As MediaEngine
	''' <summary>
	''' The same WithEvents rule applies: replacing the pad list moves its handlers to the new
	''' instance.
	''' </summary>
	Private WithEvents _PadMediaList As MediaList
	Public Event DisplaySmartInfo As IViewTileSmartInfoSource.DisplaySmartInfoEventHandler Implements IViewTileSmartInfoSource.DisplaySmartInfo
	Public Event DisplayItemInfo As IViewTileSmartInfoSource.DisplayItemInfoEventHandler Implements IViewTileSmartInfoSource.DisplayItemInfo

	''' <summary>
	''' The same WithEvents rule applies to the favourites model.
	''' </summary>
	Private WithEvents _FavouritesModel As FavouritesModel

	' Hardware

	' Database

	' Directory Database

	Public Event SendEventNotification As IViewTileNotification.SendEventNotificationEventHandler Implements IViewTileNotification.SendEventNotification

	' Preferences
	Private WithEvents _EventSubscriber As EventSubscriber = New EventSubscriber

	' Delete Command

	' Play, Cue and Preview

	' Database Management
	Public Event EditItem As IViewTileEditable.EditItemEventHandler Implements IViewTileEditable.EditItem
	Public Event ImportFiles As IViewTileEditable.ImportFilesEventHandler Implements IViewTileEditable.ImportFiles

	Public Event RecordItem As IViewTileEditable.RecordItemEventHandler Implements IViewTileEditable.RecordItem
	Public Event PublishItem As IViewTileEditable.PublishItemEventHandler Implements IViewTileEditable.PublishItem

	' Replication
	Public Event ReplicateItem As IViewTileReplication.ReplicateItemEventHandler Implements IViewTileReplication.ReplicateItem

	' Edit Command

	' Publish to XML

	' Replicate to remote DB

	' Replicate from remote DB

	' Add to Pad

	' Add to Log

	' Add to Favourites

	' Smart Info

	'Import File

	'Import Wizard


	'Export transport

	' Export audio file

	' Cancel read item information
	Private _ReadItemInformationCts As CancellationTokenSource

	' Double-click

	''' <summary>
	''' Point is a structure, so before the first assignment this is (0,0), which cannot be told
	''' apart from a real position at the origin.
	''' </summary>
	Private _SearchStartDragPoint As Point

	''' <summary>
	''' RaiseEvent on an event with no subscribers does nothing, so raising this needs no null
	''' check.
	''' </summary>
	Public Event MediaItemLeftDoubleClicked As EventHandler(Of MediaItemLeftDoubleClickedArgs)

	Public Event SelectionChanged As EventHandler(Of SelectionChangeEventArgs)

	''' <summary>
	''' The results grid's selection changes are handed on to the view's own listeners.
	''' </summary>
	Private Sub SearchResultsRadGrid_SelectionChanged(sender As Object, e As SelectionChangeEventArgs) Handles SearchResultsRadGrid.SelectionChanged
		RaiseEvent SelectionChanged(Me, e)
	End Sub

	' Warnings
	Private _WarningsIgnoreLogReference As Integer
	''' <summary>
	''' Date is a structure, so until it is assigned this holds Date.MinValue, not Nothing.
	''' </summary>
	Private _WarningsLogDateTimeLocal As Date

	' Item Information
	Private _ItemInformation As MediaItemInfoViewModel

	' Columns
	Private _IsCustomFieldColumnsCreated As Boolean

	' Preset Search
	Private WithEvents _SearchPresetDirectoryWatcher As FileSystemWatcher

	''' <summary>
	''' ObservableCollection raises CollectionChanged on the thread that changes it. WPF
	''' bindings reject such changes from any thread other than the dispatcher's unless
	''' collection synchronisation is enabled.
	''' </summary>
	Private _SearchPresetItems As ObservableCollection(Of MediaLibrarySearchPreset)

#End Region

	' user defined variables

	Private Sub MediaLibraryView_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
		' Bound dates and numbers follow the thread culture rather than en-US.
		Language = System.Windows.Markup.XmlLanguage.GetLanguage(System.Threading.Thread.CurrentThread.CurrentCulture.Name)
	End Sub

	Private Sub MediaLibraryView_MouseDown(sender As Object, e As MouseButtonEventArgs) Handles Me.MouseDown
		Try
			Focus()
		Catch expFocus As Exception
		End Try
	End Sub

	''' <summary>
	''' Enter in the search fields runs the search, when it can run.
	''' </summary>
	Private Sub MediaLibraryView_PreviewKeyDown(sender As Object, e As KeyEventArgs) Handles Me.PreviewKeyDown
		If e.Key = Key.Enter AndAlso _ViewModel?.SearchMediaCommand IsNot Nothing AndAlso _ViewModel.SearchMediaCommand.CanExecute() Then
			_ViewModel.SearchMediaCommand.Execute()
			e.Handled = True
		End If
	End Sub

	''' <summary>
	''' The title and artist boxes ask for suggestions once enough is typed: the names in the
	''' library that contain the text.
	''' </summary>
	Private Async Sub TitleBox_RequestPopulateItems(sender As Object, e As EventArgs) Handles TitleBox.RequestPopulateItems
		If MyriadDatabase Is Nothing Then Return
		TitleBox.ItemsSource = Await MyriadDatabase.Media.ReadAllItemTitleStringsAsync(TitleBox.SearchText)
	End Sub

	Private Async Sub ArtistBox_RequestPopulateItems(sender As Object, e As EventArgs) Handles ArtistBox.RequestPopulateItems
		If MyriadDatabase Is Nothing Then Return
		ArtistBox.ItemsSource = Await MyriadDatabase.Media.ReadAllArtistNamesAsync(ArtistBox.SearchText)
	End Sub

	''' <summary>
	''' The view shows some of the view model's state as its own (CurrentUser, AttributesStationId),
	''' so their changes are passed on under the same names.
	''' </summary>
	Private Sub _ViewModel_PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Handles _ViewModel.PropertyChanged
		NotifyPropertyChanged(e.PropertyName)
	End Sub

	''' <summary>
	''' A newly selected item is offered to the host for its item information.
	''' </summary>
	Private Sub _ViewModel_SelectedMediaItemChangedEvent(sender As MediaLibraryViewModel, selectedItem As MediaItemViewModel) Handles _ViewModel.SelectedMediaItemChangedEvent
		RaiseEvent DisplayItemInfo(Me, New IViewTileSmartInfoSource.DisplayInfoItemEventArgs(StationId, selectedItem, Qae, StationRecentInfo))
	End Sub

End Class
