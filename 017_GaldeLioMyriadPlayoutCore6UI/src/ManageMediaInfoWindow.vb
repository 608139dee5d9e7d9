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

    ''' <summary>
    ''' Every command field is created before InitializeComponent, because setters such as
    ''' SelectedArtistSelectedArtistGroup and ArtistExternalInfoSaveNeeded call
    ''' RaiseCanExecuteChanged on these fields directly and would throw on Nothing if a binding
    ''' assigned them during component loading. A predicate is re-read only when a setter raises
    ''' CanExecuteChanged.
    ''' </summary>
    Public Sub New()
        ' Created signalled, so any wait on it returns at once until code resets it.
        _VisibleArtistsAvailable = New ManualResetEventSlim(True)
        ' Refresh is offered only when no operation is marked busy and a database has been
        ' assigned. The IsBusy setter re-queries this predicate whenever the flag flips.
        _RefreshResultsCommand = New Prism.Commands.DelegateCommand(AddressOf RefreshResults, Function() Not IsBusy AndAlso MyriadDatabase IsNot Nothing)
        ' The parameter is the group the artist is removed from, and both it and SelectedArtist
        ' must be present. The SelectedArtistSelectedArtistGroup setter re-queries this command.
        _RemoveSelectedArtistFromArtistGroupCommand = New Prism.Commands.DelegateCommand(Of ArtistGroupInfo)(AddressOf RemoveSelectedArtistFromArtistGroup, Function(item) item IsNot Nothing AndAlso SelectedArtist IsNot Nothing)
        ' Built without a predicate, so it is always executable. ShowSelectedArtistArtistGroup
        ' returns when no group is chosen.
        _SelectedArtistArtistGroupsDoubleClickCommand = New Prism.Commands.DelegateCommand(Of Object)(AddressOf ShowSelectedArtistArtistGroup)
        ' Save is enabled only after one of the four external-info setters has marked a pending
        ' change, and only while an artist is selected.
        _SaveArtistExternalInfoCommand = New Prism.Commands.DelegateCommand(AddressOf SaveArtistExternalInfo, Function() ArtistExternalInfoSaveNeeded AndAlso SelectedArtist IsNot Nothing)
        ' Both edit commands use EditSelectedMediaItem, one for the artist media list and one for
        ' the item-title media list. Each has its own field, so each can be re-queried on its own.
        _EditSelectedMediaItemCommand = New Prism.Commands.DelegateCommand(Of MediaItem)(AddressOf EditSelectedMediaItem, Function(item) item IsNot Nothing)
        ' Ignores its parameter and always edits SelectedArtistSelectedMediaItem. It has no
        ' predicate, so the Nothing check in EditSelectedMediaItem covers a double-click with no
        ' item selected.
        _HandleSearchResultsDoubleClickCommand = New Prism.Commands.DelegateCommand(Of Object)(Sub(o) EditSelectedMediaItem(SelectedArtistSelectedMediaItem))
        _RenameArtistCommand = New Prism.Commands.DelegateCommand(AddressOf RenameArtistAsync, Function() SelectedArtist IsNot Nothing)
        ' Commands built without a predicate are executable at all times, including while IsBusy
        ' is set. This applies to this one and to the delete-unused, title-case, add, import and
        ' download commands.
        _AddArtistCommand = New Prism.Commands.DelegateCommand(AddressOf AddArtist)
        ' Enabled by a single focused artist or by a multi-selection list holding at least one
        ' entry. For example, no focused artist and an empty list give False OrElse 0 > 0, so the
        ' command is disabled.
        _DeleteArtistsCommand = New Prism.Commands.DelegateCommand(AddressOf DeleteArtists, Function() SelectedArtist IsNot Nothing OrElse SelectedArtists?.Count > 0)
        _DeleteUnusedArtistsCommand = New Prism.Commands.DelegateCommand(AddressOf DeleteUnusedArtistsAsync)
        ' Merging needs at least two selected artists. A list of 2 gives 2 > 1 and enables it; a
        ' list of 1 does not.
        _MergeArtistsCommand = New Prism.Commands.DelegateCommand(AddressOf MergeArtistsAsync, Function() SelectedArtists?.Count > 1)
        _TitleCaseArtistsCommand = New Prism.Commands.DelegateCommand(AddressOf TitleCaseArtistsAsync)
        ' The history report depends on the single focused artist, not on the multi-selection
        ' list.
        _RunArtistHistoryReportCommand = New Prism.Commands.DelegateCommand(AddressOf RunArtistHistoryReport, Function() SelectedArtist IsNot Nothing)
        _AddArtistGroupCommand = New Prism.Commands.DelegateCommand(AddressOf AddArtistGroup)
        _DeleteArtistGroupCommand = New Prism.Commands.DelegateCommand(Of ArtistGroupInfo)(AddressOf DeleteArtistGroup, Function(item) item IsNot Nothing)
        ' Takes the group as its parameter, with the same Nothing check as the delete command.
        _RestoreArtistGroupCommand = New Prism.Commands.DelegateCommand(Of ArtistGroupInfo)(AddressOf RestoreArtistGroupAsync, Function(item) item IsNot Nothing)
        _RenameArtistGroupCommand = New Prism.Commands.DelegateCommand(AddressOf RenameArtistGroupAsync, Function() SelectedArtistGroup IsNot Nothing)
        _SelectedArtistGroupsArtistDoubleClickCommand = New Prism.Commands.DelegateCommand(Of Object)(AddressOf ShowSelectedArtistGroupArtist)
        ' Needs both the member passed as the parameter and a selected group. The
        ' SelectedArtistGroupArtist setter re-queries it.
        _RemoveArtistFromGroupCommand = New Prism.Commands.DelegateCommand(Of ArtistInfo)(AddressOf RemoveArtistFromGroup, Function(item) item IsNot Nothing AndAlso SelectedArtistGroup IsNot Nothing)
        _ImportArtistGroupsCommand = New Prism.Commands.DelegateCommand(AddressOf ImportArtistGroups)
        ' Export and rename both need SelectedArtistGroup, and that property's setter re-queries
        ' every command.
        _ExportSelectedArtistGroupsCommand = New Prism.Commands.DelegateCommand(AddressOf ExportSelectedArtistGroups, Function() SelectedArtistGroup IsNot Nothing)
        _DownloadArtistGroupsCommand = New Prism.Commands.DelegateCommand(AddressOf DownloadArtistGroupsAsync)
        _EditSelectedTitleMediaItemCommand = New Prism.Commands.DelegateCommand(Of MediaItem)(AddressOf EditSelectedMediaItem, Function(item) item IsNot Nothing)
        ' Only a single focused title enables rename; a multi-selection alone does not.
        _RenameItemTitleCommand = New Prism.Commands.DelegateCommand(AddressOf RenameItemTitleAsync, Function() SelectedItemTitle IsNot Nothing)
        _AddItemTitleCommand = New Prism.Commands.DelegateCommand(AddressOf AddItemTitle)
        ' Same rule as DeleteArtistsCommand, applied to item titles: a focused title or at least
        ' one entry in SelectedItemTitles.
        _DeleteItemTitlesCommand = New Prism.Commands.DelegateCommand(AddressOf DeleteItemTitles, Function() SelectedItemTitle IsNot Nothing OrElse SelectedItemTitles?.Count > 0)
        _DeleteUnusedItemTitlesCommand = New Prism.Commands.DelegateCommand(AddressOf DeleteUnusedItemTitlesAsync)

        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Declared as an Async Sub, so StartTile and the refresh command start it and return at once.
    ''' Nothing awaits its completion, and an exception escaping it is raised on the calling
    ''' synchronisation context rather than returned to a caller.
    ''' </summary>
    Private Async Sub RefreshResults()
        ' The wait cursor lasts across every await in the block. It is released when the block is
        ' left, whether normally or by an exception.
        Using cursor As New WaitCursor
            ' Groups are read before artists, and AndAlso stops at the first False. If the group
            ' read fails, artists are not read and the visible list is not rebuilt, so the
            ' previous _AllArtists stays in place. Item titles are reloaded on the next line
            ' either way.
            If Await UpdateAllArtistGroupsAsync() AndAlso Await UpdateAllArtistsAsync() Then Await UpdateVisibleArtistsAsync()
            Await ReloadItemTitlesAsync()
        End Using
    End Sub

    ''' <summary>
    ''' Reads every artist into _AllArtists. False when the read fails; the message has been shown.
    ''' </summary>
    Private Async Function UpdateAllArtistsAsync() As Task(Of Boolean)
        Try
            ' Reads with ArtistViewTypeEnum.All rather than the current ArtistViewType, so the
            ' cached list is the same whichever artist view is chosen.
            Dim readAllArtistsResult = Await MyriadDatabase.Media.ReadAllArtistsAsync(ArtistViewTypeEnum.All)
            ' This is a string comparison that is True for any non-empty message. If the result
            ' object itself is Nothing, ?. yields Nothing, which compares as not greater than "".
            ' The code then goes on, and the assignment below falls back to an empty list.
            If readAllArtistsResult?.FailOrExceptionMessage() > "" Then
                ' The box shows the result's own ToString text; the format string adds nothing
                ' around it.
                MessageBox.Show(String.Format("{0}", readAllArtistsResult.ToString()), ___BRGeneral.GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
                Return False
            End If
            ' A Nothing result object and a Nothing Result property both yield an empty list, so
            ' after a True return _AllArtists is never Nothing.
            _AllArtists = If(readAllArtistsResult?.Result, New List(Of ArtistInfo))
            Return True
        Catch ex As Exception
            ' An exception from the read is reported through ReportError and turned into False.
            ' RefreshResults then skips rebuilding the visible artists.
            ReportError(My.Resources.PlayoutStringResources.ReadingListArtistsFromDatabaseText, ex, False)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Reads the artist groups with their members; deleted groups only when ShowDeletedItems is set.
    ''' </summary>
    Private Async Function UpdateAllArtistGroupsAsync() As Task(Of Boolean)
        ' There is no Try block here, unlike the artist and item-title readers. An exception from
        ' this read therefore propagates to the awaiting RefreshResults instead of becoming False.
        Dim readAllArtistGroupsResult = Await MyriadDatabase.Media.ReadAllArtistGroupsAsync(ShowDeletedItems, True)
        If readAllArtistGroupsResult?.FailOrExceptionMessage() > "" Then
            MessageBox.Show(String.Format("{0}", readAllArtistGroupsResult.ToString()), ___BRGeneral.GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
            Return False
        End If
        ' A new collection instance is assigned, so the ArtistGroups setter sees a different
        ' reference and notifies. SelectedArtistArtistGroups was derived from the earlier groups
        ' and is not rebuilt here; it changes only when SelectedArtist changes.
        ArtistGroups = New ObservableCollection(Of ArtistGroupInfo)(If(readAllArtistGroupsResult?.Result, New List(Of ArtistGroupInfo)))
        Return True
    End Function

    ''' <summary>
    ''' Reads every item title into _AllItemTitles. False when the read fails; the message has been shown.
    ''' </summary>
    Private Async Function UpdateAllItemTitlesAsync() As Task(Of Boolean)
        Try
            ' Reads with MediaFieldInUseEnum.All rather than ItemTitleViewType, so the cached list
            ' is the same whichever title view is chosen.
            Dim itemTitlesResult = Await MyriadDatabase.Media.ReadAllItemTitlesAsync(MyriadMedia.MediaFieldInUseEnum.All)
            If itemTitlesResult?.FailOrExceptionMessage() > "" Then
                MessageBox.Show(String.Format("{0}", itemTitlesResult.ToString()), ___BRGeneral.GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
                Return False
            End If
            ' Same fallback as for artists. After a True return, _AllItemTitles holds a list,
            ' which is empty when the read returned none.
            _AllItemTitles = If(itemTitlesResult?.Result, New List(Of ItemTitleInfo))
            Return True
        Catch ex As Exception
            ReportError(My.Resources.PlayoutStringResources.ReadingListItemtitlesFromDatabaseText, ex, False)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' The edit request carries only the item's MediaId; handlers of EditItem receive no MediaItem
    ''' object.
    ''' </summary>
    Private Sub EditSelectedMediaItem(item As MediaItem)
        ' Needed because the search-results double-click command has no predicate and passes
        ' SelectedArtistSelectedMediaItem, which can be Nothing.
        If item Is Nothing Then Return
        RaiseEvent EditItem(Me, New IViewTileEditable.EditMediaIdEventArgs(item.MediaId))
    End Sub

    ''' <summary>
    ''' The double-click parameter is ignored; navigation uses SelectedArtistSelectedArtistGroup
    ''' instead.
    ''' </summary>
    Private Sub ShowSelectedArtistArtistGroup(o As Object)
        If SelectedArtistSelectedArtistGroup Is Nothing Then Return
        ' The view is switched first and the group selected second. The group setter therefore
        ' re-queries every command only after the artist-groups view is already set.
        ViewType = ViewTypeEnum.ArtistGroups
        SelectedArtistGroup = SelectedArtistSelectedArtistGroup
    End Sub

    Private Sub ShowSelectedArtistGroupArtist(o As Object)
        ' Ignores its parameter and works from SelectedArtistGroupArtist, returning when no member
        ' is chosen.
        If SelectedArtistGroupArtist Is Nothing Then Return
        ViewType = ViewTypeEnum.Artists
        ' The artist is looked up in _AllArtists by ArtistId because SelectedArtist compares
        ' values with Equals, and the group's member object may be a different instance. For
        ' ArtistId 7, the _AllArtists entry with ArtistId 7 is selected. When _AllArtists is
        ' Nothing or has no match, the group's own member object is used.
        SelectedArtist = If(_AllArtists?.FirstOrDefault(Function(a) a.ArtistId = SelectedArtistGroupArtist.ArtistId), SelectedArtistGroupArtist)
    End Sub

#End Region

#Region "Properties"

    ''' <summary>
    ''' Created once by the property initializer, with this window passed in, before the rest of the
    ''' constructor body runs.
    ''' </summary>
    Public ReadOnly Property MetricsWatcher As ViewWatcher = New ViewWatcher(Me) Implements IViewTileEditable.MetricsWatcher

    ''' <summary>
    ''' Only the constructor or an initializer can assign this read-only property. The constructor
    ''' shown sets neither this nor HasRibbon, so they read Nothing and False.
    ''' </summary>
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

    ''' <summary>
    ''' Starts the refresh and returns without waiting, so the tile counts as started while the
    ''' database reads are still running.
    ''' </summary>
    Public Sub StartTile() Implements IViewTile.StartTile
        RefreshResults()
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

    ''' <summary>
    ''' Empty: logging out leaves the loaded lists, the selections and CurrentUser as they are.
    ''' </summary>
    Public Sub ProcessUserLoggingOut() Implements IViewTile.ProcessUserLoggingOut
    End Sub

    ''' <summary>
    ''' A tile can lock to a particular station. In this case only the defined 
    ''' station can be selected and edited. The values insert the station Id.
    ''' The values -1 for no lock,  -2 for lock to the same station as the application window,
    ''' -3 for lock to the station of the module/folder. 
    ''' </summary>
    Public Property LockToStationId As Integer Implements IViewTileEditable.LockToStationId

    Public Property StationId As Integer Implements IViewTileEditable.StationId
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

    ''' <summary>
    ''' A plain auto-property, so assigning it raises no PropertyChanged, unlike StationId.
    ''' </summary>
    Public Property AttributesStationId As Integer Implements IViewTileEditable.AttributesStationId

    Public Property MyriadDatabase As MyriadDatabase Implements IViewTileEditable.MyriadDatabase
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
                ' Only PropertyChanged is raised here. RefreshResultsCommand, whose predicate
                ' reads this property, is re-queried only when IsBusy flips or a selection setter
                ' raises every CanExecuteChanged.
                NotifyPropertyChanged("MyriadDatabase")
            End If
        End Set
    End Property
    Private _MyriadDatabase As MyriadDatabase

    Public Property AppCallback As IAppCallback Implements IViewTileEditable.AppCallback

#End Region

#Region "IViewTileEditable"

    ''' <summary>
    ''' Raised by EditSelectedMediaItem for both the artist media list and the item-title media
    ''' list.
    ''' </summary>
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
            ' Changing this only notifies. The group list is re-read with the new value the next
            ' time UpdateAllArtistGroupsAsync runs through RefreshResults.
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
    ''' <summary>
    ''' Read-only, so every binding receives the instance created in the constructor.
    ''' </summary>
    Public ReadOnly Property RefreshResultsCommand As Prism.Commands.DelegateCommand
        Get
            Return _RefreshResultsCommand
        End Get
    End Property

#End Region

#Region "ViewType"

    Private _ShowArtistGroups As Boolean
    Public Property ShowArtistGroups As Boolean
        Get
            Return _ShowArtistGroups
        End Get
        Set(value As Boolean)
            ' Equals here is the shared Object.Equals on boxed values, so assigning the current
            ' value counts as no change.
            If Not Equals(_ShowArtistGroups, value) Then
                _ShowArtistGroups = value
                NotifyPropertyChanged("ShowArtistGroups")
            End If
        End Set
    End Property
    Private _ViewType As ViewTypeEnum
    Public Property ViewType As ViewTypeEnum
        Get
            Return _ViewType
        End Get
        Set(value As ViewTypeEnum)
            ' Both double-click navigations set this just before they change the selection in the
            ' target view.
            If Not Equals(_ViewType, value) Then
                _ViewType = value
                NotifyPropertyChanged("ViewType")
            End If
        End Set
    End Property

#End Region

#Region "Media Info Type"

#Region "Artists"

    ''' <summary>
    ''' Nothing until the first successful UpdateAllArtistsAsync; ShowSelectedArtistGroupArtist
    ''' allows for that with ?.
    ''' </summary>
    Private _AllArtists As List(Of ArtistInfo)
    ''' <summary>
    ''' Unlike the full List above, this ObservableCollection raises collection-change events.
    ''' Only changes made here reach bound views; editing the List alone does not.
    ''' </summary>
    Private _VisibleArtists As ObservableCollection(Of ArtistInfo)
    Public Property VisibleArtists As ObservableCollection(Of ArtistInfo)
        Get
            Return _VisibleArtists
        End Get
        Set(value As ObservableCollection(Of ArtistInfo))
            ' Equals compares collection references, so assigning the same instance does not
            ' notify. Edits inside the collection reach views through its own collection events
            ' instead.
            If Not Equals(_VisibleArtists, value) Then
                _VisibleArtists = value
                NotifyPropertyChanged("VisibleArtists")
            End If
        End Set
    End Property
    Private _ArtistViewType As ArtistViewTypeEnum
    Public Property ArtistViewType As ArtistViewTypeEnum
        Get
            Return _ArtistViewType
        End Get
        Set(value As ArtistViewTypeEnum)
            If Not Equals(_ArtistViewType, value) Then
                _ArtistViewType = value
                NotifyPropertyChanged("ArtistViewType")
                ' The task goes into an unused local and is not awaited. The setter returns before
                ' the visible list is rebuilt, and an exception inside the task is not seen here.
                Dim t = UpdateVisibleArtistsAsync()
            End If
        End Set
    End Property
    ''' <summary>
    ''' ReadOnly lets this be assigned only during construction, so every waiter and signaller
    ''' always shares the same event instance.
    ''' </summary>
    Private ReadOnly _VisibleArtistsAvailable As ManualResetEventSlim
    Private _SelectedArtist As ArtistInfo
    Public Property SelectedArtist As ArtistInfo
        Get
            Return _SelectedArtist
        End Get
        Set(value As ArtistInfo)
            If Not Equals(_SelectedArtist, value) Then
                _SelectedArtist = value
                NotifyPropertyChanged("SelectedArtist")
                ' Rebuilt from the groups loaded at this moment. With value Nothing, the predicate
                ' is False for every group and the collection is empty; with no groups loaded, the
                ' fallback is an empty sequence. For an artist with ArtistId 7, only groups whose
                ' ContainsArtist(7) is True are kept.
                SelectedArtistArtistGroups = New ObservableCollection(Of ArtistGroupInfo)(If(_ArtistGroups?.Where(Function(g) value IsNot Nothing AndAlso g.ContainsArtist(value.ArtistId)), Enumerable.Empty(Of ArtistGroupInfo)()))
                ' The media-item and artist-information reloads both start without awaiting and
                ' run side by side. The setter returns before either finishes, so the media list
                ' and external fields fill in after the selection has already changed.
                Dim t1 = UpdateArtistMediaItemsResultsAsync()
                Dim t2 = UpdateArtistInformationAsync()
                ' Rename, delete, history-report and save predicates all read SelectedArtist, so
                ' every command is re-queried after the new value is stored.
                HelperWpf.RaiseAllDelegateCommandCanExecutes(Me)
            End If
        End Set
    End Property
    Private _SelectedArtistArtistGroups As ObservableCollection(Of ArtistGroupInfo)
    Public Property SelectedArtistArtistGroups As ObservableCollection(Of ArtistGroupInfo)
        Get
            Return _SelectedArtistArtistGroups
        End Get
        Set(value As ObservableCollection(Of ArtistGroupInfo))
            If Not Equals(_SelectedArtistArtistGroups, value) Then
                _SelectedArtistArtistGroups = value
                NotifyPropertyChanged("SelectedArtistArtistGroups")
            End If
        End Set
    End Property
    Private _SelectedArtistSelectedArtistGroup As ArtistGroupInfo
    Public Property SelectedArtistSelectedArtistGroup As ArtistGroupInfo
        Get
            Return _SelectedArtistSelectedArtistGroup
        End Get
        Set(value As ArtistGroupInfo)
            If Not Equals(_SelectedArtistSelectedArtistGroup, value) Then
                _SelectedArtistSelectedArtistGroup = value
                NotifyPropertyChanged("SelectedArtistSelectedArtistGroup")
                ' Only the remove command is re-queried; its predicate tests its parameter and
                ' SelectedArtist.
                _RemoveSelectedArtistFromArtistGroupCommand.RaiseCanExecuteChanged()
            End If
        End Set
    End Property
    Private _RemoveSelectedArtistFromArtistGroupCommand As Prism.Commands.DelegateCommand(Of ArtistGroupInfo)
    Public ReadOnly Property RemoveSelectedArtistFromArtistGroupCommand As Prism.Commands.DelegateCommand(Of ArtistGroupInfo)
        Get
            Return _RemoveSelectedArtistFromArtistGroupCommand
        End Get
    End Property
    Private _SelectedArtistArtistGroupsDoubleClickCommand As Prism.Commands.DelegateCommand(Of Object)
    Public ReadOnly Property SelectedArtistArtistGroupsDoubleClickCommand As Prism.Commands.DelegateCommand(Of Object)
        Get
            Return _SelectedArtistArtistGroupsDoubleClickCommand
        End Get
    End Property
    ''' <summary>
    ''' Any of the four external-info setters turns this on; none of them clears it.
    ''' </summary>
    Private _ArtistExternalInfoSaveNeeded As Boolean
    Public Property ArtistExternalInfoSaveNeeded As Boolean
        Get
            Return _ArtistExternalInfoSaveNeeded
        End Get
        Set(value As Boolean)
            If Not Equals(_ArtistExternalInfoSaveNeeded, value) Then
                _ArtistExternalInfoSaveNeeded = value
                NotifyPropertyChanged("ArtistExternalInfoSaveNeeded")
                ' Re-queries the save command, whose predicate reads this flag, each time the flag
                ' flips.
                _SaveArtistExternalInfoCommand.RaiseCanExecuteChanged()
            End If
        End Set
    End Property
    Private _ArtistWikipedia As String
    Public Property ArtistWikipedia As String
        Get
            Return _ArtistWikipedia
        End Get
        Set(value As String)
            ' Equals on two strings compares text, but Nothing and "" count as different.
            ' Replacing Nothing with "" therefore marks a save as needed.
            If Not Equals(_ArtistWikipedia, value) Then
                _ArtistWikipedia = value
                NotifyPropertyChanged("ArtistWikipedia")
                ' The setter cannot tell a user edit from a programmatic fill. Loading values into
                ' these properties sets the save flag too, unless the loader clears it afterwards.
                ArtistExternalInfoSaveNeeded = True
            End If
        End Set
    End Property
    Private _ArtistBlueskyHandle As String
    Public Property ArtistBlueskyHandle As String
        Get
            Return _ArtistBlueskyHandle
        End Get
        Set(value As String)
            If Not Equals(_ArtistBlueskyHandle, value) Then
                _ArtistBlueskyHandle = value
                NotifyPropertyChanged("ArtistBlueskyHandle")
                ' Same rule as ArtistWikipedia: any real change marks the external info as needing
                ' a save.
                ArtistExternalInfoSaveNeeded = True
            End If
        End Set
    End Property
    Private _ArtistInstagram As String
    Public Property ArtistInstagram As String
        Get
            Return _ArtistInstagram
        End Get
        Set(value As String)
            If Not Equals(_ArtistInstagram, value) Then
                _ArtistInstagram = value
                NotifyPropertyChanged("ArtistInstagram")
                ArtistExternalInfoSaveNeeded = True
            End If
        End Set
    End Property
    Private _ArtistTwitter As String
    Public Property ArtistTwitter As String
        Get
            Return _ArtistTwitter
        End Get
        Set(value As String)
            If Not Equals(_ArtistTwitter, value) Then
                _ArtistTwitter = value
                NotifyPropertyChanged("ArtistTwitter")
                ArtistExternalInfoSaveNeeded = True
            End If
        End Set
    End Property
    ''' <summary>
    ''' Prism's generic DelegateCommand takes only reference types or Nullable value types, so
    ''' the enum parameter is nullable. A button bound without a CommandParameter passes
    ''' Nothing.
    ''' </summary>
    Private _OpenArtistWebsiteCommand As Prism.Commands.DelegateCommand(Of ArtistExternalInfo.ExternalInfoTypesEnum?)
    Private _SaveArtistExternalInfoCommand As Prism.Commands.DelegateCommand
    Public ReadOnly Property SaveArtistExternalInfoCommand As Prism.Commands.DelegateCommand
        Get
            Return _SaveArtistExternalInfoCommand
        End Get
    End Property
    ''' <summary>
    ''' Cancelled by Dispose, where ?. skips a source that was never created.
    ''' </summary>
    Private _ReadArtistsItemsCts As CancellationTokenSource
    Private _ReadArtistInfoCts As CancellationTokenSource
    Private _SelectedArtists As List(Of ArtistInfo)
    Public Property SelectedArtists As List(Of ArtistInfo)
        Get
            Return _SelectedArtists
        End Get
        Set(value As List(Of ArtistInfo))
            ' Each SelectionChanged builds a new List, so this reference test sees a change on
            ' every grid selection event and notifies each time. This happens even when the same
            ' artists stay selected.
            If Not Equals(_SelectedArtists, value) Then
                _SelectedArtists = value
                NotifyPropertyChanged("SelectedArtists")
                ' The delete and merge predicates read this list's count, so all commands are
                ' re-queried.
                HelperWpf.RaiseAllDelegateCommandCanExecutes(Me)
            End If
        End Set
    End Property
    Private Sub ArtistsGridView_SelectionChanged(sender As Object, e As SelectionChangeEventArgs) Handles ArtistsGridView.SelectionChanged
        ' OfType drops any selected object that is not an ArtistInfo. ToList takes a snapshot, so
        ' later grid changes do not alter the stored list.
        SelectedArtists = ArtistsGridView.SelectedItems.OfType(Of ArtistInfo).ToList
    End Sub
    Private _SelectedArtistMediaItems As MediaItems
    Public Property SelectedArtistMediaItems As MediaItems
        Get
            Return _SelectedArtistMediaItems
        End Get
        Set(value As MediaItems)
            If Not Equals(_SelectedArtistMediaItems, value) Then
                _SelectedArtistMediaItems = value
                NotifyPropertyChanged("SelectedArtistMediaItems")
            End If
        End Set
    End Property
    Private _SelectedArtistSelectedMediaItem As MediaItem
    Public Property SelectedArtistSelectedMediaItem As MediaItem
        Get
            Return _SelectedArtistSelectedMediaItem
        End Get
        Set(value As MediaItem)
            If Not Equals(_SelectedArtistSelectedMediaItem, value) Then
                _SelectedArtistSelectedMediaItem = value
                NotifyPropertyChanged("SelectedArtistSelectedMediaItem")
                ' Re-queries only the artist-list edit command.
                _EditSelectedMediaItemCommand.RaiseCanExecuteChanged()
            End If
        End Set
    End Property
    Private _EditSelectedMediaItemCommand As Prism.Commands.DelegateCommand(Of MediaItem)
    Public ReadOnly Property EditSelectedMediaItemCommand As Prism.Commands.DelegateCommand(Of MediaItem)
        Get
            Return _EditSelectedMediaItemCommand
        End Get
    End Property
    Private _HandleSearchResultsDoubleClickCommand As Prism.Commands.DelegateCommand(Of Object)
    Public ReadOnly Property HandleSearchResultsDoubleClickCommand As Prism.Commands.DelegateCommand(Of Object)
        Get
            Return _HandleSearchResultsDoubleClickCommand
        End Get
    End Property
    Private _RenameArtistCommand As Prism.Commands.DelegateCommand
    Public ReadOnly Property RenameArtistCommand As Prism.Commands.DelegateCommand
        Get
            Return _RenameArtistCommand
        End Get
    End Property
    Private _AddArtistCommand As Prism.Commands.DelegateCommand
    Public ReadOnly Property AddArtistCommand As Prism.Commands.DelegateCommand
        Get
            Return _AddArtistCommand
        End Get
    End Property
    Private _DeleteArtistsCommand As Prism.Commands.DelegateCommand
    Public ReadOnly Property DeleteArtistsCommand As Prism.Commands.DelegateCommand
        Get
            Return _DeleteArtistsCommand
        End Get
    End Property
    Private _DeleteUnusedArtistsCommand As Prism.Commands.DelegateCommand
    Public ReadOnly Property DeleteUnusedArtistsCommand As Prism.Commands.DelegateCommand
        Get
            Return _DeleteUnusedArtistsCommand
        End Get
    End Property
    Private _MergeArtistsCommand As Prism.Commands.DelegateCommand
    Public ReadOnly Property MergeArtistsCommand As Prism.Commands.DelegateCommand
        Get
            Return _MergeArtistsCommand
        End Get
    End Property
    Private _TitleCaseArtistsCommand As Prism.Commands.DelegateCommand
    Public ReadOnly Property TitleCaseArtistsCommand As Prism.Commands.DelegateCommand
        Get
            Return _TitleCaseArtistsCommand
        End Get
    End Property
    Private _RunArtistHistoryReportCommand As Prism.Commands.DelegateCommand
    Public ReadOnly Property RunArtistHistoryReportCommand As Prism.Commands.DelegateCommand
        Get
            Return _RunArtistHistoryReportCommand
        End Get
    End Property

#End Region

#Region "ArtistGroups"

    Private _ArtistGroups As ObservableCollection(Of ArtistGroupInfo)
    Public Property ArtistGroups As ObservableCollection(Of ArtistGroupInfo)
        Get
            Return _ArtistGroups
        End Get
        Set(value As ObservableCollection(Of ArtistGroupInfo))
            ' The reload assigns a fresh collection each time, so this setter notifies on every
            ' successful group read.
            If Not Equals(_ArtistGroups, value) Then
                _ArtistGroups = value
                NotifyPropertyChanged("ArtistGroups")
            End If
        End Set
    End Property
    Private _AddArtistGroupCommand As Prism.Commands.DelegateCommand
    Public ReadOnly Property AddArtistGroupCommand As Prism.Commands.DelegateCommand
        Get
            Return _AddArtistGroupCommand
        End Get
    End Property
    Private _DeleteArtistGroupCommand As Prism.Commands.DelegateCommand(Of ArtistGroupInfo)
    Public ReadOnly Property DeleteArtistGroupCommand As Prism.Commands.DelegateCommand(Of ArtistGroupInfo)
        Get
            Return _DeleteArtistGroupCommand
        End Get
    End Property
    Private _RestoreArtistGroupCommand As Prism.Commands.DelegateCommand(Of ArtistGroupInfo)
    Public ReadOnly Property RestoreArtistGroupCommand As Prism.Commands.DelegateCommand(Of ArtistGroupInfo)
        Get
            Return _RestoreArtistGroupCommand
        End Get
    End Property
    Private _RenameArtistGroupCommand As Prism.Commands.DelegateCommand
    Public ReadOnly Property RenameArtistGroupCommand As Prism.Commands.DelegateCommand
        Get
            Return _RenameArtistGroupCommand
        End Get
    End Property
    Private _SelectedArtistGroup As ArtistGroupInfo
    Public Property SelectedArtistGroup As ArtistGroupInfo
        Get
            Return _SelectedArtistGroup
        End Get
        Set(value As ArtistGroupInfo)
            If Not Equals(_SelectedArtistGroup, value) Then
                _SelectedArtistGroup = value
                NotifyPropertyChanged("SelectedArtistGroup")
                ' The rename, export and remove-artist predicates all read SelectedArtistGroup, so
                ' every command is re-queried.
                HelperWpf.RaiseAllDelegateCommandCanExecutes(Me)
            End If
        End Set
    End Property
    Private _SelectedArtistGroupArtist As ArtistInfo
    Public Property SelectedArtistGroupArtist As ArtistInfo
        Get
            Return _SelectedArtistGroupArtist
        End Get
        Set(value As ArtistInfo)
            If Not Equals(_SelectedArtistGroupArtist, value) Then
                _SelectedArtistGroupArtist = value
                NotifyPropertyChanged("SelectedArtistGroupArtist")
                ' Re-queries only the remove-from-group command, whose predicate needs both its
                ' parameter and SelectedArtistGroup.
                _RemoveArtistFromGroupCommand.RaiseCanExecuteChanged()
            End If
        End Set
    End Property
    Private _SelectedArtistGroupsArtistDoubleClickCommand As Prism.Commands.DelegateCommand(Of Object)
    Public ReadOnly Property SelectedArtistGroupsArtistDoubleClickCommand As Prism.Commands.DelegateCommand(Of Object)
        Get
            Return _SelectedArtistGroupsArtistDoubleClickCommand
        End Get
    End Property
    Private _RemoveArtistFromGroupCommand As Prism.Commands.DelegateCommand(Of ArtistInfo)
    Public ReadOnly Property RemoveArtistFromGroupCommand As Prism.Commands.DelegateCommand(Of ArtistInfo)
        Get
            Return _RemoveArtistFromGroupCommand
        End Get
    End Property
    Private _ImportArtistGroupsCommand As Prism.Commands.DelegateCommand
    Public ReadOnly Property ImportArtistGroupsCommand As Prism.Commands.DelegateCommand
        Get
            Return _ImportArtistGroupsCommand
        End Get
    End Property
    Private _ExportSelectedArtistGroupsCommand As Prism.Commands.DelegateCommand
    Public ReadOnly Property ExportSelectedArtistGroupsCommand As Prism.Commands.DelegateCommand
        Get
            Return _ExportSelectedArtistGroupsCommand
        End Get
    End Property
    Private _DownloadArtistGroupsCommand As Prism.Commands.DelegateCommand
    Public ReadOnly Property DownloadArtistGroupsCommand As Prism.Commands.DelegateCommand
        Get
            Return _DownloadArtistGroupsCommand
        End Get
    End Property

#End Region

#Region "ItemTitles"

    ''' <summary>
    ''' Nothing until UpdateAllItemTitlesAsync first succeeds.
    ''' </summary>
    Private _AllItemTitles As List(Of ItemTitleInfo)
    ''' <summary>
    ''' Same split as for artists: the full List raises no change events, and only this
    ''' observable subset updates bound views.
    ''' </summary>
    Private _VisibleItemTitles As ObservableCollection(Of ItemTitleInfo)
    Public Property VisibleItemTitles As ObservableCollection(Of ItemTitleInfo)
        Get
            Return _VisibleItemTitles
        End Get
        Set(value As ObservableCollection(Of ItemTitleInfo))
            If Not Equals(_VisibleItemTitles, value) Then
                _VisibleItemTitles = value
                NotifyPropertyChanged("VisibleItemTitles")
            End If
        End Set
    End Property
    Private _ItemTitleViewType As MyriadMedia.MediaFieldInUseEnum
    Public Property ItemTitleViewType As MyriadMedia.MediaFieldInUseEnum
        Get
            Return _ItemTitleViewType
        End Get
        Set(value As MyriadMedia.MediaFieldInUseEnum)
            If Not Equals(_ItemTitleViewType, value) Then
                _ItemTitleViewType = value
                NotifyPropertyChanged("ItemTitleViewType")
                ' Same as ArtistViewType: the visible titles are rebuilt in an unawaited task, and
                ' the setter returns first.
                Dim t = UpdateVisibleItemTitlesAsync()
            End If
        End Set
    End Property
    Private _SelectedItemTitle As ItemTitleInfo
    Public Property SelectedItemTitle As ItemTitleInfo
        Get
            Return _SelectedItemTitle
        End Get
        Set(value As ItemTitleInfo)
            If Not Equals(_SelectedItemTitle, value) Then
                _SelectedItemTitle = value
                NotifyPropertyChanged("SelectedItemTitle")
                ' Starts reloading the title's media items without awaiting. Commands are then
                ' re-queried because the rename and delete predicates read SelectedItemTitle.
                Dim t = UpdateItemTitleMediaItemsResultsAsync()
                HelperWpf.RaiseAllDelegateCommandCanExecutes(Me)
            End If
        End Set
    End Property
    ''' <summary>
    ''' Cancelled by Dispose, together with the two artist read sources.
    ''' </summary>
    Private _ReadItemTitlesItemsCts As CancellationTokenSource
    Private _SelectedItemTitles As List(Of ItemTitleInfo)
    Public Property SelectedItemTitles As List(Of ItemTitleInfo)
        Get
            Return _SelectedItemTitles
        End Get
        Set(value As List(Of ItemTitleInfo))
            If Not Equals(_SelectedItemTitles, value) Then
                _SelectedItemTitles = value
                NotifyPropertyChanged("SelectedItemTitles")
                HelperWpf.RaiseAllDelegateCommandCanExecutes(Me)
            End If
        End Set
    End Property
    Private Sub ItemTitlesGridView_SelectionChanged(sender As Object, e As SelectionChangeEventArgs) Handles ItemTitlesGridView.SelectionChanged
        ' Same snapshot as for artists: a new filtered List per selection event, so
        ' SelectedItemTitles notifies on each one.
        SelectedItemTitles = ItemTitlesGridView.SelectedItems.OfType(Of ItemTitleInfo).ToList
    End Sub
    Private _SelectedItemTitleMediaItems As MediaItems
    Public Property SelectedItemTitleMediaItems As MediaItems
        Get
            Return _SelectedItemTitleMediaItems
        End Get
        Set(value As MediaItems)
            If Not Equals(_SelectedItemTitleMediaItems, value) Then
                _SelectedItemTitleMediaItems = value
                NotifyPropertyChanged("SelectedItemTitleMediaItems")
            End If
        End Set
    End Property
    Private _SelectedItemTitleSelectedMediaItem As MediaItem
    Public Property SelectedItemTitleSelectedMediaItem As MediaItem
        Get
            Return _SelectedItemTitleSelectedMediaItem
        End Get
        Set(value As MediaItem)
            If Not Equals(_SelectedItemTitleSelectedMediaItem, value) Then
                _SelectedItemTitleSelectedMediaItem = value
                NotifyPropertyChanged("SelectedItemTitleSelectedMediaItem")
                ' Re-queries only the item-title edit command.
                _EditSelectedTitleMediaItemCommand.RaiseCanExecuteChanged()
            End If
        End Set
    End Property
    Private _EditSelectedTitleMediaItemCommand As Prism.Commands.DelegateCommand(Of MediaItem)
    Public ReadOnly Property EditSelectedTitleMediaItemCommand As Prism.Commands.DelegateCommand(Of MediaItem)
        Get
            Return _EditSelectedTitleMediaItemCommand
        End Get
    End Property
    Private _RenameItemTitleCommand As Prism.Commands.DelegateCommand
    Public ReadOnly Property RenameItemTitleCommand As Prism.Commands.DelegateCommand
        Get
            Return _RenameItemTitleCommand
        End Get
    End Property
    Private _AddItemTitleCommand As Prism.Commands.DelegateCommand
    Public ReadOnly Property AddItemTitleCommand As Prism.Commands.DelegateCommand
        Get
            Return _AddItemTitleCommand
        End Get
    End Property
    Private _DeleteItemTitlesCommand As Prism.Commands.DelegateCommand
    Public ReadOnly Property DeleteItemTitlesCommand As Prism.Commands.DelegateCommand
        Get
            Return _DeleteItemTitlesCommand
        End Get
    End Property
    Private _DeleteUnusedItemTitlesCommand As Prism.Commands.DelegateCommand
    Public ReadOnly Property DeleteUnusedItemTitlesCommand As Prism.Commands.DelegateCommand
        Get
            Return _DeleteUnusedItemTitlesCommand
        End Get
    End Property
    Private _MergeItemTitlesCommand As Prism.Commands.DelegateCommand
    Private _TitleCaseItemTitlesCommand As Prism.Commands.DelegateCommand

#End Region

    Private _ImportArtistGroupsFromSelectorCommand As Prism.Commands.DelegateCommand
    Private _ImportArtistGroupsFromAutoTrackCommand As Prism.Commands.DelegateCommand

#End Region

#Region "IDisposable"

    ''' <summary>
    ''' Guards the cancel and dispose steps, so a second Dispose call skips them.
    ''' </summary>
    Private disposedValue As Boolean

    Public Sub Dispose() Implements IDisposable.Dispose
        If Not disposedValue Then
            ' Cancels any read still running; ?. skips a source that was never created.
            _ReadArtistsItemsCts?.Cancel()
            _ReadArtistInfoCts?.Cancel()
            _ReadItemTitlesItemsCts?.Cancel()
            ' After this, waiting on, setting or resetting the event throws
            ' ObjectDisposedException.
            _VisibleArtistsAvailable.Dispose()
            disposedValue = True
        End If
        ' Runs on every call, outside the guard.
        GC.SuppressFinalize(Me)
    End Sub

#End Region

End Class
