' A WPF tile hosting the auto-player dashboard, the time-based and list-based edit views, a media
' browser and a playlists tab, all driven by one AutoPlayerViewModel. Setting ViewModel passes the
' same instance to the three child views. Setting MyriadDatabase stores the database on the view
' model's Context and rebuilds a watcher on the auto-player folder whose file events are forwarded
' to Context.ScheduleItems, so ViewModel must be assigned before MyriadDatabase. Layout flags,
' colours and zoom round-trip through GetXml and SetXml. The last selected media ID is saved to
' the user's Pad preferences on logout and browsed to again on Loaded.
Imports System.ComponentModel
Imports System.IO
Imports System.Windows
Imports System.Windows.Input
Imports GaldeLio.Common6
Imports GaldeLio.Common6.Metrics
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.UI
Imports GaldeLio.MyriadPlayoutCore6.AutoPlayer
Imports GaldeLio.MyriadPlayoutCore6.UI.AutoPlayer
Imports GongSolutions.Wpf.DragDrop
Imports Prism.Commands
Imports Telerik.Windows.Controls

''' <summary>
''' The tile acts as its own drag source for the playlists list and raises SendEventNotification
''' when a list item is selected in the media browser.
''' </summary>
Public Class AutoPlayerView
    Implements IViewTile, IViewTileDatabase, IViewAutoPlayer, IViewTileNotification, IDragSource, INotifyPropertyChanged

    ''' <summary>
    ''' Dashboard is the starting mode; switching to Edit scrolls the time view to the current time.
    ''' </summary>
    Public Enum ViewModeEnum
        Dashboard
        Edit
    End Enum

    ''' <summary>
    ''' Time is the starting edit view; a jump request from the list view switches back to it.
    ''' </summary>
    Public Enum EditViewModeEnum
        Time
        List
    End Enum

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Used only by the CLR-backed properties; the dependency properties below notify through the
    ''' WPF property system.
    ''' </summary>
    Protected Friend Sub NotifyPropertyChanged(propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

    ''' <summary>
    ''' Only checked in InitialiseFileWatcher: no watcher is created unless the assigned database
    ''' has a Media object.
    ''' </summary>
    Private WithEvents _MyriadMedia As MyriadMedia
    Private WithEvents _playlistFileWatcher As FileSystemWatcher

    ''' <summary>
    ''' All three default to True when no layout XML sets them.
    ''' </summary>
    Public Shared ReadOnly ShowViewModeOptionsProperty As DependencyProperty = DependencyProperty.Register("ShowViewModeOptions", GetType(Boolean), GetType(AutoPlayerView), New PropertyMetadata(True, Nothing))
    Public Shared ReadOnly IsDashboardPlayerVisibleProperty As DependencyProperty = DependencyProperty.Register("IsDashboardPlayerVisible", GetType(Boolean), GetType(AutoPlayerView), New PropertyMetadata(True, Nothing))
    Public Shared ReadOnly IsDashboardStatusVisibleProperty As DependencyProperty = DependencyProperty.Register("IsDashboardStatusVisible", GetType(Boolean), GetType(AutoPlayerView), New PropertyMetadata(True, Nothing))

    <ViewTileLayoutSetting()>
    Public Property ShowViewModeOptions As Boolean
        Get
            Return GetValue(ShowViewModeOptionsProperty)
        End Get
        Set
            SetValue(ShowViewModeOptionsProperty, Value)
        End Set
    End Property

    <ViewTileLayoutSetting()>
    Public Property IsDashboardPlayerVisible As Boolean
        Get
            Return GetValue(IsDashboardPlayerVisibleProperty)
        End Get
        Set
            SetValue(IsDashboardPlayerVisibleProperty, Value)
        End Set
    End Property

    <ViewTileLayoutSetting()>
    Public Property IsDashboardStatusVisible As Boolean
        Get
            Return GetValue(IsDashboardStatusVisibleProperty)
        End Get
        Set
            SetValue(IsDashboardStatusVisibleProperty, Value)
        End Set
    End Property

    Private _IsMediaBrowserVisible As Boolean
    <ViewTileLayoutSetting()>
    Public Property IsMediaBrowserVisible As Boolean
        Get
            Return _IsMediaBrowserVisible
        End Get
        Set(value As Boolean)
            ' Turning the browser on binds it to the current database and shared settings; turning
            ' it off leaves the existing binding in place.
            If _IsMediaBrowserVisible.Equals(value) = False Then
                _IsMediaBrowserVisible = value
                If _IsMediaBrowserVisible Then InitialiseMediaBrowser()
                NotifyPropertyChanged(NameOf(IsMediaBrowserVisible))
            End If
        End Set
    End Property

    Private _IsPlaylistsVisible As Boolean
    <ViewTileLayoutSetting()>
    Public Property IsPlaylistsVisible As Boolean
        Get
            Return _IsPlaylistsVisible
        End Get
        Set(value As Boolean)
            If _IsPlaylistsVisible.Equals(value) = False Then
                _IsPlaylistsVisible = value
                NotifyPropertyChanged(NameOf(IsPlaylistsVisible))
            End If
        End Set
    End Property

    Private _ViewModel As AutoPlayerViewModel
    Public Property ViewModel As AutoPlayerViewModel
        Get
            Return _ViewModel
        End Get
        Set(Value As AutoPlayerViewModel)
            ' The change notification fires only for a new instance, but the child views below are
            ' reassigned on every set. Setting the same view model twice therefore notifies once
            ' and assigns the children twice.
            If _ViewModel Is Nothing OrElse _ViewModel.Equals(Value) = False Then
                _ViewModel = Value
                NotifyPropertyChanged(NameOf(ViewModel))
                ' Whichever of ViewModel and IsMediaBrowserVisible is set last completes the
                ' browser binding, because InitialiseMediaBrowser needs a Context.
                If IsMediaBrowserVisible Then InitialiseMediaBrowser()
            End If
            AutoPlayerTimeView.ViewModel = Value
            AutoPlayerListedView.ViewModel = Value
            AutoPlayerDashboard.ViewModel = Value
        End Set
    End Property

    Private _ViewMode As ViewModeEnum = ViewModeEnum.Dashboard
    <ViewTileLayoutSetting()>
    Public Property ViewMode As ViewModeEnum
        Get
            Return _ViewMode
        End Get
        Set(value As ViewModeEnum)
            If _ViewMode.Equals(value) = False Then
                _ViewMode = value
                NotifyPropertyChanged(NameOf(ViewMode))
                ' Only the switch into Edit triggers a scroll; going back to Dashboard does
                ' nothing extra.
                If _ViewMode = ViewModeEnum.Edit Then JumpToNow()
            End If
        End Set
    End Property

    Private _EditViewMode As EditViewModeEnum = EditViewModeEnum.Time
    <ViewTileLayoutSetting()>
    Public Property EditViewMode As EditViewModeEnum
        Get
            Return _EditViewMode
        End Get
        Set(value As EditViewModeEnum)
            If _EditViewMode.Equals(value) = False Then
                _EditViewMode = value
                NotifyPropertyChanged(NameOf(EditViewMode))
            End If
        End Set
    End Property

    Private _CreatePlaylistCommand As New DelegateCommand(AddressOf CreatePlaylist)
    Public ReadOnly Property CreatePlaylistCommand As DelegateCommand
        Get
            Return _CreatePlaylistCommand
        End Get
    End Property

    Private Sub CreatePlaylist()
        ' The dialog shares this tile's view model, is owned by the enclosing Window, is centred
        ' over the tile and is shown modally.
        Dim DlgCreatePlaylist As New APPlaylistWindow With {.ViewModel = ViewModel, .Owner = HelperWpf.FindParent(Of Window)(Me)}
        HelperWpf.CenterOverElement(DlgCreatePlaylist, Me)
        DlgCreatePlaylist.ShowDialog()
    End Sub

    Private _DeletePlayListCommand As DelegateCommand
    Public ReadOnly Property DeletePlaylistCommand As DelegateCommand
        Get
            ' Built lazily because CanExecute reads the list selection;
            ' PlaylistsListView_SelectionChanged refreshes it.
            If _DeletePlayListCommand Is Nothing Then _DeletePlayListCommand = New DelegateCommand(AddressOf DeletePlaylist, AddressOf CanDeletePlaylist)
            Return _DeletePlayListCommand
        End Get
    End Property

    Private Function CanDeletePlaylist() As Boolean
        ' The null-conditional makes this False before the list control exists.
        Return PlaylistsListView?.SelectedItem IsNot Nothing
    End Function

    Private Sub DeletePlaylist()
        Dim playlist As AutoPlayerPlaylistInfo = TryCast(PlaylistsListView.SelectedItem, AutoPlayerPlaylistInfo)
        If playlist Is Nothing Then Return
        ' Only a Yes answer continues; the playlist name is formatted into the prompt.
        If MessageBox.Show(String.Format(My.Resources.PlayoutStringResources.AreYouSureYouWantToDeletePlaylist0QuestionText, playlist.Name), GetApplicationTitle(), MessageBoxButton.YesNo, MessageBoxImage.Question) = MessageBoxResult.No Then Return

        Try
            ' The file is deleted first, so the entry leaves Playlists only if the delete did not
            ' throw. A failed delete keeps it listed and reports the error.
            GeneralEx.DFSDelete(playlist.Path)
            ViewModel.Playlists.Remove(playlist)
        Catch ex As Exception
            ReportError(Me, My.Resources.PlayoutStringResources.DeletingPlaylistText, ex, False, False)
        End Try
    End Sub

    Private _JumpToNowCommand As New DelegateCommand(AddressOf JumpToNow)
    Public ReadOnly Property JumpToNowCommand As DelegateCommand
        Get
            Return _JumpToNowCommand
        End Get
    End Property

    Private Sub JumpToNow()
        ' The null-conditional covers ViewMode being set before the child views exist.
        AutoPlayerTimeView?.ScrollListToNow()
    End Sub

    Private Sub APView_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        ' Binding formats such as dates and numbers follow the thread culture instead of WPF's
        ' default en-US.
        Language = System.Windows.Markup.XmlLanguage.GetLanguage(System.Threading.Thread.CurrentThread.CurrentCulture.Name)

        ' Val and CInt turn the stored preference into an ID; the null-conditional chain tolerates
        ' a missing context, database, user or preference.
        Dim lastMediaId As Integer = CInt(Val(ViewModel?.Context?.MyriadDatabase?.CurrentUser?.Preferences?.Pad?.AutoPlayerMediaBrowserLastMediaId))
        MediaBrowser?.ViewModel?.BrowseToId(lastMediaId)

        ' When the browser is hidden but playlists are shown, tab index 1 is selected on load.
        If Not IsMediaBrowserVisible AndAlso IsPlaylistsVisible Then MainTabControl.SelectedIndex = 1
    End Sub

    ''' <summary>
    ''' Bound to this tile and exposed through MetricsWatcher; drag-drop exceptions are tracked
    ''' through it.
    ''' </summary>
    Private _MetricsWatcher As New ViewWatcher(Me)
    Private Sub InitialiseMediaBrowser()
        ' Without a Context nothing is bound, and the call is repeated when ViewModel or
        ' IsMediaBrowserVisible changes.
        If ViewModel?.Context IsNot Nothing Then
            MediaBrowser.MyriadDatabaseBasic = ViewModel?.Context?.MyriadDatabase
            MediaBrowser.SharedSettings = ViewModel?.Context?.SharedSettings
        End If
    End Sub

    Private Sub AutoPlayerListedView_RequestJumpToItem(sender As Object, e As AutoPlayerItemEventArgs) Handles AutoPlayerListedView.RequestJumpToItem
        ' Only the first requested item is scrolled to; switching EditViewMode afterwards brings
        ' the time view into sight.
        AutoPlayerTimeView.ScrollToItem(e.Items.FirstOrDefault)
        EditViewMode = EditViewModeEnum.Time
    End Sub

    Private Sub AutoPlayerListedView_RequestSelectItemInMediaBrowser(sender As Object, e As AutoPlayerItemEventArgs) Handles AutoPlayerListedView.RequestSelectItemInMediaBrowser
        Dim apItem = e.Items.FirstOrDefault
        If apItem Is Nothing Then Return

        ' Browsing prefers a positive MediaItem.MediaId and otherwise uses the first of
        ' MediaItemIds. For example, MediaId 0 with IDs {42, 43} browses to 42. The calls are not
        ' awaited.
        If IsMediaBrowserVisible Then
            Dim mediaItem = apItem.MediaItem
            If mediaItem IsNot Nothing AndAlso mediaItem.MediaId > 0 Then
                MediaBrowser.ViewModel.BrowseToIdAsync(mediaItem.MediaId)
            ElseIf apItem.MediaItemIds IsNot Nothing AndAlso apItem.MediaItemIds.Any Then
                MediaBrowser.ViewModel.BrowseToIdAsync(apItem.MediaItemIds.First)
            End If
        End If

        ' The notification is independent of browser visibility, but it needs at least one entry
        ' in MediaItemIds; it carries the first ID and the context's station ID.
        If apItem.MediaItemIds Is Nothing OrElse Not apItem.MediaItemIds.Any Then Return
        Dim msg As New EventNotificationStructure(EventNotificationStructure.SourceEnum.GAC, New MediaItemSelectedNotificationMessage(apItem.MediaItemIds.First, ViewModel.Context.StationId))
        RaiseEvent SendEventNotification(Me, msg)
    End Sub

    Private Sub InitialiseFileWatcher()
        ' Any previous watcher is disposed before the database check, so assigning Nothing leaves
        ' no watcher running.
        _playlistFileWatcher?.Dispose()

        If _MyriadMedia Is Nothing Then Return
        ' Only *.cls files directly in the auto-player folder are watched, for writes and name
        ' changes.
        _playlistFileWatcher = New FileSystemWatcher(ViewModel.Context.MyriadDatabase.FileLocations.AutoPlayer, "*.cls")
        _playlistFileWatcher.EnableRaisingEvents = True
        _playlistFileWatcher.IncludeSubdirectories = False
        _playlistFileWatcher.NotifyFilter = NotifyFilters.LastWrite Or NotifyFilters.FileName
        Task.Run(Sub() _playlistFileWatcher.WaitForChanged(WatcherChangeTypes.All))
    End Sub

    Public Function SetXml(x As XElement, layoutBasePath As String) As Boolean Implements IViewTile.SetXml
        ' Nothing leaves every setting untouched and reports False.
        If x Is Nothing Then Return False

        ' Defaults apply when an element is absent: the panel flags and view-mode options are
        ' True, while the browser and playlists are False.
        IsDashboardPlayerVisible = ReadSettingFromXml(Of Boolean)(x, "isDashboardPlayerVisible", True)
        IsDashboardStatusVisible = ReadSettingFromXml(Of Boolean)(x, "isDashboardStatusVisible", True)
        ' Setting this to True here also binds the media browser if a Context exists.
        IsMediaBrowserVisible = ReadSettingFromXml(Of Boolean)(x, "isMediaBrowserVisible", False)
        IsPlaylistsVisible = ReadSettingFromXml(Of Boolean)(x, "isPlaylistsVisible", False)
        ShowViewModeOptions = ReadSettingFromXml(Of Boolean)(x, "showViewModeOptions", True)

        ' Colours fall back to the view model's current values, but zoom falls back to 100
        ' whatever it was before.
        If ViewModel IsNot Nothing Then
            With ViewModel
                .ItemBackColor = ReadSettingFromXml(Of System.Windows.Media.Color)(x, "itemBackColor", .ItemBackColor)
                .ItemForeColor = ReadSettingFromXml(Of System.Windows.Media.Color)(x, "itemForeColor", .ItemForeColor)
                .ItemBorderColor = ReadSettingFromXml(Of System.Windows.Media.Color)(x, "itemBorderColor", .ItemBorderColor)
                .SelectedItemBackColor = ReadSettingFromXml(Of System.Windows.Media.Color)(x, "selectedItemBackColor", .SelectedItemBackColor)
                .SelectedItemForeColor = ReadSettingFromXml(Of System.Windows.Media.Color)(x, "selectedItemForeColor", .SelectedItemForeColor)
                .SelectedItemBorderColor = ReadSettingFromXml(Of System.Windows.Media.Color)(x, "selectedItemBorderColor", .SelectedItemBorderColor)
                .HeaderBackColor = ReadSettingFromXml(Of System.Windows.Media.Color)(x, "headerBackColor", .HeaderBackColor)
                .HeaderForeColor = ReadSettingFromXml(Of System.Windows.Media.Color)(x, "headerForeColor", .HeaderForeColor)

                .ZoomLevel = ReadSettingFromXml(Of Integer)(x, "zoomLevel", 100)
            End With
        End If

        Return True
    End Function

    Public Function GetXml() As XElement Implements IViewTile.GetXml
        ' Element names match the keys SetXml reads, so saved layouts load back unchanged.
        Dim ret As XElement = New XElement("APView")
        ret.Add("")
        ret.Add(ToXElement(IsDashboardPlayerVisible, "isDashboardPlayerVisible"))
        ret.Add(ToXElement(IsDashboardStatusVisible, "isDashboardStatusVisible"))
        ret.Add(ToXElement(IsMediaBrowserVisible, "isMediaBrowserVisible"))
        ret.Add(ToXElement(IsPlaylistsVisible, "isPlaylistsVisible"))
        ret.Add(ToXElement(ShowViewModeOptions, "showViewModeOptions"))

        ' Requires ViewModel to be set.
        ret.Add(ToXElement(ViewModel.ItemBackColor, "itemBackColor"))
        ret.Add(ToXElement(ViewModel.ItemForeColor, "itemForeColor"))
        ret.Add(ToXElement(ViewModel.ItemBorderColor, "itemBorderColor"))
        ret.Add(ToXElement(ViewModel.SelectedItemBackColor, "selectedItemBackColor"))
        ret.Add(ToXElement(ViewModel.SelectedItemForeColor, "selectedItemForeColor"))
        ret.Add(ToXElement(ViewModel.SelectedItemBorderColor, "selectedItemBorderColor"))
        ret.Add(ToXElement(ViewModel.HeaderBackColor, "headerBackColor"))
        ret.Add(ToXElement(ViewModel.HeaderForeColor, "headerForeColor"))

        ret.Add(ToXElement(ViewModel.ZoomLevel, "zoomLevel"))

        Return ret
    End Function

    ''' <summary>
    ''' The start, restart and stop lifecycle hooks take no action for this tile.
    ''' </summary>
    Public Sub StartTile() Implements IViewTileDatabase.StartTile
    End Sub

    Public Sub RestartTile() Implements IViewTileDatabase.RestartTile
    End Sub

    Public Sub StopTile(unloading As Boolean) Implements IViewTileDatabase.StopTile
    End Sub

    ''' <summary>
    ''' Stores the browser's selected media ID so the next Loaded can browse back to it. It returns
    ''' silently when the browser or the preference chain is missing.
    ''' </summary>
    Public Sub ProcessUserLoggingOut() Implements IViewTileDatabase.ProcessUserLoggingOut
        If MediaBrowser?.ViewModel Is Nothing Then Return
        Dim padPreferences = ViewModel?.Context?.MyriadDatabase?.CurrentUser?.Preferences?.Pad
        If padPreferences Is Nothing Then Return
        padPreferences.AutoPlayerMediaBrowserLastMediaId = MediaBrowser.ViewModel.SelectedMediaId
    End Sub

    Public ReadOnly Property MetricsWatcher As ViewWatcher Implements IViewTileDatabase.MetricsWatcher
        Get
            Return _MetricsWatcher
        End Get
    End Property

    Public ReadOnly Property TileTitle As String Implements IViewTileDatabase.TileTitle
        Get
            Return My.Resources.PlayoutStringResources.AutoplayerviewText
        End Get
    End Property

    Public ReadOnly Property HasRibbon As Boolean Implements IViewTileDatabase.HasRibbon
        Get
            Return True
        End Get
    End Property

    ''' <summary>
    ''' Only stored here; nothing in this class reads it.
    ''' </summary>
    Public Property IsRibbonMinimised As Boolean Implements IViewTileDatabase.IsRibbonMinimised

    ''' <summary>
    ''' Held on the view model's Context: the getter gives Nothing and the setter is ignored while
    ''' there is no Context.
    ''' </summary>
    Public Property SharedSettings As SharedSettings Implements IViewTileDatabase.SharedSettings, IViewAutoPlayer.SharedSettings
        Get
            Return ViewModel?.Context?.SharedSettings
        End Get
        Set(value As SharedSettings)
            If ViewModel?.Context IsNot Nothing Then ViewModel.Context.SharedSettings = value
        End Set
    End Property

    Private WithEvents _CurrentUser As MyriadUser
    Public Property CurrentUser As MyriadUser Implements IViewTileDatabase.CurrentUser
        Get
            Return _CurrentUser
        End Get
        Set(value As MyriadUser)
            ' A reference comparison, so only a different user object raises the notification.
            If value IsNot _CurrentUser Then
                _CurrentUser = value
                NotifyPropertyChanged(NameOf(CurrentUser))
            End If
        End Set
    End Property

    Public Property MyriadDatabase As MyriadDatabase Implements IViewTileDatabase.MyriadDatabase
        Get
            Return ViewModel?.Context?.MyriadDatabase
        End Get
        Set(value As MyriadDatabase)
            ' Without a Context the database, media reference and watcher are all left unchanged.
            If ViewModel?.Context IsNot Nothing Then
                ViewModel.Context.MyriadDatabase = value
                _MyriadMedia = value?.Media
                InitialiseFileWatcher()
            End If
        End Set
    End Property

    Private _appCallback As IAppCallback
    Public Property AppCallback As IAppCallback Implements IViewTileDatabase.AppCallback
        Get
            Return _appCallback
        End Get
        Set(value As IAppCallback)
            _appCallback = value
        End Set
    End Property

    ''' <summary>
    ''' The selected playlist info object itself is the drag payload, offered as a copy.
    ''' </summary>
    Public Sub StartDrag(dragInfo As IDragInfo) Implements IDragSource.StartDrag
        dragInfo.Data = PlaylistsListView.SelectedItem
        dragInfo.Effects = DragDropEffects.Copy
    End Sub

    ''' <summary>
    ''' Uses the same rule as CanDeletePlaylist: a drag needs a selected playlist.
    ''' </summary>
    Public Function CanStartDrag(dragInfo As IDragInfo) As Boolean Implements IDragSource.CanStartDrag
        Return PlaylistsListView?.SelectedItem IsNot Nothing
    End Function

    Public Sub Dropped(dropInfo As IDropInfo) Implements IDragSource.Dropped
        ' Do nothing
    End Sub

    Public Sub DragDropOperationFinished(operationResult As DragDropEffects, dragInfo As IDragInfo) Implements IDragSource.DragDropOperationFinished
    End Sub

    Public Sub DragCancelled() Implements IDragSource.DragCancelled
    End Sub

    ''' <summary>
    ''' The exception is recorded in metrics, and False reports it as not handled to the drag-drop
    ''' library.
    ''' </summary>
    Public Function TryCatchOccurredException(exception As Exception) As Boolean Implements IDragSource.TryCatchOccurredException
        MetricsWatcher?.TrackException(exception, Nothing, Nothing, Nothing)
        Return False
    End Function

    ''' <summary>
    ''' The full path of the changed file is forwarded, and the work is awaited inside an Async Sub
    ''' handler.
    ''' </summary>
    Private Async Sub _playlistFileWatcher_Changed(sender As Object, e As FileSystemEventArgs) Handles _playlistFileWatcher.Changed
        Await ViewModel.Context.ScheduleItems.OnPlaylistFileChangedAsync(e.FullPath)
    End Sub

    Private Sub _playlistFileWatcher_Created(sender As Object, e As FileSystemEventArgs) Handles _playlistFileWatcher.Created
        ' A creation passes no path; ScheduleItems is only told that a file appeared.
        ViewModel.Context.ScheduleItems.OnPlaylistFileCreated()
    End Sub

    Private Sub _playlistFileWatcher_Deleted(sender As Object, e As FileSystemEventArgs) Handles _playlistFileWatcher.Deleted
        ' A deletion passes the full path of the removed file.
        ViewModel.Context.ScheduleItems.OnPlaylistFileDeleted(e.FullPath)
    End Sub

    Private Async Sub _playlistFileWatcher_Renamed(sender As Object, e As RenamedEventArgs) Handles _playlistFileWatcher.Renamed
        ' A rename passes the old and new file names rather than full paths.
        Await ViewModel.Context.ScheduleItems.OnPlaylistFileRenamedAsync(e.OldName, e.Name)
    End Sub

    Private Sub PlaylistsListView_SelectionChanged(sender As Object, e As SelectionChangeEventArgs) Handles PlaylistsListView.SelectionChanged
        ' Re-evaluates whether Delete is enabled for the new selection.
        DeletePlaylistCommand.RaiseCanExecuteChanged()
    End Sub

    ''' <summary>
    ''' Raised from AutoPlayerListedView_RequestSelectItemInMediaBrowser with a media-selected
    ''' message.
    ''' </summary>
    Public Event SendEventNotification As IViewTileNotification.SendEventNotificationEventHandler Implements IViewTileNotification.SendEventNotification

    Private WithEvents _EventSubscriber As New EventSubscriber
    Public ReadOnly Property EventSubscriber As EventSubscriber Implements IViewTileNotification.EventSubscriber
        Get
            Return _EventSubscriber
        End Get
    End Property

    Private Async Sub PlaylistsListView_MouseDoubleClick(sender As Object, e As MouseButtonEventArgs) Handles PlaylistsListView.MouseDoubleClick
        Dim playlist As AutoPlayerPlaylistInfo = TryCast(PlaylistsListView?.SelectedItem, AutoPlayerPlaylistInfo)
        If playlist Is Nothing Then Return

        ' The dialog is set up the same way as in CreatePlaylist but is loaded with the selected
        ' playlist before being shown.
        Dim dlgCreatePlaylist As New APPlaylistWindow With {.ViewModel = ViewModel, .Owner = HelperWpf.FindParent(Of Window)(Me)}
        HelperWpf.CenterOverElement(dlgCreatePlaylist, Me)

        Await dlgCreatePlaylist.EditPadAsync(playlist.Path)
        ' ShowDialog blocks until the dialog closes, so the schedule update and playlist reread
        ' below see the file as it was left after editing.
        dlgCreatePlaylist.ShowDialog()
        Await ViewModel.Context.ScheduleItems.UpdateItemsFromPadAsync(playlist.Path)
        Await ViewModel.ReadPlaylistsAsync
    End Sub

    Private Async Sub MainTabControl_SelectionChanged(sender As Object, e As RadSelectionChangedEventArgs) Handles MainTabControl.SelectionChanged
        ' Only a selection that adds the playlists tab rereads the list; other tab changes return
        ' at once.
        If e.AddedItems.OfType(Of RadTabItem).FirstOrDefault IsNot PlaylistsTabItem Then Return
        ' The wait cursor stays for the duration of the awaited read and is cleared when the Using
        ' block exits.
        Using New WaitCursor()
            Await ViewModel.ReadPlaylistsAsync
        End Using
    End Sub
End Class
