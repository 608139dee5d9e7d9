' Hosts the media library tile and connects its host to the search view model. It declares
' dependency properties for bindings, the tile interface properties, the command objects behind
' the ribbon and search results, the start/stop lifecycle, layout XML and per-user preferences.
' Most settable properties forward to the one MediaLibraryViewModel held in _ViewModel. They raise
' PropertyChanged only when the value really changes, then call RaiseCanExecuteChanged on the
' commands whose availability depends on that value. A non-negative LockToStationId pins
' StationId; otherwise the view model's station is used. StorePreferences copies search settings
' and the results grid's column layout into a MediaLibraryTilePreferences object on stop and
' logout, and assigning TilePreferences copies them back into the view model and grid.
Imports System.Collections.Generic
Imports System.Collections.Specialized
Imports System.ComponentModel
Imports System.IO
Imports System.Windows
Imports System.Windows.Controls
Imports GaldeLio.Common6.Forms
Imports GaldeLio.Common6.Metrics
Imports GaldeLio.Common6.UI
Imports GaldeLio.Common6.UI.Collections
Imports GaldeLio.Common6.UI.Helpers
Imports GaldeLio.Directory6
Imports GaldeLio.Microsoft.Xaml.Behaviors
Imports GaldeLio.Multimedia6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.Stations
Imports GaldeLio.MyriadDatabaseCore6.UI
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadPlayoutCore6.Hardware
Imports GaldeLio.MyriadPublicData.Core
Imports Newtonsoft.Json
Imports Telerik.Windows.Controls

