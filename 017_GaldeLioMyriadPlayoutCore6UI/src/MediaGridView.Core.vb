Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports GaldeLio.Common6
Imports GaldeLio.Common6.Metrics
Imports GaldeLio.Common6.UI
Imports GaldeLio.Directory6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.Stations
Imports GaldeLio.MyriadDatabaseCore6.UI
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadPlayoutCore6.Hardware
Imports GongSolutions.Wpf.DragDrop
Imports Prism.Commands
Imports Telerik.Windows.Controls

''' <summary>
''' The media wall: a page of media items read from the database from a base media id, laid out in
''' columns of NumberRows items, paged and jumped through by id, searched, and the selected item
''' played, edited, moved, copied, replaced, exported and deleted through the tile's commands.
''' </summary>
Partial Public Class MediaGridView

#Region "Declarations"

    ''' <summary>
    ''' How UpdateMediaDisplayAsync selects an item on the new page; zero or more selects that index.
    ''' </summary>
    Public Enum MediaItemSelection
        ResetToFirst = -1
        PreserveIndex = -2
    End Enum

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
    Public Event DisplaySmartInfo As IViewTileSmartInfoSource.DisplaySmartInfoEventHandler Implements IViewTileSmartInfoSource.DisplaySmartInfo
    Public Event DisplayItemInfo As IViewTileSmartInfoSource.DisplayItemInfoEventHandler Implements IViewTileSmartInfoSource.DisplayItemInfo
    Public Event EditItem As IViewTileEditable.EditItemEventHandler Implements IViewTileEditable.EditItem
    Public Event ImportFiles As IViewTileEditable.ImportFilesEventHandler Implements IViewTileEditable.ImportFiles
    Public Event RecordItem As IViewTileEditable.RecordItemEventHandler Implements IViewTileEditable.RecordItem
    Public Event PublishItem As IViewTileEditable.PublishItemEventHandler Implements IViewTileEditable.PublishItem
    Public Event ReplicateItem As IViewTileReplication.ReplicateItemEventHandler Implements IViewTileReplication.ReplicateItem
    Public Event SendEventNotification As IViewTileNotification.SendEventNotificationEventHandler Implements IViewTileNotification.SendEventNotification

    Private _MyriadDatabase As MyriadDatabase
    Private _MediaEngine As MediaEngine
    Private _PadMediaList As MediaList
    Private _CurrentUser As MyriadUser
    Private _StationId As Integer = -1
    Private _AttributesStationId As Integer
    Private _LockToStationId As Integer = -1
    Private _SharedSettings As SharedSettings
    Private _IsRibbonMinimised As Boolean
    Private _FavouritesModel As FavouritesModel
    Private _TilePreferences As MediaGridTilePreferences = New MediaGridTilePreferences
    Private _EventSubscriber As EventSubscriber = New EventSubscriber
    Private _IsTileStarted As Boolean

    ''' <summary>
    ''' The wall's items: the page from _BaseMediaId, NumberRows to a column.
    ''' </summary>
    Private WithEvents _AllViewModelItems As New MediaItemsViewModel
    Private _NumberRows As Integer = 8
    Private _NumberColumns As Integer = 5
    Private _BaseMediaId As Long = 1
    ''' <summary>
    ''' Where Back returns to.
    ''' </summary>
    Private _LastBaseMediaId As Long = 1
    Private _LastSelectedMediaId As Integer

    Private _SearchMediaParams As New SearchMediaParams
    Private _SearchResultsMediaItemsViewModel As MediaItemsViewModel
    Private _IsSearching As Boolean
    Private _ShowListView As Boolean

    Public Sub New()
        InitializeComponent()
        DataContext = Me
        GongSolutions.Wpf.DragDrop.DragDrop.SetIsDragSource(MediaGridItemsControl, True)
        GongSolutions.Wpf.DragDrop.DragDrop.SetIsDropTarget(MediaGridItemsControl, True)
        GongSolutions.Wpf.DragDrop.DragDrop.SetDropHandler(MediaGridItemsControl, Me)
        ViewModeCombo.ItemsSource = New String() {"Grid", "List"}
        ViewModeCombo.SelectedIndex = 0
    End Sub

    Protected Friend Sub NotifyPropertyChanged(propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

#End Region

#Region "Tile"

    Public ReadOnly Property TileTitle As String Implements IViewTile.TileTitle
        Get
            Return My.Resources.PlayoutStringResources.MediaGridText
        End Get
    End Property

    Public ReadOnly Property HasRibbon As Boolean Implements IViewTile.HasRibbon
        Get
            Return True
        End Get
    End Property

    Public Property IsRibbonMinimised As Boolean Implements IViewTile.IsRibbonMinimised
        Get
            Return _IsRibbonMinimised
        End Get
        Set(value As Boolean)
            If _IsRibbonMinimised <> value Then
                _IsRibbonMinimised = value
                NotifyPropertyChanged(NameOf(IsRibbonMinimised))
            End If
        End Set
    End Property

    Public Property SharedSettings As SharedSettings Implements IViewTile.SharedSettings
        Get
            Return _SharedSettings
        End Get
        Set(value As SharedSettings)
            _SharedSettings = value
            NotifyPropertyChanged(NameOf(SharedSettings))
        End Set
    End Property

    Public ReadOnly Property MetricsWatcher As ViewWatcher = New ViewWatcher(Me) Implements IViewTile.MetricsWatcher

    Public Property CurrentUser As MyriadUser Implements IViewTile.CurrentUser
        Get
            Return _CurrentUser
        End Get
        Set(value As MyriadUser)
            If _CurrentUser IsNot value Then
                _CurrentUser = value
                SearchTextCombo.ItemsSource = _CurrentUser?.Preferences?.MediaLibrary?.RecentSearchText
                NotifyPropertyChanged(NameOf(CurrentUser))
                HelperWpf.RaiseAllDelegateCommandCanExecutes(Me)
            End If
        End Set
    End Property

    Public Property MyriadDatabase As MyriadDatabase Implements IViewTileDatabase.MyriadDatabase
        Get
            Return _MyriadDatabase
        End Get
        Set(value As MyriadDatabase)
            If _MyriadDatabase IsNot value Then
                _MyriadDatabase = value
                NotifyPropertyChanged(NameOf(MyriadDatabase))
                HelperWpf.RaiseAllDelegateCommandCanExecutes(Me)
            End If
        End Set
    End Property

    Public Property AppCallback As IAppCallback Implements IViewTileDatabase.AppCallback

    Public Property DirectoryDatabase As DirectoryDatabase Implements IViewTileDirectory.DirectoryDatabase

    Public Property MediaEngine As MediaEngine Implements IViewTileEngine.MediaEngine
        Get
            Return _MediaEngine
        End Get
        Set(value As MediaEngine)
            _MediaEngine = value
            NotifyPropertyChanged(NameOf(MediaEngine))
        End Set
    End Property

    Public Property PadMediaList As MediaList Implements IViewTileEngine.PadMediaList
        Get
            Return _PadMediaList
        End Get
        Set(value As MediaList)
            _PadMediaList = value
            NotifyPropertyChanged(NameOf(PadMediaList))
            ImportPadMixdownCommand.RaiseCanExecuteChanged()
        End Set
    End Property

    ''' <summary>
    ''' -1 means not locked; zero or more pins StationId to that station.
    ''' </summary>
    Public Property LockToStationId As Integer Implements IViewTileStation.LockToStationId
        Get
            Return _LockToStationId
        End Get
        Set(value As Integer)
            If _LockToStationId <> value Then
                _LockToStationId = value
                If _LockToStationId >= 0 Then StationId = _LockToStationId
                NotifyPropertyChanged(NameOf(LockToStationId))
            End If
        End Set
    End Property

    Public Property StationId As Integer Implements IViewTileStation.StationId
        Get
            Return If(_LockToStationId >= 0, _LockToStationId, _StationId)
        End Get
        Set(value As Integer)
            If _LockToStationId >= 0 Then value = _LockToStationId
            If _StationId <> value Then
                _StationId = value
                NotifyPropertyChanged(NameOf(StationId))
            End If
        End Set
    End Property

    Public Property AttributesStationId As Integer Implements IViewTileStation.AttributesStationId
        Get
            Return _AttributesStationId
        End Get
        Set(value As Integer)
            If _AttributesStationId <> value Then
                _AttributesStationId = value
                NotifyPropertyChanged(NameOf(AttributesStationId))
            End If
        End Set
    End Property

    Public Property SmartInfoEngineId As Integer Implements IViewTileSmartInfoSource.SmartInfoEngineId

    Public Property FavouritesModel As FavouritesModel Implements IViewTilePlayout.FavouritesModel
        Get
            Return _FavouritesModel
        End Get
        Set(value As FavouritesModel)
            _FavouritesModel = value
            NotifyPropertyChanged(NameOf(FavouritesModel))
        End Set
    End Property

    Public Property Qae As QnxtAudioEngine Implements IViewTileQae.Qae

    Public Property StationRecentInfo As StationRecentInformation Implements IViewTileQae.StationRecentInfo

    Public Property HardwareManager As HardwareManager Implements IViewTileHardware.HardwareManager

    Public ReadOnly Property EventSubscriber As EventSubscriber Implements IViewTileNotification.EventSubscriber
        Get
            Return _EventSubscriber
        End Get
    End Property

    Private _IsBusy As Boolean
    Public Property IsBusy As Boolean Implements IViewTileEditable.IsBusy
        Get
            Return _IsBusy
        End Get
        Set(value As Boolean)
            If _IsBusy <> value Then
                _IsBusy = value
                NotifyPropertyChanged(NameOf(IsBusy))
            End If
        End Set
    End Property

    Private _ShowDeletedItems As Boolean
    Public Property ShowDeletedItems As Boolean Implements IViewTileEditable.ShowDeletedItems
        Get
            Return _ShowDeletedItems
        End Get
        Set(value As Boolean)
            If _ShowDeletedItems <> value Then
                _ShowDeletedItems = value
                NotifyPropertyChanged(NameOf(ShowDeletedItems))
            End If
        End Set
    End Property

    ''' <summary>
    ''' The wall is read when the tile starts, from where it was left.
    ''' </summary>
    Public Async Sub StartTile() Implements IViewTile.StartTile
        _IsTileStarted = True
        Await UpdateMediaDisplayAsync(MediaItemSelection.PreserveIndex, False)
    End Sub

    Public Sub RestartTile() Implements IViewTile.RestartTile
        StartTile()
    End Sub

    Public Sub StopTile(unloading As Boolean) Implements IViewTile.StopTile
        _IsTileStarted = False
    End Sub

    Public Sub ProcessUserLoggingOut() Implements IViewTile.ProcessUserLoggingOut
        SearchResultsMediaItemsViewModel = Nothing
    End Sub

    ''' <summary>
    ''' The tile's layout settings, as SetXml reads them back.
    ''' </summary>
    Public Function GetXml() As XElement Implements IViewTile.GetXml
        Dim x1 As New XElement("mediaGridViewSettings")
        x1.Add(XmlFn.ToXElement(LockToStationId, "lockToStationId"))
        x1.Add(XmlFn.ToXElement(SmartInfoEngineId, "smartInfoEngineId"))
        x1.Add(XmlFn.ToXElement(_NumberRows, "numberRows"))
        x1.Add(XmlFn.ToXElement(_NumberColumns, "numberColumns"))
        x1.Add(XmlFn.ToXElement(CInt(_BaseMediaId), "baseMediaId"))
        Return x1
    End Function

    Public Function SetXml(x As XElement, layoutBasePath As String) As Boolean Implements IViewTile.SetXml
        If x Is Nothing Then Return False
        LockToStationId = XmlFn.ReadSettingFromXml(Of Integer)(x, "lockToStationId", -1)
        SmartInfoEngineId = XmlFn.ReadXmlValue(Of Integer)(x, "smartInfoEngineId", 0)
        _NumberRows = Math.Max(1, XmlFn.ReadXmlValue(Of Integer)(x, "numberRows", 8))
        _NumberColumns = Math.Max(1, XmlFn.ReadXmlValue(Of Integer)(x, "numberColumns", 5))
        _BaseMediaId = Math.Max(1, XmlFn.ReadXmlValue(Of Integer)(x, "baseMediaId", 1))
        Return True
    End Function

    Public Function GetAllRibbonViews() As List(Of RadRibbonView) Implements IViewRibbon.GetAllRibbonViews
        Return New List(Of RadRibbonView) From {RibbonControl}
    End Function

    Public Property TilePreferences As PreferencesBase Implements IViewTilePreferences.TilePreferences
        Get
            Return _TilePreferences
        End Get
        Set(value As PreferencesBase)
            Dim prefs = TryCast(value, MediaGridTilePreferences)
            If prefs Is Nothing OrElse prefs Is _TilePreferences Then Return
            _TilePreferences = prefs
            NotifyPropertyChanged(NameOf(TilePreferences))
            ' Images and album details are read with the page, so the page is read again.
            If _IsTileStarted Then RefreshDisplay()
        End Set
    End Property

    Public Sub ResetPreferences() Implements IViewTilePreferences.ResetPreferences
        TilePreferences = New MediaGridTilePreferences
    End Sub

#End Region

#Region "Display"

    ''' <summary>
    ''' What the wall and the list show: the search results while there are any, else the page.
    ''' </summary>
    Public ReadOnly Property DisplayedMediaItemsTelerikView As MediaItemsViewModel
        Get
            Return If(_SearchResultsMediaItemsViewModel, _AllViewModelItems)
        End Get
    End Property

    Public Property SearchResultsMediaItemsViewModel As MediaItemsViewModel
        Get
            Return _SearchResultsMediaItemsViewModel
        End Get
        Set(value As MediaItemsViewModel)
            _SearchResultsMediaItemsViewModel = value
            NotifyPropertyChanged(NameOf(SearchResultsMediaItemsViewModel))
            NotifyPropertyChanged(NameOf(DisplayedMediaItemsTelerikView))
        End Set
    End Property

    Public Property IsSearching As Boolean
        Get
            Return _IsSearching
        End Get
        Set(value As Boolean)
            If _IsSearching <> value Then
                _IsSearching = value
                NotifyPropertyChanged(NameOf(IsSearching))
            End If
        End Set
    End Property

    ''' <summary>
    ''' The items as a list (the grid of columns) rather than as tiles.
    ''' </summary>
    Public Property ShowListView As Boolean
        Get
            Return _ShowListView
        End Get
        Set(value As Boolean)
            If _ShowListView <> value Then
                _ShowListView = value
                NotifyPropertyChanged(NameOf(ShowListView))
                NotifyPropertyChanged(NameOf(GridViewVisibility))
                NotifyPropertyChanged(NameOf(ListGridViewVisibility))
            End If
        End Set
    End Property

    Public ReadOnly Property GridViewVisibility As Visibility
        Get
            Return If(_ShowListView, Visibility.Collapsed, Visibility.Visible)
        End Get
    End Property

    Public Property ListGridViewVisibility As Visibility
        Get
            Return If(_ShowListView, Visibility.Visible, Visibility.Collapsed)
        End Get
        Set(value As Visibility)
            ShowListView = (value = Visibility.Visible)
        End Set
    End Property

    Private Sub ViewModeCombo_SelectionChanged(sender As Object, e As SelectionChangedEventArgs) Handles ViewModeCombo.SelectionChanged
        ShowListView = (ViewModeCombo.SelectedIndex = 1)
    End Sub

    ''' <summary>
    ''' Sets the first media id of the page, within 1 to MaxMediaId; rememberLast keeps the old one
    ''' for Back.
    ''' </summary>
    Private Sub SetBaseMediaId(newBaseMediaId As Long, rememberLast As Boolean)
        If newBaseMediaId < 1 Then newBaseMediaId = 1
        If _MyriadDatabase IsNot Nothing AndAlso newBaseMediaId > _MyriadDatabase.MaxMediaId Then newBaseMediaId = _MyriadDatabase.MaxMediaId
        If rememberLast AndAlso newBaseMediaId <> _BaseMediaId Then _LastBaseMediaId = _BaseMediaId
        _BaseMediaId = newBaseMediaId
        NavigationBackCommand.RaiseCanExecuteChanged()
    End Sub

    ''' <summary>
    ''' Reads the page from the base media id (empty ids included) and shows it, selecting as asked.
    ''' </summary>
    Private Async Function UpdateMediaDisplayAsync(selection As MediaItemSelection, silentMode As Boolean) As Task(Of Boolean)
        If _MyriadDatabase Is Nothing Then Return False
        Dim previousIndex As Integer = _AllViewModelItems.SelectedIndex
        Dim additionalInfo As MediaItemAdditionalInfoEnum = MediaItemAdditionalInfoEnum.Status _
                                                          Or MediaItemAdditionalInfoEnum.Location _
                                                          Or MediaItemAdditionalInfoEnum.OrphanedMediaItems
        If _TilePreferences IsNot Nothing AndAlso _TilePreferences.ShowImages Then additionalInfo = additionalInfo Or MediaItemAdditionalInfoEnum.Images
        If _TilePreferences IsNot Nothing AndAlso _TilePreferences.ShowAlbumInformation Then additionalInfo = additionalInfo Or MediaItemAdditionalInfoEnum.ImageAlbumDetails
        Dim firstId As Integer = CInt(_BaseMediaId)
        Dim lastId As Integer = CInt(Math.Min(_BaseMediaId + _NumberRows * _NumberColumns - 1, _MyriadDatabase.MaxMediaId))
        Dim items As MediaItems = Await _MyriadDatabase.Media.ReadItemsRangeAsync(firstId, lastId, StationId, AttributesStationId, True, additionalInfo, MediaItemExtraInfoEnum.None, silentMode)
        ' A later page asked for while this one was read wins.
        If items Is Nothing OrElse _BaseMediaId <> firstId Then Return False

        Dim page As New MediaItemsViewModel
        For Each item As MediaItem In items
            Dim mivm As New MediaItemViewModel(item, False)
            DbCoreShared.SetMediaItemViewModelFromDatabase(mivm, _MyriadDatabase, StationId, AttributesStationId)
            page.Add(mivm)
        Next
        _AllViewModelItems = page
        NotifyPropertyChanged(NameOf(DisplayedMediaItemsTelerikView))

        Dim index As Integer
        Select Case selection
            Case MediaItemSelection.PreserveIndex : index = Math.Max(previousIndex, 0)
            Case MediaItemSelection.ResetToFirst : index = 0
            Case Else : index = CInt(selection)
        End Select
        If page.Count > 0 Then _AllViewModelItems.SelectedIndex = Math.Min(index, page.Count - 1)
        Return True
    End Function

    Private Async Sub RefreshDisplay()
        Await UpdateMediaDisplayAsync(MediaItemSelection.PreserveIndex, False)
    End Sub

    ''' <summary>
    ''' Selects the media id, bringing it to the top of the wall when it is not on the page.
    ''' </summary>
    Public Async Sub JumpToMediaId(mediaId As Integer)
        SearchResultsMediaItemsViewModel = Nothing
        If _AllViewModelItems.IndexOfMediaId(mediaId) >= 0 Then
            _AllViewModelItems.SelectedMediaId = mediaId
            Exit Sub
        End If
        SetBaseMediaId(mediaId, True)
        Await UpdateMediaDisplayAsync(MediaItemSelection.ResetToFirst, False)
    End Sub

    ''' <summary>
    ''' While the jump dialog is open, the wall follows the id being typed.
    ''' </summary>
    Private Async Sub ShowPreviewDuringJumpCallback(currentMediaId As Integer)
        If _MyriadDatabase Is Nothing OrElse Not _MyriadDatabase.Media.IsMediaIdValid(currentMediaId) Then Exit Sub
        SetBaseMediaId(currentMediaId, False)
        Await UpdateMediaDisplayAsync(MediaItemSelection.ResetToFirst, True)
    End Sub

    ''' <summary>
    ''' Move the selection one row to the left, ie toward the Start, scrolling the view when needed
    ''' </summary>
    Private Async Sub ScrollItemLeftAsync()
        Dim selectedIndex As Integer = _AllViewModelItems.SelectedIndex
        If selectedIndex >= _NumberRows Then
            _AllViewModelItems.SelectedIndex = selectedIndex - _NumberRows
            Exit Sub
        End If
        If _BaseMediaId <= 1 Then Exit Sub
        SetBaseMediaId(_BaseMediaId - _NumberRows, True)
        Await UpdateMediaDisplayAsync(MediaItemSelection.PreserveIndex, False)
    End Sub

    Private Sub _AllViewModelItems_SelectedMediaItemChangedEvent(sender As MediaItemsViewModel, selectedItem As MediaItemViewModel) Handles _AllViewModelItems.SelectedMediaItemChangedEvent
        If selectedItem IsNot Nothing Then
            _LastSelectedMediaId = selectedItem.MediaId
            RaiseEvent DisplayItemInfo(Me, New IViewTileSmartInfoSource.DisplayInfoItemEventArgs(StationId, selectedItem, Qae, StationRecentInfo))
        End If
        HelperWpf.RaiseAllDelegateCommandCanExecutes(Me)
    End Sub

#End Region

#Region "Mouse and keys"

    Private Shared Function GetItemViewModel(sender As Object) As MediaItemViewModel
        Return TryCast(TryCast(sender, FrameworkElement)?.DataContext, MediaItemViewModel)
    End Function

    ''' <summary>
    ''' A pressed item becomes the selected one of the wall, or of the search results.
    ''' </summary>
    Private Sub MediaItemMouseDown(sender As Object, e As MouseButtonEventArgs)
        Dim item = GetItemViewModel(sender)
        If item Is Nothing Then Exit Sub
        If _SearchResultsMediaItemsViewModel IsNot Nothing AndAlso _SearchResultsMediaItemsViewModel.Contains(item) Then
            _SearchResultsMediaItemsViewModel.SelectedItem = item
        Else
            _AllViewModelItems.SelectedItem = item
        End If
    End Sub

    ''' <summary>
    ''' Releasing the middle button previews the item.
    ''' </summary>
    Private Sub MediaItemMouseUp(sender As Object, e As MouseButtonEventArgs)
        If e.ChangedButton = MouseButton.Middle AndAlso GetItemViewModel(sender) IsNot Nothing AndAlso _AllViewModelItems.SelectedItem Is GetItemViewModel(sender) Then
            CueMediaPreview(Nothing)
        End If
    End Sub

    ''' <summary>
    ''' A search result shows its place on the wall; an item of the wall is opened for editing.
    ''' </summary>
    Private Sub MediaItemMouseDoubleClick(sender As Object, e As MouseButtonEventArgs)
        Dim item = GetItemViewModel(sender)
        If item Is Nothing Then Exit Sub
        If _SearchResultsMediaItemsViewModel IsNot Nothing AndAlso _SearchResultsMediaItemsViewModel.Contains(item) Then
            JumpToMediaId(item.MediaId)
        Else
            _AllViewModelItems.SelectedItem = item
            EditMedia(EditMediaTypeEnum.Edit)
        End If
        e.Handled = True
    End Sub

    ''' <summary>
    ''' A row chosen in the list view is the selected item of the wall.
    ''' </summary>
    Private Sub SearchResultsRadGrid_SelectionChanged(sender As Object, e As SelectionChangeEventArgs) Handles SearchResultsRadGrid.SelectionChanged
        Dim item = TryCast(SearchResultsRadGrid.SelectedItem, MediaItemViewModel)
        If item IsNot Nothing AndAlso _AllViewModelItems.Contains(item) Then _AllViewModelItems.SelectedItem = item
    End Sub

    ''' <summary>
    ''' Searches for the text of the Find box; an empty box shows the wall again.
    ''' </summary>
    Private Sub SearchForText()
        _SearchMediaParams.BasicSearchText = SearchTextCombo.Text
        If String.IsNullOrWhiteSpace(SearchTextCombo.Text) Then
            SearchResultsMediaItemsViewModel = Nothing
        ElseIf SearchMediaCommand.CanExecute() Then
            SearchMediaCommand.Execute()
        End If
    End Sub

    Private Sub SearchButton_Click(sender As Object, e As RoutedEventArgs)
        SearchForText()
    End Sub

    Private Sub Me_PreviewKeyDown(sender As Object, e As KeyEventArgs) Handles Me.PreviewKeyDown
        If SearchTextCombo.IsKeyboardFocusWithin Then
            If e.Key = Key.Enter Then
                SearchForText()
                e.Handled = True
            End If
            Exit Sub
        End If
        Select Case e.Key
            Case Key.Right : ScrollItemRightAsync()
            Case Key.Left : ScrollItemLeftAsync()
            Case Key.PageDown : ScrollPageRight(Nothing)
            Case Key.PageUp : ScrollPageLeft(Nothing)
            Case Else : Exit Sub
        End Select
        e.Handled = True
    End Sub

#End Region

#Region "Commands"

    Public ReadOnly Property NavigationBackCommand As New DelegateCommand(AddressOf ExecuteNavigationBackAsync, Function() _LastBaseMediaId <> _BaseMediaId)
    Public ReadOnly Property SearchMediaCommand As New DelegateCommand(AddressOf SearchMediaAsync, Function() Not _IsSearching AndAlso _MyriadDatabase IsNot Nothing)
    Public ReadOnly Property ShowJumpToIdCommand As New DelegateCommand(AddressOf ShowJumpToIdAsync, Function() _MyriadDatabase IsNot Nothing)
    Public ReadOnly Property ScrollPageLeftCommand As New DelegateCommand(Of Object)(AddressOf ScrollPageLeft, Function(o) _BaseMediaId > 1)
    Public ReadOnly Property ScrollPageRightCommand As New DelegateCommand(Of Object)(AddressOf ScrollPageRight, Function(o) _MyriadDatabase IsNot Nothing)
    Public ReadOnly Property CueMediaCommand As New DelegateCommand(Of QuickPlayMediaModeEnum?)(AddressOf CueMedia, AddressOf CanExecutePlayMedia)
    Public ReadOnly Property CueMediaPreviewCommand As New DelegateCommand(Of QuickPlayMediaModeEnum?)(AddressOf CueMediaPreview, AddressOf CanExecutePlayMedia)
    Public ReadOnly Property StopPreviewCommand As New DelegateCommand(AddressOf DoStop)
    Public ReadOnly Property EditMediaCommand As New DelegateCommand(Of EditMediaTypeEnum?)(AddressOf EditMedia, Function(t) CanExecuteEditSelected())
    Public ReadOnly Property DeleteItemCommand As New DelegateCommand(AddressOf ExecuteDeleteItemAsync, AddressOf CanExecuteEditSelectedWithContent)
    Public ReadOnly Property MoveMediaCommand As New DelegateCommand(Sub() MoveMediaAsync(Nothing, Nothing), AddressOf CanExecuteEditSelectedWithContent)
    Public ReadOnly Property CopyMediaCommand As New DelegateCommand(Sub() CopyMediaAsync(Nothing, Nothing), AddressOf CanExecuteEditSelectedWithContent)
    Public ReadOnly Property FixOrphanedItemCommand As New DelegateCommand(AddressOf FixOrphanedItemAsync, Function() CanExecuteEditSelected() AndAlso _AllViewModelItems.SelectedItem.HasOrphanedMedia)
    Public ReadOnly Property ReplaceMediaCommand As New DelegateCommand(AddressOf ReplaceMediaAsync, AddressOf CanExecuteEditSelectedWithContent)
    Public ReadOnly Property ImportPadMixdownCommand As New DelegateCommand(AddressOf ExecuteImportPadMixdown, Function() CanExecuteEditSelected() AndAlso _PadMediaList IsNot Nothing)
    Public ReadOnly Property ExportTransportFileCommand As New DelegateCommand(AddressOf ExportTransportFileAsync, AddressOf CanExecuteEditSelectedWithContent)
    Public Property ReplicateToRemoteCommand As DelegateCommand = New DelegateCommand(Sub() ReplicateSelected(MyriadCore6.Connections.ReplicationDirectionEnum.Upload), Function() CanExecutePlayMedia(Nothing)) Implements IViewTileReplication.ReplicateToRemoteCommand
    Public Property ReplicateFromRemoteCommand As DelegateCommand = New DelegateCommand(Sub() ReplicateSelected(MyriadCore6.Connections.ReplicationDirectionEnum.Download), Function() _AllViewModelItems.SelectedItem IsNot Nothing) Implements IViewTileReplication.ReplicateFromRemoteCommand

    Private Function CanExecutePlayMedia(playMode As QuickPlayMediaModeEnum?) As Boolean
        Return _AllViewModelItems.SelectedItem IsNot Nothing AndAlso _AllViewModelItems.SelectedItem.HasPlayableContent
    End Function

    Private Function CanExecuteEditSelected() As Boolean
        Return _MyriadDatabase IsNot Nothing AndAlso _AllViewModelItems.SelectedItem IsNot Nothing AndAlso
               DbCoreShared.CanEditMediaItem(_AllViewModelItems.SelectedMediaId, _CurrentUser)
    End Function

    Private Function CanExecuteEditSelectedWithContent() As Boolean
        Return CanExecuteEditSelected() AndAlso _AllViewModelItems.SelectedItem.ContentStatus <> MediaItemViewModel.ContentStatusEnum.NoContent
    End Function

    Private Sub EditMedia(editType As EditMediaTypeEnum?)
        Dim item = _AllViewModelItems.SelectedItem
        If item Is Nothing Then Exit Sub
        RaiseEvent EditItem(Me, New EditMediaItemEventArgs(item, If(editType, EditMediaTypeEnum.Edit)))
    End Sub

    Private Sub ReplicateSelected(direction As MyriadCore6.Connections.ReplicationDirectionEnum)
        Dim item = _AllViewModelItems.SelectedItem
        If item Is Nothing Then Exit Sub
        RaiseEvent ReplicateItem(Me, New IViewTileReplication.ReplicateItemEventArgs(item) With {.Direction = direction})
    End Sub

#End Region

#Region "Jog"

    ''' <summary>
    ''' A jog moves the selection one column; the shuttle and seeks page through the wall.
    ''' </summary>
    Public Sub DoJog(jog As IJogable.JogDirection) Implements IJogable.DoJog
        Select Case jog
            Case IJogable.JogDirection.Forwards : ScrollItemRightAsync()
            Case IJogable.JogDirection.Backwards : ScrollItemLeftAsync()
        End Select
    End Sub

    Public Sub DoShuttleStart(shuttleAmount As Integer) Implements IJogable.DoShuttleStart
        DoShuttleChanged(shuttleAmount)
    End Sub

    Public Sub DoShuttleChanged(shuttleAmount As Integer) Implements IJogable.DoShuttleChanged
        If shuttleAmount > 0 Then
            ScrollPageRight(Nothing)
        ElseIf shuttleAmount < 0 Then
            ScrollPageLeft(Nothing)
        End If
    End Sub

    Public Sub DoShuttleFinish() Implements IJogable.DoShuttleFinish
    End Sub

    Public Async Function SeekForwardAsync(seekAmount As TimeSpan) As Task Implements IJogable.SeekForwardAsync
        Await ScrollPageRightAsync(Nothing)
    End Function

    Public Sub SeekBackward() Implements IJogable.SeekBackward
        ScrollPageLeft(Nothing)
    End Sub

    Public Async Function SeekBackwardAsync(seekAmount As TimeSpan) As Task Implements IJogable.SeekBackwardAsync
        Await ScrollPageLeftAsync(Nothing)
    End Function

    ''' <summary>
    ''' The wall has no audio selection, position or recorder: these controller actions do nothing here.
    ''' </summary>
    Public Sub SetSelection(startTime As TimeSpan, duration As TimeSpan) Implements IJogable.SetSelection
    End Sub

    Public Sub ProcessButton(buttonKey As String) Implements IJogable.ProcessButton
    End Sub

    Public Sub RecordAction() Implements IJogable.RecordAction
    End Sub

    Public Sub UpdateAudioPosition(newPosition As TimeSpan, updateWaveDisplay As Boolean) Implements IJogable.UpdateAudioPosition
    End Sub

    ''' <summary>
    ''' Play previews the selected item, the hook previews its hook, and stop closes the previews.
    ''' </summary>
    Public Sub DoPlayPause() Implements IMediaView.DoPlayPause
        If CanExecutePlayMedia(Nothing) Then CueMediaPreview(Nothing)
    End Sub

    Public Sub DoPlayHook() Implements IMediaView.DoPlayHook
        If CanExecutePlayMedia(Nothing) Then CueMediaPreview(QuickPlayMediaModeEnum.Hook)
    End Sub

    Public Async Sub DoStop() Implements IMediaView.DoStop
        If _MediaEngine?.MediaPlayers?.Players Is Nothing Then Return
        For Each player In _MediaEngine.MediaPlayers.Players.Values.Where(Function(p) p.PreviewMode).ToList()
            Await player.CloseAsync(MediaPlayerState.PlayerEventArgs.ActionSourceEnum.Unknown)
            player.PreviewMode = False
        Next
    End Sub

#End Region

#Region "Drag and drop"

    ''' <summary>
    ''' A media item dropped on an item of the wall is moved there, or copied with Ctrl or when it
    ''' comes from elsewhere.
    ''' </summary>
    Public Sub DragOver(dropInfo As IDropInfo) Implements IDropTarget.DragOver
        If TypeOf dropInfo.TargetItem Is MediaItemViewModel AndAlso DbCoreUIShared.GetMediaItemFromObject(dropInfo.Data) IsNot Nothing Then
            dropInfo.DropTargetAdorner = DropTargetAdorners.Highlight
            dropInfo.Effects = If(IsMoveDrop(dropInfo), DragDropEffects.Move, DragDropEffects.Copy)
        Else
            dropInfo.Effects = DragDropEffects.None
        End If
    End Sub

    Public Sub Drop(dropInfo As IDropInfo) Implements IDropTarget.Drop
        Dim target = TryCast(dropInfo.TargetItem, MediaItemViewModel)
        Dim source = DbCoreUIShared.GetMediaItemFromObject(dropInfo.Data)
        If target Is Nothing OrElse source Is Nothing Then Exit Sub
        If IsMoveDrop(dropInfo) Then
            MoveMediaAsync(source.MediaId, target.MediaId)
        Else
            CopyMediaAsync(source.MediaId, target.MediaId)
        End If
    End Sub

    Private Function IsMoveDrop(dropInfo As IDropInfo) As Boolean
        Return TypeOf dropInfo.Data Is MediaItemViewModel AndAlso _AllViewModelItems.Contains(DirectCast(dropInfo.Data, MediaItemViewModel)) AndAlso
               Not dropInfo.KeyStates.HasFlag(DragDropKeyStates.ControlKey)
    End Function

#End Region

End Class
