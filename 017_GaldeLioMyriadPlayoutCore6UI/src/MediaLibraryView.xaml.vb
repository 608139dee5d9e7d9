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

	Public Event SelectionChanged As SelectionChangedEventHandler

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

#Region " Ribbon "

	Private WithEvents ThisMediaListView As MediaLibraryView

	''' <summary>
	''' Friend WithEvents lets Handles clauses in this class attach to these controls' events,
	''' and reassigning a field moves those handlers to the new control.
	''' </summary>
	Friend WithEvents trRibbonControl As RadRibbonView

	Friend WithEvents trHomeTab As RadRibbonTab

	Friend WithEvents trPlayGroup As RadRibbonGroup
	Friend WithEvents trAddToGroup As RadRibbonGroup
	Friend WithEvents trInformationGroup As RadRibbonGroup
	Friend WithEvents EditGroup As RadRibbonGroup
	Friend WithEvents trViewGroup As RadRibbonGroup

	Friend WithEvents trPlayTab As RadRibbonTab

	Friend WithEvents trAllGroup As RadRibbonGroup
	Friend WithEvents trHookGroup As RadRibbonGroup
	Friend WithEvents trPreviewGroup As RadRibbonGroup

	Friend WithEvents trEditTab As RadRibbonTab

	Friend WithEvents trEditGroup As RadRibbonGroup
	Friend WithEvents trDeleteGroup As RadRibbonGroup

	Friend WithEvents trViewTab As RadRibbonTab

	Friend WithEvents trFiltersGroup As RadRibbonGroup
	Friend WithEvents trOptionsGroup As RadRibbonGroup

	Friend WithEvents PresetsTab As RadRibbonTab
	Friend WithEvents PresetsGroup As RadRibbonGroup
	Friend WithEvents PresetsGallery As RadRibbonGallery
	Friend WithEvents EditPresetsGroup As RadRibbonGroup

#End Region

#Region " Search Filters "

	Friend WithEvents trSearchTextCombo As RadComboBox

	Friend WithEvents TitleBox As MyriadAutoCompleteBox
	Friend WithEvents ArtistBox As MyriadAutoCompleteBox
	Friend WithEvents DescriptionComboBox As RadComboBox
	Friend WithEvents YearFromUpDown As RadNumericUpDown

	Friend WithEvents ItemTypeComboBox As RadComboBox
	Friend WithEvents EndingComboBox As RadComboBox

	Friend WithEvents CRTitleComboBox As RadComboBox
	Friend WithEvents CRPerformerComboBox As RadComboBox
	Friend WithEvents CRRecordingNoComboBox As RadComboBox
	Friend WithEvents CRLabelComboBox As RadComboBox
	Friend WithEvents CRComposerComboBox As RadComboBox
	Friend WithEvents CRLyricistComboBox As RadComboBox
	Friend WithEvents CRPublisherComboBox As RadComboBox
	Friend WithEvents CRPromoterComboBox As RadComboBox
	Friend WithEvents CRAddressComboBox As RadComboBox
	Friend WithEvents CRISRCComboBox As RadComboBox
	Friend WithEvents CRPRSComboBox As RadComboBox
	Friend WithEvents CRLicenseComboBox As RadComboBox
	Friend WithEvents CRCustom1ComboBox As RadComboBox
	Friend WithEvents CRCustom2ComboBox As RadComboBox
	Friend WithEvents CRCustom3ComboBox As RadComboBox
	Friend WithEvents CRCustom4ComboBox As RadComboBox

	Friend WithEvents NotesTextBox As RadWatermarkTextBox
	Friend WithEvents AlbumTitleComboBox As RadComboBox

	Friend WithEvents FiltersTree As RadTreeView

	Friend WithEvents AllItemsTreeViewItem As RadTreeViewItem
	Friend WithEvents SearchResultsTreeViewItem As RadTreeViewItem

#End Region