Partial Public Class MediaLibraryView
    Inherits UserControl
    Implements INotifyPropertyChanged, IViewTileEngine, IViewTileSmartInfoSource, IViewTileEditable, IViewRibbon, IViewTileReplication, IViewTileDirectory, IViewTilePlayout, IViewTileQae, IViewTileDatabaseBasic, IViewTileStation, IViewTileHardware, IViewTilePreferences, IViewTileNotification

    ''' <summary>
    ''' Boolean dependency properties registered on this view. DialogMode, RemoteMode and
    ''' ShowWarnings default to False; ShowItemCount, ShowAdvancedMode and AttachToMediaEvents
    ''' default to True.
    ''' </summary>
    Public Shared ReadOnly DialogModeProperty As DependencyProperty = DependencyProperty.Register("DialogMode", GetType(Boolean), GetType(MediaLibraryView), New PropertyMetadata(False))
    Public Shared ReadOnly ShowItemCountProperty As DependencyProperty = DependencyProperty.Register("ShowItemCount", GetType(Boolean), GetType(MediaLibraryView), New PropertyMetadata(True))
    Public Shared ReadOnly ShowAdvancedModeProperty As DependencyProperty = DependencyProperty.Register("ShowAdvancedMode", GetType(Boolean), GetType(MediaLibraryView), New PropertyMetadata(True))
    Public Shared ReadOnly RemoteModeProperty As DependencyProperty = DependencyProperty.Register("RemoteMode", GetType(Boolean), GetType(MediaLibraryView), New PropertyMetadata(False))
    Public Shared ReadOnly ShowWarningsProperty As DependencyProperty = DependencyProperty.Register("ShowWarnings", GetType(Boolean), GetType(MediaLibraryView), New PropertyMetadata(False))
    ''' <summary>
    ''' AttachToMediaEvents is copied into the view model only inside SetMyriadDatabaseInterface, so
    ''' a change to it takes effect at the next database assignment.
    ''' </summary>
    Public Shared ReadOnly AttachToMediaEventsProperty As DependencyProperty = DependencyProperty.Register("AttachToMediaEvents", GetType(Boolean), GetType(MediaLibraryView), New PropertyMetadata(True))
    ''' <summary>
    ''' The view's opacity while something is dragged over it.
    ''' </summary>
    Public Shared ReadOnly DragOverOpacityProperty As DependencyProperty = DependencyProperty.Register("DragOverOpacity", GetType(Double), GetType(MediaLibraryView), New PropertyMetadata(1.0))
    ''' <summary>
    ''' CLR wrapper for DragOverOpacityProperty; the registered default of 1.0 leaves the view fully
    ''' opaque until a binding or setter changes it.
    ''' </summary>
    Public Property DragOverOpacity As Double
        Get
            Return CDbl(GetValue(DragOverOpacityProperty))
        End Get
        Set(value As Double)
            SetValue(DragOverOpacityProperty, value)
        End Set
    End Property

    ''' <summary>
    ''' InitializeComponent builds the XAML-defined controls, including SearchResultsRadGrid and
    ''' trRibbonControl, which StorePreferences, TilePreferences and GetAllRibbonViews use later.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Callers pass property names as literal strings, so renaming a property also means updating
    ''' the string passed here, or bindings stop refreshing.
    ''' </summary>
    Protected Friend Sub NotifyPropertyChanged(propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

    ''' <summary>
    ''' Created together with the view and never replaced in this part, so most forwarding
    ''' properties below can rely on it. It is declared WithEvents, so Handles clauses in the class
    ''' can attach to its events.
    ''' </summary>
    Private WithEvents _ViewModel As MediaLibraryViewModel = New MediaLibraryViewModel

    Public ReadOnly Property ViewModel As MediaLibraryViewModel
        Get
            Return _ViewModel
        End Get
    End Property

    ''' <summary>
    ''' Fixed caption that the host shows for this tile.
    ''' </summary>
    Public ReadOnly Property TileTitle As String Implements IViewTileDatabaseBasic.TileTitle
        Get
            Return "Media Library"
        End Get
    End Property

    Public ReadOnly Property HasRibbon As Boolean Implements IViewTile.HasRibbon
        Get
            Return True
        End Get
    End Property

    ''' <summary>
    ''' Raises PropertyChanged only when the stored flag actually flips, so assigning the same value
    ''' repeatedly causes no binding updates.
    ''' </summary>
    Public Property IsRibbonMinimised As Boolean Implements IViewTile.IsRibbonMinimised
        Get
            Return _IsRibbonMinimised
        End Get
        Set(Value As Boolean)
            If Not _IsRibbonMinimised.Equals(Value) Then
                _IsRibbonMinimised = Value
                NotifyPropertyChanged("IsRibbonMinimised")
            End If
        End Set
    End Property

    ''' <summary>
    ''' The setter notifies when the stored value is Nothing or differs by Equals. Assigning while
    ''' the field is still Nothing therefore always notifies, even when the new value is also
    ''' Nothing.
    ''' </summary>
    Public Property SharedSettings As SharedSettings Implements IViewTileDatabase.SharedSettings
        Get
            Return _SharedSettings
        End Get
        Set(value As SharedSettings)
            If _SharedSettings Is Nothing OrElse Not _SharedSettings.Equals(value) Then
                _SharedSettings = value
                NotifyPropertyChanged("SharedSettings")
            End If
        End Set
    End Property

    ''' <summary>
    ''' The getter casts whatever database the view model holds. The setter hands a changed value to
    ''' SetMyriadDatabaseInterface and does nothing when the view model already holds an equal
    ''' database.
    ''' </summary>
    Public Property MyriadDatabaseBasic As MyriadDatabaseBase Implements IViewTileDatabaseBasic.MyriadDatabaseBasic
        Get
            Return DirectCast(_ViewModel.MyriadDatabaseBasic, MyriadDatabaseBase)
        End Get
        Set(Value As MyriadDatabaseBase)
            If _ViewModel IsNot Nothing Then
                If _ViewModel.MyriadDatabaseBasic Is Nothing OrElse Not _ViewModel.MyriadDatabaseBasic.Equals(Value) Then
                    SetMyriadDatabaseInterface(Value)
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Can be called directly with any IMyriadDatabaseBase, and then skips the equality check of
    ''' the property setters. AttachToMediaEvents is assigned before the database, so the view model
    ''' already has the flag when it takes the new database. Both MyriadDatabase and
    ''' MyriadDatabaseBasic are notified because both getters read the same view model value. The
    ''' log and item-info commands are then re-evaluated because their availability depends on the
    ''' database.
    ''' </summary>
    Public Sub SetMyriadDatabaseInterface(database As IMyriadDatabaseBase)
        If _ViewModel IsNot Nothing Then
            _ViewModel.AttachToMediaEvents = AttachToMediaEvents
            _ViewModel.MyriadDatabaseBasic = database
            NotifyPropertyChanged("MyriadDatabase")
            NotifyPropertyChanged("MyriadDatabaseBasic")
            AddMediaToLogCommand.RaiseCanExecuteChanged()
            DisplayItemInfoCommand.RaiseCanExecuteChanged()
        End If
    End Sub

    ''' <summary>
    ''' Returns Nothing when the view model holds some other IMyriadDatabaseBase type. Assigning
    ''' goes through MyriadDatabaseBasic, so the change check and notifications stay in one place.
    ''' </summary>
    Public Property MyriadDatabase As MyriadDatabase Implements IViewTileDatabase.MyriadDatabase
        Get
            If TypeOf _ViewModel.MyriadDatabaseBasic Is MyriadDatabase Then
                Return DirectCast(_ViewModel.MyriadDatabaseBasic, MyriadDatabase)
            Else
                Return Nothing
            End If
        End Get
        Set(Value As MyriadDatabase)
            MyriadDatabaseBasic = Value
        End Set
    End Property

    ''' <summary>
    ''' Notifies when the stored engine is Nothing or differs by Equals, following the same pattern
    ''' as SharedSettings.
    ''' </summary>
    Public Property MediaEngine As MediaEngine Implements IViewTileEngine.MediaEngine
        Get
            Return _MediaEngine
        End Get
        Set(value As MediaEngine)
            If _MediaEngine Is Nothing OrElse Not _MediaEngine.Equals(value) Then
                _MediaEngine = value
                NotifyPropertyChanged("MediaEngine")
            End If
        End Set
    End Property

    ''' <summary>
    ''' _PadMediaList is a WithEvents field, so assigning a new list moves the ListChangedEvent
    ''' handler below from the old list to the new one. The pad command is re-evaluated because it
    ''' depends on the list.
    ''' </summary>
    Public Property PadMediaList As MediaList Implements IViewTileEngine.PadMediaList
        Get
            Return _PadMediaList
        End Get
        Set(value As MediaList)
            If _PadMediaList Is Nothing OrElse Not _PadMediaList.Equals(value) Then
                _PadMediaList = value
                NotifyPropertyChanged("PadMediaList")
                AddMediaToPadCommand.RaiseCanExecuteChanged()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Changes to the pad list's contents can change whether Add To Pad is allowed, so the command
    ''' is re-evaluated on each list change as well as when the list is replaced.
    ''' </summary>
    Private Sub _PadMediaList_ListChangedEvent(sender As MediaList, e As NotifyCollectionChangedEventArgs) Handles _PadMediaList.ListChangedEvent
        AddMediaToPadCommand.RaiseCanExecuteChanged()
    End Sub

    ''' <summary>
    ''' The user is stored in the view model; both import commands are re-evaluated on change
    ''' because they depend on who is logged in.
    ''' </summary>
    Public Property CurrentUser As MyriadUser Implements IViewTileEditable.CurrentUser
        Get
            Return _ViewModel.CurrentUser
        End Get
        Set(Value As MyriadUser)
            If _ViewModel.CurrentUser Is Nothing OrElse Not _ViewModel.CurrentUser.Equals(Value) Then
                _ViewModel.CurrentUser = Value
                NotifyPropertyChanged("CurrentUser")
                ImportFileCommand.RaiseCanExecuteChanged()
                ImportWizardCommand.RaiseCanExecuteChanged()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Logging out saves the current search settings and grid layout before the user changes.
    ''' </summary>
    Public Sub ProcessUserLoggingOut() Implements IViewTile.ProcessUserLoggingOut
        StorePreferences()
    End Sub

    ''' <summary>
    ''' Writes into the existing _TilePreferences object rather than creating a new one. The four
    ''' search and display flags are copied only when the view model has SearchMediaParams, but the
    ''' grid layout is captured every time. The TilePreferences setter reverses this mapping.
    ''' </summary>
    Public Sub StorePreferences()
        If _TilePreferences IsNot Nothing Then
            With _TilePreferences
                If ViewModel?.SearchMediaParams IsNot Nothing Then
                    .AdvancedMode = ViewModel.SearchMediaParams.AdvancedMode
                    .BypassDateHourRestrictions = ViewModel.SearchMediaParams.BypassDateHourRestrictions
                    .SearchResultsShowMostRecentPlay = ViewModel.ShowMostRecentPlay
                    .SearchResultsShowCopyright = ViewModel.ShowCopyright
                End If
                ' The grid's column layout is captured into GridLayoutPreferences and stored as a
                ' Newtonsoft JSON string. TilePreferences deserializes that string back into the
                ' grid.
                Dim gridLayout As New GridLayoutPreferences
                gridLayout.SetFromGrid(SearchResultsRadGrid, True)
                .SearchResultsColumnLayout = JsonConvert.SerializeObject(gridLayout)
            End With
        End If
    End Sub

    ''' <summary>
    ''' -1 means no lock; any value of zero or above pins the station.
    ''' </summary>
    Private _LockToStationId As Integer = -1

    ''' <summary>
    ''' Setting a non-negative lock also pushes it into StationId at once. Setting a negative value
    ''' unlocks without touching the view model's current station.
    ''' </summary>
    Public Property LockToStationId As Integer Implements IViewTileStation.LockToStationId
        Get
            Return _LockToStationId
        End Get
        Set(Value As Integer)
            If Not _LockToStationId.Equals(Value) Then
                _LockToStationId = Value
                If _LockToStationId >= 0 Then
                    StationId = _LockToStationId
                End If
                NotifyPropertyChanged("LockToStationId")
            End If
        End Set
    End Property

    ''' <summary>
    ''' The getter gives the lock priority and returns -1 without a view model. In the setter, a
    ''' lock replaces the requested value only when MyriadDatabase is available. Example: locked to
    ''' 2, assigning 5 with a MyriadDatabase stores 2. Without one, the view model stores 5, but the
    ''' getter still reports 2.
    ''' </summary>
    Public Property StationId As Integer Implements IViewTileStation.StationId
        Get
            If _ViewModel Is Nothing Then
                Return -1
            Else
                Return If(_LockToStationId >= 0, _LockToStationId, _ViewModel.StationId)
            End If
        End Get
        Set(Value As Integer)
            If _ViewModel IsNot Nothing Then
                If MyriadDatabase IsNot Nothing AndAlso _LockToStationId >= 0 Then
                    Value = _LockToStationId
                End If
                If Not _ViewModel.StationId.Equals(Value) Then
                    _ViewModel.StationId = Value
                    NotifyPropertyChanged("StationId")
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Without a view model this falls back to StationId, which also returns -1 in that case, and
    ''' the setter does nothing.
    ''' </summary>
    Public Property AttributesStationId As Integer Implements IViewTileStation.AttributesStationId
        Get
            If _ViewModel Is Nothing Then
                Return StationId
            End If
            Return _ViewModel.AttributesStationId
        End Get
        Set(Value As Integer)
            If _ViewModel IsNot Nothing Then
                _ViewModel.AttributesStationId = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Plain stored value that GetXml writes out and SetXml reads back; it defaults to 0 when
    ''' missing from the layout.
    ''' </summary>
    Public Property SmartInfoEngineId As Integer Implements IViewTileSmartInfoSource.SmartInfoEngineId

    ''' <summary>
    ''' The field is WithEvents, so assignment rewires the CurrentSetFavouriteChanged handler below.
    ''' Add To Favourites is re-evaluated because it depends on the model.
    ''' </summary>
    Public Property FavouritesModel As FavouritesModel Implements IViewTilePlayout.FavouritesModel
        Get
            Return _FavouritesModel
        End Get
        Set(Value As FavouritesModel)
            If _FavouritesModel Is Nothing OrElse Not _FavouritesModel.Equals(Value) Then
                _FavouritesModel = Value
                NotifyPropertyChanged("FavouritesModel")
                AddMediaToFavouritesCommand.RaiseCanExecuteChanged()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Switching the current favourites set can change whether Add To Favourites is allowed, so the
    ''' command is re-evaluated here.
    ''' </summary>
    Private Sub _FavouritesModel_CurrentSetFavouriteChanged(sender As FavouritesModel, e As FavouritesModel.CurrentSetKeyChangedEventArgs) Handles _FavouritesModel.CurrentSetFavouriteChanged
        AddMediaToFavouritesCommand.RaiseCanExecuteChanged()
    End Sub

    ''' <summary>
    ''' Returns Nothing without a view model. The setter has no change check, so every assignment
    ''' raises PropertyChanged, even when the value is the same.
    ''' </summary>
    Public Property Qae As QnxtAudioEngine Implements IViewTileQae.Qae
        Get
            Return _ViewModel?.Qae
        End Get
        Set(value As QnxtAudioEngine)
            If _ViewModel IsNot Nothing Then
                _ViewModel.Qae = value
                NotifyPropertyChanged("Qae")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Plain auto-property with no change notification.
    ''' </summary>
    Public Property StationRecentInfo As StationRecentInformation Implements IViewTileQae.StationRecentInfo

    Public Property HardwareManager As HardwareManager Implements IViewTileHardware.HardwareManager

    ''' <summary>
    ''' One property satisfies the AppCallback member of both database tile interfaces.
    ''' </summary>
    Public Property AppCallback As IAppCallback Implements IViewTileDatabase.AppCallback, IViewTileDatabaseBasic.AppCallback

    ''' <summary>
    ''' Created once with the view, passing Me, and never replaced, so metrics for this tile always
    ''' go through the same watcher.
    ''' </summary>
    Public ReadOnly Property MetricsWatcher As ViewWatcher = New ViewWatcher(Me) Implements IViewTileDatabaseBasic.MetricsWatcher

    Public Property DirectoryDatabase As DirectoryDatabase Implements IViewTileDirectory.DirectoryDatabase

    ''' <summary>
    ''' Starts as a default instance, so StorePreferences has a target before the host assigns
    ''' TilePreferences.
    ''' </summary>
    Private _TilePreferences As MediaLibraryTilePreferences = New MediaLibraryTilePreferences

    ''' <summary>
    ''' Run this command when the user clicks/taps Delete Media
    ''' </summary>
    Public Property DeleteMediaCommand As Prism.Commands.DelegateCommand = New Prism.Commands.DelegateCommand(AddressOf ExecuteDeleteMediaAsync, AddressOf CanExecuteEditSingleExistingMedia)
    ''' <summary>
    ''' The play, cue, preview and cue-preview commands all share CanExecutePlayMedia, so they are
    ''' enabled and disabled together. The mode parameter is nullable because Prism's generic
    ''' DelegateCommand does not accept a non-nullable value type.
    ''' </summary>
    Private WithEvents _PlayMediaCommand As Prism.Commands.DelegateCommand(Of QuickPlayMediaModeEnum?) = New Prism.Commands.DelegateCommand(Of QuickPlayMediaModeEnum?)(AddressOf PlayMedia, AddressOf CanExecutePlayMedia)
    Private WithEvents _CueMediaCommand As Prism.Commands.DelegateCommand(Of QuickPlayMediaModeEnum?) = New Prism.Commands.DelegateCommand(Of QuickPlayMediaModeEnum?)(AddressOf CueMedia, AddressOf CanExecutePlayMedia)
    Private WithEvents _PreviewMediaCommand As Prism.Commands.DelegateCommand(Of QuickPlayMediaModeEnum?) = New Prism.Commands.DelegateCommand(Of QuickPlayMediaModeEnum?)(AddressOf PreviewMedia, AddressOf CanExecutePlayMedia)
    Private WithEvents _CueMediaPreviewCommand As Prism.Commands.DelegateCommand(Of QuickPlayMediaModeEnum?) = New Prism.Commands.DelegateCommand(Of QuickPlayMediaModeEnum?)(AddressOf CueMediaPreview, AddressOf CanExecutePlayMedia)

    ''' <summary>
    ''' Runs when the user clicks/taps Edit Media
    ''' </summary>
    Public Property EditMediaCommand As Prism.Commands.DelegateCommand(Of EditMediaTypeEnum?) = New Prism.Commands.DelegateCommand(Of EditMediaTypeEnum?)(AddressOf EditMedia, AddressOf CanExecuteEditSingleMedia)

    ''' <summary>
    ''' Runs when the user clicks/taps Publish Media
    ''' </summary>
    Public Property PublishMediaCommand As Prism.Commands.DelegateCommand = New Prism.Commands.DelegateCommand(AddressOf PublishMedia, AddressOf CanExecutePublishMedia)

    ''' <summary>
    ''' Runs when the user clicks/taps Replicate to Remote
    ''' </summary>
    Public Property ReplicateToRemoteCommand As Prism.Commands.DelegateCommand = New Prism.Commands.DelegateCommand(AddressOf ReplicateToRemote, AddressOf CanExecuteReplicateToRemote) Implements IViewTileReplication.ReplicateToRemoteCommand

    ''' <summary>
    ''' Runs when the user clicks/taps Replicate from Remote
    ''' </summary>
    Public Property ReplicateFromRemoteCommand As Prism.Commands.DelegateCommand = New Prism.Commands.DelegateCommand(AddressOf ReplicateFromRemote, AddressOf CanExecuteReplicateFromRemote) Implements IViewTileReplication.ReplicateFromRemoteCommand

    ''' <summary>
    ''' Run this command when the user taps Add To Pad
    ''' </summary>
    Private WithEvents _AddMediaToPadCommand As Prism.Commands.DelegateCommand = New Prism.Commands.DelegateCommand(AddressOf ExecuteAddToPad, AddressOf CanExecuteAddToPad)

    ''' <summary>
    ''' Run this command when the user clicks/taps Add To Log
    ''' </summary>
    Private WithEvents _AddMediaToLogCommand As Prism.Commands.DelegateCommand = New Prism.Commands.DelegateCommand(AddressOf ExecuteAddToLog, AddressOf CanExecuteAddToLogFull)

    ''' <summary>
    ''' Run this command when the user clicks/taps Add To Favourites
    ''' </summary>
    Private WithEvents _AddMediaToFavouritesCommand As Prism.Commands.DelegateCommand = New Prism.Commands.DelegateCommand(AddressOf ExecuteAddToFavourites, AddressOf CanExecuteAddToFavourites)

    ''' <summary>
    ''' Run this command when the user clicks/taps Item Information
    ''' </summary>
    Private WithEvents _DisplayItemInfoCommand As Prism.Commands.DelegateCommand = New Prism.Commands.DelegateCommand(AddressOf ExecuteDisplayItemInfo, AddressOf CanExecuteDisplayItemInfo)

    ''' <summary>
    ''' Run this command when the user clicks/taps Import Media File(s)
    ''' </summary>
    Private WithEvents _ImportFileCommand As Prism.Commands.DelegateCommand(Of MediaItemTypes?) = New Prism.Commands.DelegateCommand(Of MediaItemTypes?)(AddressOf ImportFile, AddressOf CanImportFile)

    ''' <summary>
    ''' Run this command when the user clicks/taps Import Wizard
    ''' </summary>
    Private WithEvents _ImportWizardCommand As Prism.Commands.DelegateCommand = New Prism.Commands.DelegateCommand(AddressOf ImportWizard, AddressOf CanImportWizard)

    ''' <summary>
    ''' Run this command when the user clicks/taps Export Transport File
    ''' </summary>
    Public Property ExportTransportFileCommand As Prism.Commands.DelegateCommand = New Prism.Commands.DelegateCommand(AddressOf ExportTransportFileAsync, AddressOf CanExecuteExportSingleFile)

    ''' <summary>
    ''' Run this command when the user clicks/taps Export Media File
    ''' </summary>
    Public Property ExportMediaFileCommand As Prism.Commands.DelegateCommand = New Prism.Commands.DelegateCommand(AddressOf ExportMediaFileAsync, AddressOf CanExecuteExportSingleFile)

    ''' <summary>
    ''' Run this command when the search results list items is double tapped/controlrightclicked
    ''' </summary>
    Private WithEvents _HandleSearchResultsDoubleClickCommand As Prism.Commands.DelegateCommand(Of Object) = New Prism.Commands.DelegateCommand(Of Object)(AddressOf HandleSearchResultsDoubleClick)

    ''' <summary>
    ''' Lock object for searchpresets
    ''' </summary>
    Private _SearchPresetsLock As Object = New Object

    ''' <summary>
    ''' Open the given item in the menu
    ''' </summary>
    Public Property OpenSearchPresetItemCommand As Prism.Commands.DelegateCommand(Of MediaLibrarySearchPreset) = New Prism.Commands.DelegateCommand(Of MediaLibrarySearchPreset)(AddressOf OpenSearchPresetItem)

    ''' <summary>
    ''' Open the given search preset
    ''' </summary>
    Public Property OpenSearchPresetCommand As Prism.Commands.DelegateCommand(Of String) = New Prism.Commands.DelegateCommand(Of String)(AddressOf OpenSearchPreset)

    ''' <summary>
    ''' Save the given search preset
    ''' </summary>
    Public Property SaveSearchPresetCommand As Prism.Commands.DelegateCommand(Of String) = New Prism.Commands.DelegateCommand(Of String)(AddressOf SaveSearchPreset)

#Region "Tile"

    ''' <summary>
    ''' True between StartTile and StopTile.
    ''' </summary>
    Private _IsTileStarted As Boolean

    ''' <summary>
    ''' The tile's first search runs when it starts; a restart searches again.
    ''' </summary>
    Public Sub StartTile() Implements IViewTile.StartTile
        ' The flag is set before the refresh so that code run by the refresh sees the tile as
        ' started.
        _IsTileStarted = True
        ' The first search runs only when the view model exposes RefreshDisplayCommand and it can
        ' execute right now. Otherwise starting just marks the tile as started.
        If ViewModel?.RefreshDisplayCommand IsNot Nothing AndAlso ViewModel.RefreshDisplayCommand.CanExecute() Then ViewModel.RefreshDisplayCommand.Execute()
    End Sub

    ''' <summary>
    ''' Restarting repeats StartTile, so the search is run again against current settings.
    ''' </summary>
    Public Sub RestartTile() Implements IViewTile.RestartTile
        StartTile()
    End Sub

    ''' <summary>
    ''' Both a plain stop and an unload save preferences; the unloading flag does not change what
    ''' happens here.
    ''' </summary>
    Public Sub StopTile(unloading As Boolean) Implements IViewTile.StopTile
        _IsTileStarted = False
        StorePreferences()
    End Sub

    ''' <summary>
    ''' The tile's layout settings, as SetXml reads them back.
    ''' </summary>
    Public Function GetXml() As XElement Implements IViewTile.GetXml
        ' Only the station lock and the SmartInfo engine id are saved, each as a child element of
        ' mediaLibraryViewSettings.
        Dim x1 As New XElement("mediaLibraryViewSettings")
        x1.Add(XmlFn.ToXElement(LockToStationId, "lockToStationId"))
        x1.Add(XmlFn.ToXElement(SmartInfoEngineId, "smartInfoEngineId"))
        Return x1
    End Function

    ''' <summary>
    ''' Returns False only for a missing element. Missing children fall back to -1 (no lock) and 0.
    ''' Assigning through LockToStationId means a restored lock also pins StationId.
    ''' </summary>
    Public Function SetXml(x As XElement, layoutBasePath As String) As Boolean Implements IViewTile.SetXml
        If x Is Nothing Then Return False
        LockToStationId = XmlFn.ReadSettingFromXml(Of Integer)(x, "lockToStationId", -1)
        SmartInfoEngineId = XmlFn.ReadXmlValue(Of Integer)(x, "smartInfoEngineId", 0)
        Return True
    End Function

    ''' <summary>
    ''' The tile has one ribbon, so the host always gets a single-item list.
    ''' </summary>
    Public Function GetAllRibbonViews() As List(Of RadRibbonView) Implements IViewRibbon.GetAllRibbonViews
        Return New List(Of RadRibbonView) From {trRibbonControl}
    End Function

    Public ReadOnly Property EventSubscriber As EventSubscriber Implements IViewTileNotification.EventSubscriber
        Get
            Return _EventSubscriber
        End Get
    End Property

    ''' <summary>
    ''' Reads False when there is no view model; setting is ignored in that case.
    ''' </summary>
    Public Property IsBusy As Boolean Implements IViewTileEditable.IsBusy
        Get
            Return If(ViewModel?.IsBusy, False)
        End Get
        Set(value As Boolean)
            If ViewModel IsNot Nothing Then ViewModel.IsBusy = value
        End Set
    End Property

    Private _ShowDeletedItems As Boolean
    ''' <summary>
    ''' Stored on the view itself rather than the view model, and notifies only when the flag flips.
    ''' </summary>
    Public Property ShowDeletedItems As Boolean Implements IViewTileEditable.ShowDeletedItems
        Get
            Return _ShowDeletedItems
        End Get
        Set(value As Boolean)
            If _ShowDeletedItems <> value Then
                _ShowDeletedItems = value
                NotifyPropertyChanged("ShowDeletedItems")
            End If
        End Set
    End Property

#End Region

#Region "Preferences"

    ''' <summary>
    ''' Applies the search settings and the results grid's column layout that StorePreferences
    ''' keeps.
    ''' </summary>
    Public Property TilePreferences As PreferencesBase Implements IViewTilePreferences.TilePreferences
        Get
            ' Returns the concrete preferences object typed as the base class that the interface
            ' requires.
            Return _TilePreferences
        End Get
        Set(value As PreferencesBase)
            ' Nothing, other PreferencesBase subclasses and the instance already held are ignored.
            ' Reassigning the same object therefore does not reapply its settings.
            Dim prefs = TryCast(value, MediaLibraryTilePreferences)
            If prefs Is Nothing OrElse prefs Is _TilePreferences Then Return
            _TilePreferences = prefs
            ' The search-mode flags need SearchMediaParams, but the display flags only need the
            ' view model. A view model without search parameters still gets its column visibility
            ' options.
            If ViewModel?.SearchMediaParams IsNot Nothing Then
                ViewModel.SearchMediaParams.AdvancedMode = prefs.AdvancedMode
                ViewModel.SearchMediaParams.BypassDateHourRestrictions = prefs.BypassDateHourRestrictions
            End If
            If ViewModel IsNot Nothing Then
                ViewModel.ShowMostRecentPlay = prefs.SearchResultsShowMostRecentPlay
                ViewModel.ShowCopyright = prefs.SearchResultsShowCopyright
            End If
            ' In Visual Basic a Nothing string compares as empty here, so a missing or empty
            ' layout leaves the grid as it is.
            If prefs.SearchResultsColumnLayout > "" Then
                ' Any failure while parsing the JSON or applying it to the grid is caught, and the
                ' grid keeps its current columns. A JSON null gives Nothing, and the
                ' null-conditional call then skips the grid.
                Try
                    JsonConvert.DeserializeObject(Of GridLayoutPreferences)(prefs.SearchResultsColumnLayout)?.SetIntoGrid(SearchResultsRadGrid, True)
                Catch ex As Exception
                End Try
            End If
            ' Reached only after a different MediaLibraryTilePreferences instance has been adopted
            ' and applied.
            NotifyPropertyChanged("TilePreferences")
        End Set
    End Property

    ''' <summary>
    ''' A fresh instance always passes the identity check in the setter, so its default values are
    ''' pushed into the view model and grid.
    ''' </summary>
    Public Sub ResetPreferences() Implements IViewTilePreferences.ResetPreferences
        TilePreferences = New MediaLibraryTilePreferences
    End Sub

#End Region

End Class