#Region " Data Grid "

	Friend WithEvents SearchResultsRadGrid As RadGridView
	Friend WithEvents GridContextMenu As RadContextMenu
	Friend WithEvents EquivalentItemTypeMediumDescriptionReport As GridViewDataColumn
	Friend WithEvents MediaId As GridViewDataColumn
	Friend WithEvents ExternalReference As GridViewDataColumn
	Friend WithEvents MostRecentPlay As GridViewDataColumn
	Friend WithEvents ItemTitle As GridViewDataColumn
	Friend WithEvents AlbumTitle As GridViewDataColumn
	Friend WithEvents ItemSubTitle As GridViewDataColumn
	Friend WithEvents ItemDescription As GridViewDataColumn
	Friend WithEvents FirstCategoryAttributeName As GridViewDataColumn
	Friend WithEvents SecondCategoryAttributeName As GridViewDataColumn
	Friend WithEvents Types As GridViewDataColumn
	Friend WithEvents Genders As GridViewDataColumn
	Friend WithEvents Eras As GridViewDataColumn
	Friend WithEvents Tags As GridViewDataColumn
	Friend WithEvents EnergyName As GridViewDataColumn
	Friend WithEvents Energy As GridViewDataColumn
	Friend WithEvents TempoName As GridViewDataColumn
	Friend WithEvents Tempo As GridViewDataColumn
	Friend WithEvents TextureName As GridViewDataColumn
	Friend WithEvents Texture As GridViewDataColumn
	Friend WithEvents MoodName As GridViewDataColumn
	Friend WithEvents Mood As GridViewDataColumn
	Friend WithEvents BurnoutName As GridViewDataColumn
	Friend WithEvents Burnout As GridViewDataColumn
	Friend WithEvents IntroEnd As GridViewDataColumn
	Friend WithEvents Extro As GridViewDataColumn
	Friend WithEvents HookLength As GridViewDataColumn
	Friend WithEvents FirstReleaseYearString As GridViewDataColumn
	Friend WithEvents Ending As GridViewDataColumn
	Friend WithEvents CreatedDateTime As GridViewDataColumn
	Friend WithEvents LastModifiedDateTime As GridViewDataColumn
	Friend WithEvents StartDateTime As GridViewDataColumn
	Friend WithEvents EndDateTime As GridViewDataColumn
	Friend WithEvents DeleteDateTime As GridViewDataColumn
	Friend WithEvents OriginalMediaLocation As GridViewDataColumn
	Friend WithEvents OriginalMediaLocationExtension As GridViewDataColumn
	Friend WithEvents MediaLength As GridViewDataColumn
	Friend WithEvents CopyrightTitle As GridViewDataColumn
	Friend WithEvents CopyrightPerformer As GridViewDataColumn
	Friend WithEvents CopyrightRecordingNumber As GridViewDataColumn
	Friend WithEvents CopyrightRecordLabel As GridViewDataColumn
	Friend WithEvents CopyrightISRC As GridViewDataColumn
	Friend WithEvents CopyrightLicense As GridViewDataColumn
	Friend WithEvents CopyrightComposer As GridViewDataColumn
	Friend WithEvents CopyrightLyricist As GridViewDataColumn
	Friend WithEvents CopyrightPublisher As GridViewDataColumn
	Friend WithEvents CopyrightPromoter As GridViewDataColumn
	Friend WithEvents CopyrightAddress As GridViewDataColumn
	Friend WithEvents CopyrightPRS As GridViewDataColumn
	Friend WithEvents CopyrightTotalDuration As GridViewDataColumn
	Friend WithEvents CopyrightMusicDuration As GridViewDataColumn
	Friend WithEvents CopyrightCustomField1 As GridViewDataColumn
	Friend WithEvents CopyrightCustomField2 As GridViewDataColumn
	Friend WithEvents CopyrightCustomField3 As GridViewDataColumn
	Friend WithEvents CopyrightCustomField4 As GridViewDataColumn

#End Region


End Class
