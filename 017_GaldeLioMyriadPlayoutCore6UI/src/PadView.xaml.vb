' Presents an editable pad playlist and lets the user load, save, shuffle, refresh, fill from the
' scheduler, mix down, export, send to a player or send to the scheduled log. The pad's content is
' a MediaList held inside a MediaListViewModel. The parameterless constructor creates that list
' itself; the player constructor wraps the MediaListPlayer's own list, so the pad and the player
' edit the same list. The hosting tile supplies the database, settings, user and station through
' the interface properties, and StationId and AttributesStationId pick the station used by reads,
' saves and log sends. Command availability depends on item count, whether the player's list is
' running, and RemoteMode, so list, selection and player changes re-raise CanExecute. A
' FileSystemWatcher keeps the AutoPlayer list names in step with the .cls files in a shared
' folder.
Imports System.ComponentModel
Imports System.Collections.ObjectModel
Imports System.Collections.Specialized
Imports System.IO
Imports System.Linq
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Documents
Imports System.Windows.Input
Imports System.Windows.Markup
Imports GaldeLio.Common6
Imports GaldeLio.Common6.Metrics
Imports GaldeLio.Common6.UI
Imports GaldeLio.Multimedia6.UI
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadMediaEngineCore6
Imports Microsoft.Win32
Imports Prism.Commands
Imports System.Xml.Linq
Imports System.Threading.Tasks
Imports GaldeLio.MyriadDatabaseCore6.UI
Imports GaldeLio.MyriadDatabaseCore6.UI.Media
Imports GaldeLio.MyriadDatabaseCore6.UI.Schedule
Imports GaldeLio.MyriadMediaEngineCore6.MediaEngCore
Imports Telerik.Windows.Controls
Imports GaldeLio.MyriadDatabaseCore6.Schedule
Imports GaldeLio.Multimedia6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6.Media

''' ********************************************************************************************************
''' <summary>
''' This is the main PadControl which allows users to play out iTems From a playlist
''' </summary>
''' <remarks></remarks>
''' ********************************************************************************************************
Public Class PadView
    Inherits UserControl
    Implements IViewTileDatabaseBasic,
               IViewTilePreferences,
               IViewTileStation,
               IViewRibbon,
               INotifyPropertyChanged

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Every setter in the class passes its property name as a string literal, so renaming a
    ''' property also means changing the matching literal, or bindings stop updating.
    ''' </summary>
    Protected Friend Sub NotifyPropertyChanged(propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

#Region "Interface Fields"
    ''' <summary>
    ''' The name of the tile
    ''' </summary>
    ''' <returns></returns>
    Public ReadOnly Property TileTitle As String Implements IViewTileDatabaseBasic.TileTitle
        Get
            ' The title comes from the playout string resources, so it follows the UI culture and
            ' not a fixed literal.
            Return My.Resources.PlayoutStringResources.PadText
        End Get
    End Property
    ''' <summary>
    ''' Whether the view has a ribbon
    ''' </summary>
    ''' <returns></returns>
    Public ReadOnly Property HasRibbon As Boolean Implements IViewTile.HasRibbon
        Get
            Return True
        End Get
    End Property

    ''' <summary>
    ''' Whether the ribbon is minimised
    ''' </summary>
    ''' <remarks></remarks>
    Public Property IsRibbonMinimised As Boolean Implements IViewTile.IsRibbonMinimised
        Get
            Return _IsRibbonMinimised
        End Get
        Set(ByVal Value As Boolean)
            ' The change event is raised only when the value actually differs, so setting the same
            ' value twice produces no binding traffic.
            If _IsRibbonMinimised.Equals(Value) = False Then
                _IsRibbonMinimised = Value
                NotifyPropertyChanged("IsRibbonMinimised")
            End If
        End Set
    End Property
    Private _IsRibbonMinimised As Boolean


    Public Property SharedSettings As SharedSettings Implements IViewTileDatabaseBasic.SharedSettings
        Get
            Return _SharedSettings
        End Get
        Set(ByVal Value As SharedSettings)
            ' While no settings are stored, any incoming value is taken, Nothing included. After
            ' that, Equals decides. A change rereads the AutoPlayer folder only when the lists are
            ' shown, but AutoPlayerLists is always re-announced so that bindings query the getter
            ' again, which loads the lists lazily if they are still Nothing.
            If _SharedSettings Is Nothing OrElse _SharedSettings.Equals(Value) = False Then
                _SharedSettings = Value
                NotifyPropertyChanged("SharedSettings")
                If ShowAutoPlayerLists Then
                    ReadAutoPlayerLists()

                End If
                NotifyPropertyChanged("AutoPlayerLists")
            End If
        End Set
    End Property
    Private _SharedSettings As SharedSettings

    ''' <summary>
    ''' The MyriadDatabaseBase object
    ''' </summary>
    ''' <returns></returns>
    Private WithEvents _MyriadDatabase As MyriadDatabaseBase
    ''' <summary>
    ''' The database is compared by reference. Only when it is the full MyriadDatabase type is its
    ''' Media object hooked through the WithEvents field, so that media action events reach this
    ''' pad. Any other database type, or Nothing, unhooks it by setting the field to Nothing.
    ''' </summary>
    Public Property MyriadDatabaseBasic As MyriadDatabaseBase Implements IViewTileDatabaseBasic.MyriadDatabaseBasic
        Get
            Return _MyriadDatabase
        End Get
        Set(value As MyriadDatabaseBase)
            If value IsNot _MyriadDatabase Then
                _MyriadDatabase = value
                Dim MyriadDb = TryCast(_MyriadDatabase, MyriadDatabase)
                If MyriadDb IsNot Nothing Then
                    _MyriadMediaFull = MyriadDb?.Media
                Else
                    _MyriadMediaFull = Nothing
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Because the field is declared WithEvents, each assignment in the MyriadDatabaseBasic setter
    ''' detaches the ActionEvent handler from the old Media object and attaches it to the new one.
    ''' </summary>
    Private WithEvents _MyriadMediaFull As MyriadMedia
    ''' <summary>
    ''' Keeps the pad entries in step with media changes raised by the database. Only two actions
    ''' are handled and all others are ignored. Nothing happens until a list view model exists,
    ''' because both branches look through MediaList.Items.
    ''' </summary>
    Private Sub _MyriadMediaFull_ActionEvent(sender As MyriadMedia, e As MyriadMedia.MyriadMediaActionEventArgs) Handles _MyriadMediaFull.ActionEvent
        If e Is Nothing Then
            Exit Sub
        End If
        If _MediaListViewModel Is Nothing Then
            Exit Sub
        End If

        Select Case e.Action
            ' For this action the event's ParamObject must be a MediaItem. Each pad entry with the
            ' same MediaId gets its own deep copy, so if the same id appears twice in the pad, the
            ' two entries end up holding separate instances that can later be edited
            ' independently.
            Case MyriadMedia.MyriadMediaEventArgsBase.ActionFlags._FlagBase
                If TypeOf e.ParamObject Is MediaItem = False Then Exit Sub
                If _MediaListViewModel Is Nothing Then Exit Sub
                Dim APListItems = From m As MediaListItem In _MediaListViewModel.MediaList.Items Where m?.MediaItem?.MediaId = e.MediaId Select m

                ' ToList fixes the set of matching entries before any of them has its MediaItem
                ' replaced.
                Dim ListItems = (From m As MediaListItem In APListItems Select m).ToList
                If ListItems.Count > 0 Then
                    ListItems.ForEach(Sub(m) m.MediaItem = e.ParamObject.deepcopy)
                End If
                ' UpdateInternalVars runs once after all replacements, so list-level derived
                ' values are recomputed from the new items even when no entry matched.
                _MediaListViewModel.MediaList.UpdateInternalVars()

            ' Sets which related item each matching entry uses. ParamValue is passed to ToRange
            ' with the bounds 0 and RelatedMediaItems.Count - 1, and then UpdateTimingFromRelated
            ' re-derives the item's timing from the chosen related item.
            Case MyriadMedia.MyriadMediaEventArgsBase.ActionFlags.MediaSelectRelatedMediaItemIndex


                If _MediaListViewModel Is Nothing Then Exit Sub
                ' This query selects the MediaItem objects themselves, not the list entries, so
                ' the index change is made on the objects the pad already holds, and no copy is
                ' made.
                Dim APListItems = From m As MediaListItem In _MediaListViewModel.MediaList.Items Where (m?.MediaItem?.MediaId = e.MediaId) Select m.MediaItem

                Dim MediaItems = (From m As MediaItem In APListItems Select m).ToList
                If MediaItems.Count > 0 Then
                    MediaItems.ForEach(Sub(m)
                                           m.SelectedRelatedMediaItemIndex = ToRange(e.ParamValue, 0, m.RelatedMediaItems.Count - 1)
                                           m.UpdateTimingFromRelated()
                                       End Sub)
                End If
                _MediaListViewModel.MediaList.UpdateInternalVars()
        End Select


    End Sub

    ''' <summary>
    ''' The IAppCallback object
    ''' </summary>
    ''' <returns></returns>
    Public Property AppCallback As IAppCallback Implements IViewTileDatabaseBasic.AppCallback

    ''' <summary>
    ''' The current user
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property CurrentUser As MyriadUser Implements IViewTileDatabaseBasic.CurrentUser
        Get
            Return _CurrentUser
        End Get
        Set(ByVal Value As MyriadUser)
            ' Follows the same rule as SharedSettings: while no user is stored, any value is
            ' accepted, and after that Equals must report a difference before the change is
            ' announced.
            If _CurrentUser Is Nothing OrElse _CurrentUser.Equals(Value) = False Then
                _CurrentUser = Value
                NotifyPropertyChanged("CurrentUser")
            End If
        End Set
    End Property
    Private _CurrentUser As MyriadUser

    Public Sub ProcessUserLoggingOut() Implements IViewTileDatabaseBasic.ProcessUserLoggingOut

    End Sub

    ''' <summary>
    ''' A value of -1 means the pad is not locked. Any non-negative value forces StationId to report
    ''' that station, regardless of what was stored.
    ''' </summary>
    Private _LockToStationId As Integer = -1
    ''' <summary>
    ''' If this is not negative, then it forces the station to be this station
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property LockToStationId As Integer Implements IViewTileStation.LockToStationId
        Get
            Return _LockToStationId
        End Get
        Set(ByVal Value As Integer)
            ' Locking to a non-negative station also writes it into StationId, so the stored
            ' station follows the lock. Unlocking leaves the stored station as it was. Example:
            ' lock to 3, then lock to -1, and StationId still reports 3.
            If (_LockToStationId.Equals(Value) = False) Then
                _LockToStationId = Value
                If _LockToStationId >= 0 Then
                    StationId = _LockToStationId
                End If
                NotifyPropertyChanged("LockToStationId")
            End If
        End Set
    End Property

    Private _StationId As Integer = -1
    Public Property StationId As Integer Implements IViewTileStation.StationId
        Get
            ' While locked, the getter ignores _StationId entirely. This is why reads elsewhere in
            ' the class go through StationId rather than the field.
            If _LockToStationId >= 0 Then
                Return _LockToStationId
            End If
            Return _StationId

        End Get

        Set(ByVal Value As Integer)
            ' The forced value applies only once a database is attached. Without one, any value is
            ' stored in _StationId, but the getter still reports the lock. Example: with lock 2
            ' and no database, setting 5 stores 5, yet StationId returns 2.
            If MyriadDatabaseBasic IsNot Nothing AndAlso _LockToStationId >= 0 Then
                Value = _LockToStationId
            End If

            If _StationId.Equals(Value) = False Then
                _StationId = Value
                NotifyPropertyChanged("StationId")
                ' FillWithSchedule and SendToLog both require a non-negative station, so their
                ' enabled state must be re-evaluated whenever the station changes.
                FillWithScheduleCommand.RaiseCanExecuteChanged()
                SendToLogCommand.RaiseCanExecuteChanged()
            End If
        End Set
    End Property

    ''' <summary>
    ''' The station whose attributes are used when items are read from the database, when lists are
    ''' written to file, and when log items are built. It is set independently of StationId.
    ''' </summary>
    Private _AttributesStationId As Integer
    Public Property AttributesStationId As Integer Implements IViewTileStation.AttributesStationId
        Get
            Return _AttributesStationId
        End Get
        Set(ByVal Value As Integer)
            If _AttributesStationId.Equals(Value) = False Then
                _AttributesStationId = Value
                NotifyPropertyChanged("AttributesStationId")
            End If
        End Set
    End Property

    ''' <summary>
    ''' The watcher is created once per control and receives the mixdown metric events tracked by
    ''' the two mixdown commands.
    ''' </summary>
    Private _MetricsWatcher As New ViewWatcher(Me)

    Public ReadOnly Property MetricsWatcher As ViewWatcher Implements IViewTileDatabaseBasic.MetricsWatcher
        Get
            Return _MetricsWatcher
        End Get
    End Property

    ''' <summary>
    ''' Whether the log is enabled for this object
    ''' </summary>
    ''' <remarks></remarks>
    Private _IsLogEnabled As Boolean
    ''' <summary>
    ''' Gates SendToLogCommand, so the command is told to re-query whenever the flag changes.
    ''' </summary>
    Public Property IsLogEnabled As Boolean
        Get
            Return _IsLogEnabled
        End Get
        Set(ByVal value As Boolean)
            If _IsLogEnabled.Equals(value) = False Then
                _IsLogEnabled = value
                NotifyPropertyChanged("IsLogEnabled")
                SendToLogCommand.RaiseCanExecuteChanged()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Starts the Tile. 
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub StartTile() Implements IViewTileDatabaseBasic.StartTile

        ' Requires both the list view model and the database. It then fills every item view model
        ' already in the pad from the database, using the current StationId and
        ' AttributesStationId. Items added later are filled by the list-changed handler instead.
        If _MediaListViewModel Is Nothing Then Exit Sub
        If _MyriadDatabase Is Nothing Then Exit Sub
        For Each MediaListItemVM In _MediaListViewModel.Items
            DbCoreShared.SetMediaItemViewModelFromDatabase(MediaListItemVM, _MyriadDatabase, StationId, _AttributesStationId)
        Next

    End Sub

    ''' <summary>
    ''' Restarts
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub RestartTile() Implements IViewTileDatabaseBasic.RestartTile

    End Sub

    ''' <summary>
    ''' Stops
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub StopTile(unloading As Boolean) Implements IViewTileDatabaseBasic.StopTile

    End Sub

    ''' <summary>
    ''' Sets Tile Settings from an Xml Element
    ''' </summary>
    ''' <param name="x"></param>
    Public Function SetXml(ByVal x As XElement, layoutBasePath As String) As Boolean Implements IViewTileDatabaseBasic.SetXml
        ' A missing element resets the lock to -1 (unlocked). Otherwise lockToStationId is read
        ' with -1 passed as the fallback. The function returns True in every case.
        If x Is Nothing Then
            LockToStationId = -1

        Else
            LockToStationId = XmlFn.ReadSettingFromXml(x, "lockToStationId", -1)
        End If
        Return True
    End Function

    ''' <summary>
    ''' Returns as Xml
    ''' </summary>
    ''' 
    Public Function GetXml() As XElement Implements IViewTileDatabaseBasic.GetXml
        ' Only the station lock is persisted. The element name must match the one SetXml reads, or
        ' a saved lock will not be restored.
        Dim x1 As New XElement("padViewSettings")
        x1.Add(XmlFn.ToXElement(LockToStationId, "lockToStationId"))
        Return x1
    End Function
#End Region

#Region "Constructors"
    ''' <summary>
    ''' Without a player, the pad owns a fresh MediaList that observes changes to its items. It is
    ''' assigned through the MediaListViewModel setter, which notifies bindings but has no player to
    ''' hand the list to.
    ''' </summary>
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        MediaListViewModel = New MediaListViewModel(New MediaList() With {.ObserveItemChanges = True})
    End Sub

    ''' <summary>
    ''' Going through the MediaListPlayer setter creates the view model around the player's own
    ''' MediaList, so the pad and the player share one list from the start.
    ''' </summary>
    Public Sub New(listPlayer As MediaListPlayer)
        InitializeComponent()
        MediaListPlayer = listPlayer
    End Sub
#End Region

#Region "Lists Handling"
    ''' <summary>
    ''' Asynchronous validation hook. The list-changed handler awaits it for newly added or replaced
    ''' items, and removes an item when it returns False.
    ''' </summary>
    Delegate Function CheckMediaItemFunctionAsync(sender As Object, item As MediaItem) As Task(Of Boolean)
    ''' <summary>
    ''' The function to call Asynchronously to check that a MediaItem is valid to be added to the Pad.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property CheckMediaItemDelegate As CheckMediaItemFunctionAsync
    ''' <summary>
    ''' Declared WithEvents so that MediaListChangedEvent is re-hooked automatically whenever a new
    ''' view model is assigned.
    ''' </summary>
    Private WithEvents _MediaListViewModel As MediaListViewModel
    Public Property MediaListViewModel As MediaListViewModel
        Get
            Return _MediaListViewModel
        End Get
        Private Set(value As MediaListViewModel)
            ' When a player exists, its MediaList is replaced with the new view model's list,
            ' which keeps pad and player pointing at the same list. On the player-setter path the
            ' two are already the same list.
            If _MediaListViewModel Is value = False Then
                _MediaListViewModel = value
                If _MediaListPlayer IsNot Nothing Then
                    _MediaListPlayer.MediaList = value.MediaList
                End If
                NotifyPropertyChanged("MediaListViewModel")

            End If
        End Set
    End Property

    ''' <summary>
    ''' Carries both the list that changed and the original collection-change arguments to
    ''' ListChanged subscribers. The private parameterless constructor means both values must always
    ''' be supplied.
    ''' </summary>
    Public Class PadListChangedEventArgs
        Inherits EventArgs
        Public NotifyCollectionEventArgs As NotifyCollectionChangedEventArgs
        Public MediaList As MediaList
        Private Sub New()
        End Sub
        Public Sub New(medialist As MediaList, e As NotifyCollectionChangedEventArgs)
            Me.MediaList = medialist
            NotifyCollectionEventArgs = e
        End Sub
    End Class


    Public Event ListChanged(sender As PadView, e As PadView.PadListChangedEventArgs)

    ''' <summary>
    ''' For Add and Replace, only the item at NewStartingIndex is looked up, filled from the
    ''' database and then validated. After the validation delegate is awaited, the item's index is
    ''' found again, because the list may have changed during the await. A removal here raises this
    ''' handler again with a Remove action. Any exception in this block is ignored, so the refresh
    ''' steps and ListChanged still follow.
    ''' </summary>
    Private Async Sub _MediaListViewModel_ListChangedEvent(sender As MediaList, e As NotifyCollectionChangedEventArgs) Handles _MediaListViewModel.MediaListChangedEvent
        Select Case e.Action
            Case NotifyCollectionChangedAction.Add, NotifyCollectionChangedAction.Replace
                Try
                    Dim MediaItemVM = _MediaListViewModel.Items(e.NewStartingIndex)
                    DbCoreShared.SetMediaItemViewModelFromDatabase(MediaItemVM, _MyriadDatabase, StationId, _AttributesStationId)
                    If CheckMediaItemDelegate IsNot Nothing Then
                        Dim isValid = Await CheckMediaItemDelegate.Invoke(Me, MediaItemVM?.MediaItem)
                        If isValid = False Then
                            Dim invalidIndex = _MediaListViewModel.Items.IndexOf(MediaItemVM)
                            If invalidIndex >= 0 Then _MediaListViewModel.MediaList.Items.RemoveAt(invalidIndex)
                        End If
                    End If
                Catch ex As Exception
                End Try
        End Select

        ' These steps run for every action, Remove and Reset included, so command availability,
        ' HasItems and ListChanged subscribers always see the final state. For Add and Replace
        ' with a validation delegate, they run only after that delegate has completed.
        HelperWpf.RaiseAllDelegateCommandCanExecutes(Me)
        NotifyPropertyChanged("HasItems")
        CommandManager.InvalidateRequerySuggested()
        RaiseEvent ListChanged(Me, New PadListChangedEventArgs(sender, e))
    End Sub

    Private WithEvents _MediaListPlayer As MediaListPlayer
    Public Property MediaListPlayer As MediaListPlayer
        Get
            Return _MediaListPlayer
        End Get
        Set(value As MediaListPlayer)
            ' A new non-null player gets a new view model built on its list. Setting Nothing keeps
            ' the existing view model and its list in the pad. Commands are refreshed either way,
            ' because many of them test whether the player's list is running.
            If _MediaListPlayer Is value = False Then
                _MediaListPlayer = value
                If _MediaListPlayer IsNot Nothing Then
                    MediaListViewModel = New MediaListViewModel(_MediaListPlayer.MediaList)
                End If


                NotifyPropertyChanged("MediaListPlayer")
                'update canexecutes on commands
                HelperWpf.RaiseAllDelegateCommandCanExecutes(Me)
                CommandManager.InvalidateRequerySuggested()
            End If
        End Set
    End Property
    Private Sub _MediaListPlayer_PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) Handles _MediaListPlayer.PropertyChanged

        ' Only IsListRunning matters here, because CanMassEditList, ClearPad and
        ' CanRemoveSelectedItem all depend on it.
        If e.PropertyName.Equals("IsListRunning") Then
            CommandManager.InvalidateRequerySuggested()
            'update canexecutes on commands
            HelperWpf.RaiseAllDelegateCommandCanExecutes(Me)
        End If
    End Sub

    ''' <summary>
    ''' Clicking anywhere in the control takes keyboard focus, so keyboard commands route to this
    ''' pad. Any focus failure is ignored.
    ''' </summary>
    Private Sub Me_MouseDown(sender As Object, e As System.Windows.Input.MouseButtonEventArgs) Handles Me.MouseDown
        Try
            Me.Focus()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Copies the ListBox selection onto the IsSelected flag of each item view model, clearing
    ''' removed items before setting added ones, so an item moved between the two sets ends up
    ''' selected.
    ''' </summary>
    Private Sub MediaItemsListBox_SelectionChanged(sender As Object, e As SelectionChangedEventArgs) Handles MediaItemsListBox.SelectionChanged
        For Each itemRemoved In e.RemovedItems
            Dim Item = TryCast(itemRemoved, MediaItemViewModel)
            If Item IsNot Nothing Then Item.IsSelected = False
        Next
        For Each itemAdded In e.AddedItems
            Dim Item = TryCast(itemAdded, MediaItemViewModel)
            If Item IsNot Nothing Then Item.IsSelected = True
        Next


        ' RemoveSelectedItemCommand depends on SelectedIndex, so it must be re-queried on every
        ' selection change.
        CommandManager.InvalidateRequerySuggested()
        'update canexecutes on commands
        RemoveSelectedItemCommand.RaiseCanExecuteChanged()
    End Sub
    Public Event ListCleared(sender As PadView, e As EventArgs)
    ''' <summary>
    ''' Returns False when there is no view model or the player's list is running, and True
    ''' otherwise, even if the pad was already empty. ListCleared is raised only when items were
    ''' actually removed. OpenAutoPlayerPlaylistAsync uses the result to decide whether to load.
    ''' </summary>
    Public Function ClearPad() As Boolean
        If _MediaListViewModel Is Nothing Then Return False
        If _MediaListPlayer IsNot Nothing Then
            If _MediaListPlayer.IsListRunning Then Return False
        End If

        If _MediaListViewModel.MediaList.Items.Count > 0 Then
            _MediaListViewModel.MediaList.ClearItems()
            RaiseEvent ListCleared(Me, New EventArgs)
        End If

        Return True
    End Function


    Public Property NewListCommand As DelegateCommand = New DelegateCommand(AddressOf NewList, AddressOf CanMassEditList)
    Private Sub NewList()

        If _MediaListViewModel Is Nothing Then Exit Sub
        ' The default button is No, so pressing Enter keeps the current list.
        If MessageBox.Show(My.Resources.PlayoutStringResources.AreYouSureYouWantToStartNewListQuestionText, GetApplicationTitle(), MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.No) = MessageBoxResult.No Then
            Exit Sub
        End If

        ' The running check has already been made by CanMassEditList, which enables this command,
        ' so the result of ClearPad is not needed here.
        ClearPad()

    End Sub

    ''' <summary>
    ''' Adapter for routed-command bindings that reuses the same rule as the DelegateCommand.
    ''' </summary>
    Private Sub CanExecuteNewList(sender As Object, e As CanExecuteRoutedEventArgs)
        e.CanExecute = CanMassEditList()
    End Sub

    ''' <summary>
    ''' Shared by NewListCommand, RefreshCommand and the shuffle check. It needs a view model, a
    ''' player that is not running, and at least one item.
    ''' </summary>
    Private Function CanMassEditList() As Boolean
        If _MediaListViewModel Is Nothing Then
            Return False
        End If
        If _MediaListPlayer IsNot Nothing Then
            'cannot edit plsit while it is playing.
            If _MediaListPlayer.IsListRunning Then Return False
        End If

        Return _MediaListViewModel.MediaList.Items.Count > 0
    End Function

    ''' <summary>
    ''' No CanExecute is given, so loading stays available even while the list is playing. Loaded
    ''' files are appended, not substituted.
    ''' </summary>
    Public Property OpenListCommand As DelegateCommand = New DelegateCommand(AddressOf LoadList)

    ''' <summary>
    ''' The protected parameterless constructor keeps callers from raising the file events without a
    ''' file name.
    ''' </summary>
    Public Class ListFileEventArgs
        Inherits EventArgs
        Public ListFileName As String
        Protected Sub New()
            'not allowed to call this!
        End Sub
        Public Sub New(filename As String)
            ListFileName = filename
        End Sub
    End Class

    Public Event ListLoaded(sender As PadView, e As PadView.ListFileEventArgs)

    ''' <summary>
    ''' Loads a list in from a file
    ''' </summary>
    ''' <param name="loadFilename">The name of the file to load from</param>
    Public Async Function LoadListFileAsync(loadFilename As String) As Task(Of Boolean)

        ' Appends the file's items to the current pad and does not clear it. Entries with MediaId
        ' -2 become pause items, which mirrors SaveListToFile writing pauses as -2. If
        ' LoadFileAsync reports failure, nothing is added, but ListLoaded is still raised and True
        ' returned. Only an exception asks the user whether to continue.
        Try
            Dim listScheduledLogFile As New ScheduledLogFile(_MyriadDatabase, 0)
            If Await listScheduledLogFile.LoadFileAsync(loadFilename, Now, False) Then
                For Each m In listScheduledLogFile.MediaItems
                    If m.MediaId = -2 Then
                        MediaListViewModel.MediaList.AddItem(New MediaListItem(MediaListItem.ListItemTypeEnum._Pause, Nothing))
                    Else
                        MediaListViewModel.MediaList.AddItem(m)
                    End If
                Next
            End If
        Catch e3 As Exception
            ' The message fills its placeholders with the file name, a line break, a tab and the
            ' exception text. Answering No returns False, which stops a multi-file load. Answering
            ' Yes falls through to ListLoaded and True.
            If MessageBox.Show(String.Format(String.Format(My.Resources.PlayoutStringResources.File0CouldNotBeReadErrorWasReportedAsDoYouWantToContinueQuestionText, loadFilename, vbCrLf, vbTab, e3.Message)), My.Resources.PlayoutStringResources.LoadListText, MessageBoxButton.YesNo, MessageBoxImage.Exclamation) = MessageBoxResult.No Then
                Return False
            End If
        End Try
        RaiseEvent ListLoaded(Me, New ListFileEventArgs(loadFilename))
        Return True
    End Function

    ''' <summary>
    ''' Tries to Load a list into the pad from a file chooser
    ''' </summary>
    ''' <remarks></remarks>
    Public Async Sub LoadList()


        ' The dialog starts from the folder and filter the user last used for loading, both kept
        ' in the pad preferences.
        Dim od As New OpenFileDialog
        Dim lfilterindex As Integer = 1
        Dim linitialDirectory As String = ""

        If CurrentUser IsNot Nothing AndAlso CurrentUser.Preferences IsNot Nothing Then
            linitialDirectory = CurrentUser.Preferences.Pad.LastListPath
            lfilterindex = CurrentUser.Preferences.Pad.LastLoadListFilterIndex
        End If
        od.Filter = "Supported File Types|*.cls;*.csv;*.xml;*.log;*.asc|Media List Files (*.cls)|*.cls|Comma Separated Variable Files (*.csv)|*.csv|Log Files (*.log;*.asc)|*.log;*.asc|XML Files (*.xml)|*.xml"
        ' A stored filter index of -1 means none has been remembered yet, so the first filter is
        ' used. Example: -1 gives 1, while 3 is used as it is.
        od.FilterIndex = IIf(lfilterindex = -1, 1, lfilterindex)

        ' The remembered folder is applied only when it is non-empty and CheckDirectoryIsValid
        ' reports success, so a deleted folder does not break the dialog.
        If linitialDirectory > "" AndAlso CheckDirectoryIsValid(linitialDirectory, True) = CheckDirectoryResultsEnum.Success Then
            od.InitialDirectory = linitialDirectory
        End If

        od.Title = "Select the file to Load"
        od.CheckFileExists = True
        ' Several files can be chosen at once. They are loaded in the order the dialog returns
        ' them.
        od.Multiselect = True
        'dont let it fill in a file by default.
        od.FileName = ""
        od.DefaultExt = ""

        'show the dialog window which user should choose file
        If od.ShowDialog <> True Then Exit Sub
        'save the filename to a local variable
        Dim arloadfilenames = od.FileNames


        If CurrentUser IsNot Nothing AndAlso CurrentUser.Preferences IsNot Nothing Then
            ' The folder of the first chosen file and the chosen filter are remembered for the
            ' next load. The load filter index is stored separately from the save filter index.
            CurrentUser.Preferences.Pad.LastListPath = Path.GetDirectoryName(arloadfilenames.FirstOrDefault)
            CurrentUser.Preferences.Pad.LastLoadListFilterIndex = od.FilterIndex
        End If

        od = Nothing
        ' Each file is appended in turn. The loop stops at the first file whose error prompt the
        ' user answers with No, and files loaded before it stay in the pad.
        For Each loadFilename In arloadfilenames
            If Await LoadListFileAsync(loadFilename) = False Then Exit For
        Next

    End Sub
    ''' <summary>
    ''' Enabled only when the pad has items, through CheckHasItems.
    ''' </summary>
    Public Property SaveListCommand As DelegateCommand = New DelegateCommand(AddressOf SaveList, AddressOf CheckHasItems)
    Public Event ListSaved(sender As PadView, e As PadView.ListFileEventArgs)

    ''' <summary>
    ''' Writes the pad through a ScheduledLogFile built for AttributesStationId. Pauses are written
    ''' as media id -2 with a zero length, which LoadListFileAsync turns back into pauses. ListSaved
    ''' is raised and True returned only when the file write reports success. silentMode is passed
    ''' to every step.
    ''' </summary>
    Public Function SaveListToFile(saveFilename As String, silentMode As Boolean) As Boolean
        'declare the scheduled log file class
        Dim slf As New ScheduledLogFile(_MyriadDatabase, AttributesStationId)

        For Each mlli In MediaListViewModel.MediaList.Items
            Select Case mlli.ListItemType
                Case MediaListItem.ListItemTypeEnum._Pause
                    slf.AddMediaItem(-2, New TimeSpan(0), silentMode)
                Case Else
                    slf.AddMediaItem(mlli.MediaItem, silentMode)
            End Select
        Next

        'save the file
        If slf.SaveMediaItemsToFile(saveFilename, silentMode) Then
            RaiseEvent ListSaved(Me, New ListFileEventArgs(saveFilename))
            Return True
        Else
            Return False
        End If

    End Function
    ''' <summary>
    ''' Saves a list to a file chosen by the user
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub SaveList()
        ' The dialog is seeded from preferences in the same way as LoadList, but it offers only
        ' media list and CSV formats and keeps its own save filter index. The folder is shared
        ' with loading.
        Dim ssf As New SaveFileDialog 'declare file Save dialog window

        Dim iFilterIndex As Integer = 1

        Dim iInitialDirectory As String = ""


        If CurrentUser IsNot Nothing AndAlso CurrentUser.Preferences IsNot Nothing Then

            iInitialDirectory = CurrentUser.Preferences.Pad.LastListPath
            iFilterIndex = CurrentUser.Preferences.Pad.LastSaveListFilterIndex
        End If
        ssf.Filter = "Media Lists|*.CLS|" &
"CSV File (*.CSV)|*.CSV"
        ' As with loading, a stored -1 falls back to the first filter.
        ssf.FilterIndex = IIf(iFilterIndex = -1, 1, iFilterIndex)

        If iInitialDirectory > "" AndAlso CheckDirectoryIsValid(iInitialDirectory, True) = CheckDirectoryResultsEnum.Success Then
            ssf.InitialDirectory = iInitialDirectory
        End If
        ssf.Title = "Select the file to Save to"


        ssf.OverwritePrompt = True
        'dont enter a file name by default
        ssf.FileName = ""
        ssf.DefaultExt = ""
        Try
            If ssf.ShowDialog(Window.GetWindow(Me)) <> True Then
                Exit Sub
            End If
        Catch ex As Exception
            ' When the dialog itself fails to show, the remembered folder is cleared, so the next
            ' attempt does not start from the same folder.
            ReportError(My.Resources.PlayoutStringResources.DisplayingSaveAsDialogWindowToDetermineLocationToSavePadToText, ex)
            If CurrentUser?.Preferences IsNot Nothing Then CurrentUser.Preferences.Pad.LastListPath = ""
            Exit Sub
        End Try

        'save the filename to a local variable
        Dim savefilename = ssf.FileName

        If CurrentUser IsNot Nothing AndAlso CurrentUser.Preferences IsNot Nothing Then
            ' The folder of the chosen file and the filter index are remembered even if the save
            ' then fails.
            CurrentUser.Preferences.Pad.LastListPath = Path.GetDirectoryName(ssf.FileName)
            CurrentUser.Preferences.Pad.LastSaveListFilterIndex = ssf.FilterIndex

        End If

        'get rid of the Save dialog
        ssf = Nothing

        ' The confirmation appears only when SaveListToFile succeeds. On failure no message is
        ' shown here.
        If SaveListToFile(savefilename, False) Then
            'let them know 
            MessageBox.Show(String.Format(My.Resources.PlayoutStringResources.YourListHasBeenSavedTo0Text, savefilename), GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Information)
        End If

    End Sub
    ''' <summary>
    ''' Returns whether the save can be executed or not
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Public Sub CanExecuteSaveList(sender As Object, e As System.Windows.Input.CanExecuteRoutedEventArgs)
        e.CanExecute = CheckHasItems()
    End Sub
    ''' <summary>
    ''' Shared CanExecute rule for saving, mixdown, sending to the player and sending to the
    ''' AutoPlayer. It is False when there is no view model or the list is empty.
    ''' </summary>
    Private Function CheckHasItems() As Boolean
        If _MediaListViewModel Is Nothing Then
            Return False
        End If
        Return _MediaListViewModel.MediaList.Items.Count > 0
    End Function

    ''' <summary>
    ''' Returns whether there are any items in the pad.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property HasItems As Boolean
        Get
            ' Re-announced by the list-changed handler after every change, so bindings to HasItems
            ' track the item count.
            Return CheckHasItems()
        End Get
    End Property

    ''' <summary>
    ''' Exports the Pad to transport file.
    ''' </summary>
    ''' <remarks></remarks>
    Private _ExportAsTransportFilesCommand As DelegateCommand = New DelegateCommand(AddressOf ExportAsTransportFilesAsync, AddressOf CanExportAsTransportFiles)
    ''' <summary>
    ''' Exposed read-only, so the command instance bound in the UI never changes.
    ''' </summary>
    Public ReadOnly Property ExportAsTransportFilesCommand As DelegateCommand
        Get
            Return _ExportAsTransportFilesCommand
        End Get
    End Property

    ''' <summary>
    ''' The permission check denies export only when a media-item permissions object exists and
    ''' explicitly disallows local export. Without one, the decision rests on the item count alone.
    ''' </summary>
    Private Function CanExportAsTransportFiles() As Boolean
        If CurrentUser?.MyriadPermissions?.MediaItems IsNot Nothing AndAlso CurrentUser.MyriadPermissions.MediaItems.CanExportLocally = False Then
            Return False
        End If

        If _MediaListViewModel?.Items Is Nothing Then Return False
        Return _MediaListViewModel.Items.Count > 0
    End Function

    ''' <summary>
    ''' Exports each non-pause item as a .zip transport file into a chosen folder, then writes a
    ''' contents.csv listing the exported files. It requires the full MyriadDatabase type. An
    ''' overall progress bar stays docked for the whole run, and each item gets its own progress
    ''' bar, released after that item is done.
    ''' </summary>
    Private Async Sub ExportAsTransportFilesAsync()
        If TypeOf _MyriadDatabase Is MyriadDatabase = False Then Exit Sub
        Dim MyriadDb = DirectCast(_MyriadDatabase, MyriadDatabase)

        Dim exportFolder As String = ""
        If CurrentUser IsNot Nothing AndAlso CurrentUser.Preferences IsNot Nothing Then
            exportFolder = CurrentUser.Preferences.Pad.LastExportToTransportFilesFolder
        End If
        exportFolder = BrowseForFolder.ShowDialog(Window.GetWindow(Me), My.Resources.PlayoutStringResources.ExportPadToTransportFilesText, exportFolder)
        ' An empty result means the folder browser was cancelled, and nothing is changed,
        ' preferences included.
        If exportFolder = "" Then Exit Sub

        If CurrentUser IsNot Nothing AndAlso CurrentUser.Preferences IsNot Nothing Then
            CurrentUser.Preferences.Pad.LastExportToTransportFilesFolder = exportFolder
        End If

        Dim progress = AppCallback.RequestDockedProgressBar(Me, IAppCallback.RequestProgressBarStyleEnum._Standard)
        progress.MultiLineCaption = My.Resources.PlayoutStringResources.ExportingMediaListToTransportFilesText
        AppCallback.DisplayDockedProgressBar(Me, progress)

        Dim contentsItems As New List(Of MediaPackManager.MediaPackContentsItem)

        Dim exportResult = Await Task.Run(Async Function()
                                              ' The list is copied with ToList before the loop, so
                                              ' the export walks a fixed set of entries even if
                                              ' the pad changes while it runs.
                                              Dim listItems = MediaListViewModel.MediaList.Items.ToList
                                              For i = 0 To listItems.Count - 1
                                                  Dim listItem = listItems(i)
                                                  progress.CurrentActionCaption = String.Format(My.Resources.PlayoutStringResources.ExportingItem0Of1Text, i + 1, listItems.Count)
                                                  ' Percent done is counted before each item is
                                                  ' processed, using floating division. Example: with
                                                  ' 4 items the bar shows 0, 25, 50 and 75, and it
                                                  ' reaches 100 only after contents.csv is written.
                                                  progress.CurrentActionProgress = 100 * (i / listItems.Count)
                                                  Select Case listItem.ListItemType
                                                      Case MediaListItem.ListItemTypeEnum._Pause
                                                      Case Else
                                                          Dim itemProgress = AppCallback.RequestDockedProgressBar(Me, IAppCallback.RequestProgressBarStyleEnum._Standard)
                                                          itemProgress.MultiLineCaption = String.Format(My.Resources.PlayoutStringResources.Exporting0ToTransportFileText, listItem.ToString)
                                                          AppCallback.DisplayDockedProgressBar(Me, itemProgress)

                                                          ' The file title comes from the database media
                                                          ' settings. An empty title skips the item, so it
                                                          ' gets no .zip and no contents entry.
                                                          Dim exportFiletitle = MyriadDatabaseBasic.DatabaseSettings.Media.GetExportFiletitle(listItem.MediaItem, "")
                                                          If exportFiletitle > "" Then
                                                              exportFiletitle &= ".zip"
                                                              Dim exportFilename = Path.Combine(exportFolder, exportFiletitle)
                                                              Dim exportParams = New MyriadMedia.ExportTransportFileParams With {.Progress = itemProgress}
                                                              ' The configured audio format is copied into the
                                                              ' export parameters only when the settings ask for
                                                              ' it. Otherwise the parameters keep their own
                                                              ' default.
                                                              If MyriadDatabaseBasic.DatabaseSettings.Media.UseExportTransportFileFormat Then
                                                                  exportParams.AudioFormat = MyriadDatabaseBasic.DatabaseSettings.Media.ExportTransportFileAudioFormat.GetCopy
                                                              End If
                                                              If Await MyriadDb.Media.ExportTransportFileAsync(listItem.MediaItem.MediaId, exportFilename, exportParams, False) Then
                                                                  ' The contents entry records the file title relative
                                                                  ' to the export folder, together with the item type
                                                                  ' and the sweeper flag, so contents.csv describes
                                                                  ' files that sit beside it.
                                                                  contentsItems.Add(New MediaPackManager.MediaPackContentsItem(exportFiletitle, listItem.MediaItem.ItemType, listItem.MediaItem.IsSweeper))
                                                              End If
                                                          End If
                                                          AppCallback.ReleaseDockedProgressBar(Me, itemProgress)
                                                  End Select
                                                  listItem = Nothing
                                              Next
                                              Return True
                                          End Function)

        ' The export counts as successful only if at least one item was exported. If none was, the
        ' overall bar is marked failed and no contents file is written.
        If contentsItems.Count > 0 Then
            progress.CurrentActionCaption = My.Resources.PlayoutStringResources.WritingContentsFileText
            Await MediaPackManager.WriteMediaPackContentsAsync(Path.Combine(exportFolder, "contents.csv"), contentsItems, False)
            progress.CurrentActionProgress = 100
            progress.CurrentActionSuccess = ProgressItem.SuccessEnum._Success

            If _CurrentUser?.Preferences?.MediaItems?.PromptShowInExplorerAfterExport = True AndAlso MessageBox.Show(String.Format(My.Resources.PlayoutStringResources.PadListHasBeenExportedAsTransportFilesInto011DoYouWantToSeeInExplorerQuestionText, exportFolder, vbCrLf), GetApplicationTitle(), MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.No) = MessageBoxResult.Yes Then
                Try
                    ' A failure to open the folder in Explorer is ignored, because the export
                    ' itself has already completed.
                    Process.Start("explorer.exe", exportFolder)
                Catch ex As Exception
                End Try
            End If
        Else
            progress.CurrentActionSuccess = ProgressItem.SuccessEnum._Failed
        End If

        AppCallback.ReleaseDockedProgressBar(Me, progress)
    End Sub


#End Region


#Region "AutoPlayerLists"

    ''' <summary>
    ''' Needs shared settings with a non-blank AutoPlayer folder. Any earlier watcher is disposed
    ''' before a new one watches *.cls in that folder, so only one watcher is alive at a time. If
    ''' creating the watcher fails, the list of names is still loaded.
    ''' </summary>
    Private Sub ReadAutoPlayerLists()
        If _SharedSettings Is Nothing Then Exit Sub

        If String.IsNullOrWhiteSpace(_SharedSettings?.FileLocations?.AutoPlayer) Then Exit Sub

        Try
            _AutoPlayerDirectoryWatcher?.Dispose()
            _AutoPlayerDirectoryWatcher = New FileSystemWatcher(SharedSettings.FileLocations.AutoPlayer, "*.cls")
            With _AutoPlayerDirectoryWatcher
                ' Renames, creations, deletions and writes are watched. Writes reach the empty
                ' Changed handler and change nothing.
                .NotifyFilter = NotifyFilters.FileName Or NotifyFilters.DirectoryName Or NotifyFilters.LastWrite
                .EnableRaisingEvents = True
            End With
        Catch ex As Exception
        End Try

        LoadAutoPlayerLists()

    End Sub
    Private WithEvents _AutoPlayerDirectoryWatcher As FileSystemWatcher
    Private Sub _AutoPlayerDirectoryWatcher_Changed(sender As Object, e As FileSystemEventArgs) Handles _AutoPlayerDirectoryWatcher.Changed

    End Sub

    ''' <summary>
    ''' FileSystemWatcher raises its events on worker threads, so the bound collection is modified
    ''' through Dispatcher.Invoke. A name already present is not added twice. Example: a new
    ''' Morning.cls adds "Morning".
    ''' </summary>
    Private Sub _AutoPlayerDirectoryWatcher_Created(sender As Object, e As FileSystemEventArgs) Handles _AutoPlayerDirectoryWatcher.Created
        Dim fname = Path.GetFileNameWithoutExtension(e.FullPath)
        If _AutoPlayerLists.IndexOf(fname) < 0 Then
            Me.Dispatcher.Invoke(Sub() _AutoPlayerLists.Add(fname))

        End If
        NotifyPropertyChanged("HasAutoPlayerPlaylists")
    End Sub

    ''' <summary>
    ''' The index is looked up on the watcher thread, and the removal itself runs on the UI thread.
    ''' </summary>
    Private Sub _AutoPlayerDirectoryWatcher_Deleted(sender As Object, e As FileSystemEventArgs) Handles _AutoPlayerDirectoryWatcher.Deleted
        Dim fname = Path.GetFileNameWithoutExtension(e.FullPath)
        Dim foundpath = _AutoPlayerLists.IndexOf(fname)
        If foundpath >= 0 Then
            Me.Dispatcher.Invoke(Sub() _AutoPlayerLists.RemoveAt(foundpath))
        End If
        NotifyPropertyChanged("HasAutoPlayerPlaylists")
    End Sub

    ''' <summary>
    ''' A known old name is replaced in place, keeping its position in the list. If the old name is
    ''' not in the list, the whole folder is reread instead.
    ''' </summary>
    Private Sub _AutoPlayerDirectoryWatcher_Renamed(sender As Object, e As RenamedEventArgs) Handles _AutoPlayerDirectoryWatcher.Renamed
        Dim foundpath = _AutoPlayerLists.IndexOf(Path.GetFileNameWithoutExtension(e.OldFullPath))
        Me.Dispatcher.Invoke(Sub()
                                 If foundpath >= 0 Then
                                     _AutoPlayerLists(foundpath) = Path.GetFileNameWithoutExtension(e.FullPath)
                                 Else
                                     LoadAutoPlayerLists()
                                 End If
                             End Sub)


    End Sub

    ''' <summary>
    ''' Lists are shown by default, so assigning SharedSettings starts the folder watcher right
    ''' away.
    ''' </summary>
    Private _ShowAutoPlayerLists As Boolean = True
    Public Property ShowAutoPlayerLists As Boolean
        Get
            Return _ShowAutoPlayerLists
        End Get
        Set(value As Boolean)
            If _ShowAutoPlayerLists.Equals(value) = False Then
                _ShowAutoPlayerLists = value
                NotifyPropertyChanged("ShowAutoPlayerLists")
                ' Turning the lists on reads the folder and starts watching. Turning them off
                ' stops and disposes the watcher, but keeps the names already loaded.
                If value Then
                    ReadAutoPlayerLists()
                Else
                    If _AutoPlayerDirectoryWatcher IsNot Nothing Then
                        _AutoPlayerDirectoryWatcher.EnableRaisingEvents = False
                        _AutoPlayerDirectoryWatcher.Dispose()
                        _AutoPlayerDirectoryWatcher = Nothing
                    End If
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' LoadAutoPlayerLists replaces this collection wholesale, while the watcher handlers edit it
    ''' in place. Bindings therefore need the AutoPlayerLists notification to pick up a replacement.
    ''' </summary>
    Private _AutoPlayerLists As ObservableCollection(Of String)
    Private Sub LoadAutoPlayerLists()
        Try
            If SharedSettings Is Nothing Then
                Exit Sub
            End If

            If String.IsNullOrWhiteSpace(_SharedSettings?.FileLocations?.AutoPlayer) Then
                Exit Sub
            End If
            ' Only the top level of the AutoPlayer folder is searched. Names are stored without
            ' extension. Example: Drive Time.cls is listed as "Drive Time".
            Dim clsFiles = Directory.GetFiles(SharedSettings.FileLocations.AutoPlayer, "*.cls", SearchOption.TopDirectoryOnly)
            Dim listItems As New ObservableCollection(Of String)
            listItems.AddRange(From f As String In clsFiles Select Path.GetFileNameWithoutExtension(f))

            ' The new collection is assigned only after it has been filled, so bindings never see
            ' a half-built list.
            _AutoPlayerLists = listItems
            NotifyPropertyChanged("AutoPlayerLists")
            NotifyPropertyChanged("HasAutoPlayerPlaylists")

        Catch ex As Exception

            ' Any error while reading the folder leaves the previous collection unchanged.
            Exit Sub
        End Try

    End Sub

    ''' <summary>
    ''' Returns whether there are any AutoPlayer playlists or not
    ''' </summary>
    Public ReadOnly Property HasAutoPlayerPlaylists As Boolean
        Get
            Return _AutoPlayerLists IsNot Nothing AndAlso _AutoPlayerLists.Count > 0
        End Get
    End Property

    ''' <summary>
    ''' Loads the list on first use. It still returns Nothing when settings or the folder are
    ''' missing, or when the read fails.
    ''' </summary>
    Public ReadOnly Property AutoPlayerLists As ObservableCollection(Of String)
        Get
            If _AutoPlayerLists Is Nothing Then
                LoadAutoPlayerLists()
            End If
            Return _AutoPlayerLists
        End Get
    End Property

    ''' <summary>
    ''' Opens an AutoPlayer PadList. 
    ''' </summary>
    ''' <remarks></remarks>
    Public Property OpenAutoPlayerPlaylistCommand As DelegateCommand(Of String) = New DelegateCommand(Of String)(AddressOf OpenAutoPlayerPlaylistAsync)

    ''' <summary>
    ''' The pad is cleared first. If ClearPad refuses because the list is running, nothing is
    ''' loaded. The name given is joined to the AutoPlayer folder with a .cls extension.
    ''' </summary>
    Public Async Sub OpenAutoPlayerPlaylistAsync(padlistName As String)
        If ClearPad() = False Then Exit Sub
        Await LoadListFileAsync(Path.Combine(SharedSettings.FileLocations.AutoPlayer, padlistName & ".cls"))
    End Sub

    ''' <summary>
    ''' Saves the current list to an AutoPlayer List
    ''' </summary>
    ''' <remarks></remarks>
    Public Property SaveListToAutoPlayerCommand As DelegateCommand(Of String) = New DelegateCommand(Of String)(AddressOf SaveListToAutoPlayer, AddressOf CheckHasItems)
    ''' <summary>
    ''' With a name supplied, the user only confirms the overwrite. Without one, a prompt limited to
    ''' valid file-name characters asks for the name, and an existing file of that name needs its
    ''' own confirmation. Either way, the list is written as name plus .cls in the AutoPlayer
    ''' folder.
    ''' </summary>
    Public Sub SaveListToAutoPlayer(listName As String)
        Dim filename As String

        If listName > "" Then
            If MessageBox.Show(String.Format(My.Resources.PlayoutStringResources.OverwriteValuePromptText, listName), GetApplicationTitle(), MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.No) = MessageBoxResult.No Then Exit Sub
            'construct the filename
            filename = Path.Combine(_SharedSettings.FileLocations.AutoPlayer, listName & ".cls")

        Else
            'show the dialog allowing user to choose the alias
            If GoodInputbox.Show(Me, My.Resources.PlayoutStringResources.WhatDoYouWantToCallThisAutoplayerPlaylistQuestionText, listName, "", "Information Request", New GoodInputBoxParams(GoodInputBoxParams.ValidCharsEnum._ValidFileName)) = False Then Exit Sub


            ' If listName is still empty after the prompt, the user is warned and nothing is
            ' written.
            If listName = "" Then
                MessageBox.Show(My.Resources.PlayoutStringResources.YouMustEnterValidNameForThisAutoplayerPlaylistText, GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Warning)
                Exit Sub
            End If
            'construct the filename
            filename = Path.Combine(_SharedSettings.FileLocations.AutoPlayer, listName & ".cls")


            If CheckFileExists(filename) Then
                If MessageBox.Show(String.Format(My.Resources.PlayoutStringResources.AlreadyPlaylistCalled0AreYouSureYouWantToOverwriteItQuestionText, listName), GetApplicationTitle(), MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.No) = MessageBoxResult.No Then Exit Sub

            End If
        End If


        ' The confirmation shows the playlist name without its extension. The folder watcher picks
        ' up the new file and adds it to the AutoPlayer lists.
        If SaveListToFile(filename, False) Then
            MessageBox.Show(String.Format(My.Resources.PlayoutStringResources.YourPlaylistHasBeenSentToAutoplayerAs0Text, System.IO.Path.GetFileNameWithoutExtension(filename)), GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Information)
        End If

    End Sub

#End Region

    ''' <summary>
    ''' For refreshing the Information from the database for all iTems.
    ''' </summary>
    Public Property RefreshCommand As DelegateCommand = New DelegateCommand(AddressOf ExecuteRefreshCommandAsync, AddressOf CanMassEditList)

    ''' <summary>
    ''' Rereads every pad item from the database in a single call and replaces each entry's
    ''' MediaItem with the fresh copy. EnterMethod and ExitMethod bracket the work, with a reason
    ''' string on each exit path.
    ''' </summary>
    Private Async Sub ExecuteRefreshCommandAsync()
        EnterMethod()
        If _MediaListViewModel?.MediaList Is Nothing Then
            ExitMethod("No media List view model")
            Exit Sub
        End If
        If _MediaListViewModel.MediaList.Items.Count = 0 Then
            ExitMethod("Empty media List view model")
            Exit Sub
        End If
        If _MyriadDatabase Is Nothing Then
            ExitMethod("No Myriad Database object")
            Exit Sub
        End If

        Dim refreshedItems As MediaItems
        Try
            ' Ids are de-duplicated before reading, with attributes and related items for
            ' AttributesStationId. Example: pad ids 5, 7, 5 become one read of [5, 7].
            Dim readResult = Await _MyriadDatabase.MediaBasic.ReadItemsAsync((From i In MediaListViewModel.MediaList.Items Where i.MediaItem IsNot Nothing Select i.MediaItem.MediaId).Distinct.ToList, _AttributesStationId, False, MediaItemAdditionalInfoEnum._Attributes Or MediaItemAdditionalInfoEnum._RelatedMediaItems)
            If readResult Is Nothing Then Exit Sub
            If readResult.FailOrExceptionMessage > "" Then
                MessageBox.Show(String.Format("{0}", readResult.FailOrExceptionMessage), GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
                ExitMethod(String.Format("failed to read from database :{0}", readResult.FailOrExceptionMessage))
                Exit Sub
            End If
            refreshedItems = readResult.Result
        Catch ex As Exception
            ReportError(My.Resources.PlayoutStringResources.RefreshingItemsInformationFromDatabaseText, ex)
            ExitMethod("exception reading from database")
            Exit Sub
        End Try

        ' An empty result is treated as a failure and shown to the user, and the pad is left
        ' unchanged.
        If refreshedItems Is Nothing OrElse refreshedItems.Count = 0 Then
            MessageBox.Show(My.Resources.PlayoutStringResources.MediaItemsInformationCouldNotBeRefreshedFromDatabaseText, GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
            ExitMethod("Nothing read from database")
        Else
            With _MediaListViewModel.MediaList
                ' Inhibiting internal updates stops a recalculation for every replaced item. A
                ' single UpdateInternalVars after the loop recomputes list-level values once.
                .InhibitUpdateInternalVars = True
                For i = 0 To .Items.Count - 1
                    With .Items(i)
                        If .ListItemType <> MediaListItem.ListItemTypeEnum._Pause Then
                            ' Entries are matched by MediaId through ItemById. An entry whose id
                            ' is missing from the result keeps its old MediaItem. Duplicate
                            ' entries, such as the two id-5 entries, are each looked up
                            ' separately.
                            Dim refreshedItem = refreshedItems.ItemById(.MediaItem.MediaId)
                            If refreshedItem IsNot Nothing Then
                                .MediaItem = refreshedItem
                            End If
                        End If
                    End With
                Next
                .InhibitUpdateInternalVars = False
                .UpdateInternalVars()
            End With
            ExitMethod("Success")
        End If
    End Sub

    ''' <summary>
    ''' Remove the selected iTem from the pad.
    ''' </summary>
    ''' <remarks></remarks>
    Public Property RemoveSelectedItemCommand As DelegateCommand = New DelegateCommand(AddressOf RemoveSelectedItem, AddressOf CanRemoveSelectedItem)
    ''' <summary>
    ''' Removes the entry at the ListBox's selected index, which relies on the ListBox showing the
    ''' list in the same order. The selection then moves to the entry that took the removed one's
    ''' place, or to the new last entry.
    ''' </summary>
    Private Sub RemoveSelectedItem()
        If _MediaListViewModel Is Nothing Then Exit Sub
        Dim index = MediaItemsListBox.SelectedIndex
        _MediaListViewModel.MediaList.Items.RemoveAt(index)
        MediaItemsListBox.SelectedItem = Nothing

        ' Example: with 5 items, removing index 1 selects the former index 2, which is now at 1.
        ' Removing index 4 leaves 4 items, so index 3 is selected.
        If index < MediaItemsListBox.Items.Count Then
            MediaItemsListBox.SelectedIndex = index
        Else
            MediaItemsListBox.SelectedIndex = MediaItemsListBox.Items.Count - 1

        End If

        If MediaItemsListBox.SelectedItem IsNot Nothing Then

            Dim lbItem = DirectCast(MediaItemsListBox.ItemContainerGenerator.ContainerFromItem(MediaItemsListBox.SelectedItem), ListBoxItem)


            If lbItem IsNot Nothing Then
                ' Focus moves to the new item's container only if the ListBox already had keyboard
                ' focus, so removal by mouse does not pull focus into the list.
                If MediaItemsListBox.IsKeyboardFocusWithin Then
                    lbItem.Focus()
                End If
            End If
        End If
    End Sub

    Private Sub CanExecuteRemoveSelectedItem(sender As Object, e As CanExecuteRoutedEventArgs)
        e.CanExecute = CanRemoveSelectedItem()

    End Sub
    ''' <summary>
    ''' Needs a selection. While the list is running, the entry the player is currently on cannot be
    ''' removed, but every other entry can.
    ''' </summary>
    Private Function CanRemoveSelectedItem() As Boolean
        If MediaItemsListBox Is Nothing Then Return False

        If MediaItemsListBox.SelectedIndex < 0 Then Return False
        If _MediaListPlayer IsNot Nothing Then
            If _MediaListPlayer.IsListRunning Then
                If _MediaListPlayer.CurrentListItem IsNot Nothing Then
                    If _MediaListPlayer.CurrentListItem.Equals(MediaItemsListBox.SelectedItem) Then
                        Return False
                    End If
                End If
            End If
        End If
        Return True
    End Function
    ''' <summary>
    ''' Makes it so a pause 'iTem can be inserted into the pad.
    ''' </summary>
    ''' <remarks></remarks>
    Public Property InsertPauseItemCommand As DelegateCommand = New DelegateCommand(AddressOf InsertPauseItem, AddressOf CanInsertPauseItem)
    ''' <summary>
    ''' The pause goes before the selected entry, or at the end when nothing is selected.
    ''' CanInsertPauseItem always returns True, so this is allowed even while the list runs.
    ''' </summary>
    Private Sub InsertPauseItem()
        Dim pauseItem As New MediaListItem(MediaListItem.ListItemTypeEnum._Pause, Nothing)
        If MediaItemsListBox.SelectedIndex >= 0 Then
            MediaListViewModel.MediaList.Items.Insert(MediaItemsListBox.SelectedIndex, pauseItem)
        Else
            MediaListViewModel.MediaList.AddItem(pauseItem)

        End If

    End Sub

    Public Function CanInsertPauseItem() As Boolean
        Return True
    End Function

    Private _ShuffleCommand As DelegateCommand = New DelegateCommand(AddressOf ExecuteShuffleCommand, AddressOf CanExecuteShuffle)
    Public ReadOnly Property ShuffleCommand As DelegateCommand
        Get
            Return _ShuffleCommand
        End Get
    End Property

    ''' <summary>
    ''' Needs everything CanMassEditList needs, plus at least two items, since shuffling one item
    ''' changes nothing.
    ''' </summary>
    Private Function CanExecuteShuffle() As Boolean
        If Not CanMassEditList() Then Return False
        Return _MediaListViewModel.MediaList.Items.Count >= 2
    End Function
    Private Sub ExecuteShuffleCommand()
        Using New WaitCursor
            ' RandomizeList reorders the MediaList's item collection directly, under a wait
            ' cursor.
            RandomizeList(MediaListViewModel.MediaList.Items)
        End Using
    End Sub

    Private _AddRangeCommand As DelegateCommand = New DelegateCommand(AddressOf AddRangeAsync)
    Public ReadOnly Property AddRangeCommand As DelegateCommand
        Get
            Return _AddRangeCommand
        End Get
    End Property

    ''' <summary>
    ''' Adds a random selection of the media items in use within an id range. It requires the full
    ''' MyriadDatabase type and is blocked in RemoteMode. The user gives a start id, an end id and
    ''' how many to add, and the chosen ids are read in ascending order and appended.
    ''' </summary>
    Private Async Sub AddRangeAsync()
        If TypeOf _MyriadDatabase Is MyriadDatabase = False Then Exit Sub
        Dim MyriadDb = DirectCast(_MyriadDatabase, MyriadDatabase)
        If RemoteMode Then Exit Sub

        With MyriadDb
            Dim startIdText = ToInvariantString(1)
            If GoodInputbox.Show(Me, My.Resources.PlayoutStringResources.WhatIdStartRangeYouWantToAddToListQuestionText, startIdText, startIdText, My.Resources.PlayoutStringResources.AddRangeMediaItemsText, New GoodInputBoxParams(GoodInputBoxParams.ValidCharsEnum._Numeric, .DatabaseSettings.MaximumMediaReferenceLength)) = False Then Exit Sub
            ' Val reads the leading number of the text and yields 0 when there is none, so
            ' non-numeric input becomes 0 before IsMediaIdValid checks it.
            Dim startId = CInt(Val(startIdText))
            If .Media.IsMediaIdValid(startId) = False Then
                MessageBox.Show(My.Resources.PlayoutStringResources.YouMustEnterValidIdNumberForFirstMediaItemRangeText, GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
                Exit Sub
            End If

            ' The suggested end is ten past the start, capped at the database maximum. Example:
            ' start 100 with maximum 99999 suggests 110. The end must then lie between the start
            ' and the maximum.
            Dim endIdText = ToInvariantString(Min(startId + 10, .DatabaseSettings.Media.MaxMediaId))
            If GoodInputbox.Show(Me, My.Resources.PlayoutStringResources.WhatIdEndRangeYouWantToAddToListQuestionText, endIdText, endIdText, My.Resources.PlayoutStringResources.AddRangeMediaItemsText, New GoodInputBoxParams(GoodInputBoxParams.ValidCharsEnum._Numeric, .DatabaseSettings.MaximumMediaReferenceLength)) = False Then Exit Sub
            Dim endId = CInt(Val(endIdText))
            If IsInRange(endId, startId, .DatabaseSettings.Media.MaxMediaId) = False Then
                MessageBox.Show(My.Resources.PlayoutStringResources.YouMustEnterValidIdNumberForLastMediaItemRangeText, GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
                Exit Sub
            End If

            Dim idsInUse As List(Of Integer)
            Using wc As New WaitCursor
                ' Only ids actually in use in the range are offered. A Nothing result stops
                ' silently, while an empty result is reported to the user.
                idsInUse = .Media.ReadIdsInUse(startId, endId, False, False)
                If idsInUse Is Nothing Then Exit Sub
                If idsInUse.Count = 0 Then
                    wc.DisableCursorOverride = True
                    MessageBox.Show(My.Resources.PlayoutStringResources.ThereAreNoMediaItemsInUseInThatRangeText, GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
                    Exit Sub
                End If
            End Using

            Dim numberToAdd = idsInUse.Count
            If numberToAdd > 1 Then
                Dim numberText = ""
                If GoodInputbox.Show(Me, String.Format(My.Resources.PlayoutStringResources.HowManyInThatRangeDoYouWantToAddMaximum0QuestionText, numberToAdd), numberText, ToInvariantString(numberToAdd), My.Resources.PlayoutStringResources.AddRangeToListText, New GoodInputBoxParams(GoodInputBoxParams.ValidCharsEnum._Numeric, numberToAdd.ToString.Length)) = False Then Exit Sub
                ' The requested count is capped at the number available, and zero or less cancels.
                ' Example: 4 ids in use and 10 entered gives 4. With exactly one id in use, no
                ' count is asked for.
                numberToAdd = CInt(Min(Val(numberText), numberToAdd))
                If numberToAdd <= 0 Then Exit Sub
            End If

            ' More than 500 items needs explicit confirmation, with No as the default button.
            If numberToAdd > 500 AndAlso MessageBox.Show(String.Format(My.Resources.PlayoutStringResources.AreYouSureYouWantToAdd0ItemsThatMayTakeConsiderableAmountTimeText, numberToAdd.ToString), GetApplicationTitle(), MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.No) = MessageBoxResult.No Then Exit Sub

            Using New WaitCursor
                RandomizeList(idsInUse)
                ' The ids are shuffled, the first N taken and then sorted, so the selection is
                ' random but is added in ascending id order. Example: from 100, 103, 104 and 109,
                ' taking 2 might give 109 and 103, which are added as 103 then 109.
                Dim idsToRead = idsInUse.Take(numberToAdd).ToList
                idsToRead.Sort()
                Dim readResult = Await .Media.ReadItemsAsync(idsToRead, _StationId, False, MediaItemAdditionalInfoEnum._Attributes Or MediaItemAdditionalInfoEnum._RelatedMediaItems)
                If readResult Is Nothing Then Exit Sub
                If readResult.FailOrExceptionMessage > "" Then
                    MessageBox.Show(String.Format("{0}", readResult.FailOrExceptionMessage), GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
                    Exit Sub
                End If
                If readResult.Result IsNot Nothing Then
                    _MediaListViewModel.MediaList.AddRange(readResult.Result.ToList)
                End If
            End Using
        End With
    End Sub

    Private _FillWithScheduleCommand As DelegateCommand = New DelegateCommand(AddressOf FillWithScheduleAsync, AddressOf CanFillWithSchedule)
    Public ReadOnly Property FillWithScheduleCommand As DelegateCommand
        Get
            Return _FillWithScheduleCommand
        End Get
    End Property
    ''' <summary>
    ''' Needs the full MyriadDatabase type, no RemoteMode, and a non-negative stored station.
    ''' </summary>
    Private Function CanFillWithSchedule() As Boolean
        If _MyriadDatabase Is Nothing OrElse TypeOf _MyriadDatabase Is MyriadDatabase = False Then Return False
        If RemoteMode Then Return False
        Return _StationId >= 0
    End Function

    Private Async Sub FillWithScheduleAsync()
        If RemoteMode OrElse StationId < 0 OrElse TypeOf _MyriadDatabase Is MyriadDatabase = False Then Exit Sub
        Dim MyriadDb = DirectCast(_MyriadDatabase, MyriadDatabase)

        ' Clearing the _Date bit from _All lets the clock prompt edit every clock setting except
        ' the date.
        Dim clockFlags As EditClockWindow.EnableClockSettingsFlags = EditClockWindow.EnableClockSettingsFlags._All And Not EditClockWindow.EnableClockSettingsFlags._Date
        Dim selectedClock = Await DbCoreUIShared.PromptForClockSettingsAsync(Me, _MyriadDatabase, MyriadDb.Stations(_StationId), Nothing, -1, clockFlags)
        If selectedClock Is Nothing Then Exit Sub

        ' A scheduler is created for the pad's station and loaded from the database before items
        ' are chosen, with ExpectedUse set to _Pad.
        Dim sched As New Scheduler(MyriadDb.ScheduleStorage, _StationId)
        Await sched.LoadFromDatabaseAsync(False, False)

        Dim chooseParams As New Scheduler.ChooseItemsParams With {.Clock = selectedClock, .StationId = _StationId, .AttributesStationId = _AttributesStationId, .ExpectedUse = Scheduler.ChooseItemsParams.ExpectedUseEnum._Pad}
        Using New WaitCursor
            Dim chooseTask = sched.ChooseItemsBasicAsync(chooseParams, System.Threading.CancellationToken.None)
            Await chooseTask
            Dim logItems = chooseTask.Result
            ' The fill counts as failed when the result is Nothing, empty, or holds no entry with
            ' a MediaItem, so a schedule made only of gaps adds nothing.
            If logItems Is Nothing OrElse logItems.Count = 0 OrElse (From l In logItems Where l?.MediaItem IsNot Nothing).Any = False Then
                MessageBox.Show(My.Resources.PlayoutStringResources.NoItemsWereChosenByMyriadScheduleToAddToPadText, GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
                Exit Sub
            End If

            ' Log entries without a MediaItem become pause items. The items are gathered in a
            ' temporary list, added to the pad with one AddRange, and the temporary list is
            ' disposed by Using.
            Using scheduledList As New MediaList
                For Each li In logItems
                    If li.MediaItem IsNot Nothing Then
                        scheduledList.AddItem(li.MediaItem)
                    Else
                        Dim pauseItem As New MediaListItem(MediaListItem.ListItemTypeEnum._Pause, Nothing)
                        scheduledList.AddItem(pauseItem)
                    End If
                Next
                _MediaListViewModel.MediaList.AddRange(scheduledList)
            End Using
        End Using
    End Sub

#Region "Mixdown"

    ''' <summary>
    ''' Mixes down the pad to a MediaItem or a file
    ''' </summary>
    ''' <remarks></remarks>
    Private _MixdownToMediaItemCommand As DelegateCommand = New DelegateCommand(AddressOf ExecuteMixdownToMediaItemAsync, AddressOf CheckHasItems)
    Public ReadOnly Property MixdownToMediaItemCommand As DelegateCommand
        Get
            Return _MixdownToMediaItemCommand
        End Get
    End Property

    Private _MixdownToFileCommand As DelegateCommand = New DelegateCommand(AddressOf ExecuteMixdownToFileCommandAsync, AddressOf CheckHasItems)
    Public ReadOnly Property MixdownToFileCommand As DelegateCommand
        Get
            Return _MixdownToFileCommand
        End Get
    End Property

    ''' <summary>
    ''' Mixes the pad into the content of an existing audio media item chosen by the user. It
    ''' requires the full MyriadDatabase type, no RemoteMode, a current user and a list.
    ''' </summary>
    Private Async Sub ExecuteMixdownToMediaItemAsync()
        If RemoteMode OrElse TypeOf _MyriadDatabase Is MyriadDatabase = False Then Exit Sub
        Dim MyriadDb = DirectCast(_MyriadDatabase, MyriadDatabase)
        If MyriadDb?.DatabaseSettings?.Media Is Nothing OrElse _CurrentUser Is Nothing OrElse _MediaListViewModel?.MediaList Is Nothing Then Exit Sub

        With MyriadDb.DatabaseSettings.Media.PrimaryAudioFormat
            If .FormatType = AudioFormat.FormatTypeEnum._Wav Then
                ' A WAV file's size is limited by a 32-bit byte count, so the longest allowed
                ' mixdown is Integer.MaxValue divided by the format's bytes per second. Example:
                ' 44.1 kHz 16-bit stereo is 176400 bytes per second, which gives about 12174
                ' seconds, roughly 3h22m54s.
                Dim maxLength = TimeSpan.FromSeconds(Integer.MaxValue / .BytesPerSecond)
                If _MediaListViewModel.MediaList.TotalLength > maxLength Then
                    Await Dispatcher.InvokeAsync(Sub() MessageBox.Show(String.Format(My.Resources.PlayoutStringResources.YouCannotCreateMixdownAsWouldBeLargerThanMaximumSizeWavFileText, TrimmedTime(maxLength, TrimTimeParts.LHoursMinsSecs), My.Resources.DateTimeResources.HhMmSsText), GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation))
                    Exit Sub
                End If
            End If
        End With

        ' The browser opens at the last media id browsed, and the chosen id is remembered for next
        ' time.
        Dim targetItem = DbCoreUIShared.BrowseForMediaItem(MyriadDb, StationId, CurrentUser, Me, _CurrentUser.Preferences.MediaItems.LastBrowsedMediaId, MediaContentTypesEnum._Audio)
        If targetItem Is Nothing Then Exit Sub
        _CurrentUser.Preferences.MediaItems.LastBrowsedMediaId = targetItem.MediaId

        If CInt(targetItem.ContentExists) <> -1 AndAlso MessageBox.Show(String.Format(My.Resources.PlayoutStringResources.ThereAlreadySomethingInItem01AreYouSureWantToOverwriteItQuestionText, targetItem.MediaId, targetItem.ItemTitle), GetApplicationTitle(), MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.No) = MessageBoxResult.No Then Exit Sub

        ' One Random is shared across all items, so related-item choices vary between mixdowns.
        ' Pauses and entries without a MediaItem are left out, and every other entry is expanded
        ' into itself plus its related items. The pad's HookMode is copied over.
        Dim rnd As New Random
        Dim mixdownList As New MediaList
        With _MediaListViewModel.MediaList
            mixdownList.HookMode = .HookMode
            For Each listItem In .Items
                If listItem?.MediaItem IsNot Nothing Then
                    If listItem.ListItemType <> MediaListItem.ListItemTypeEnum._Pause Then
                        Dim flattenedItems = listItem.MediaItem.GetSelfAndRelatedAsFlattened(rnd, Nothing, listItem.MediaItem.RequireAllRelatedMediaItemsToBeValid)
                        If flattenedItems IsNot Nothing Then
                            mixdownList.AddRange(flattenedItems.ToList)
                        End If
                    End If
                End If
            Next
        End With

        ' The progress bar is optional. Without an AppCallback, the mixdown runs with a Nothing
        ' progress object.
        Dim progress As ProgressClass = Nothing
        If AppCallback IsNot Nothing Then
            progress = AppCallback.RequestDockedProgressBar(Me, IAppCallback.RequestProgressBarStyleEnum._Standard)
            If progress IsNot Nothing Then
                progress.MultiLineCaption = My.Resources.PlayoutStringResources.MixingDownEllipsisText
                AppCallback.DisplayDockedProgressBar(Me, progress)
            End If
        End If

        Dim importParams As New MyriadMedia.ImportMediaListParams
        With importParams
            .Progress = progress
            .Items = mixdownList
            .HookMode = _MediaListViewModel.MediaList.HookMode
            ' The default title counts the flattened items, not the pad entries. Example: 3 pad
            ' entries expanding to 5 items give a title built with 5.
            .ItemTitleOverride = String.Format(My.Resources.PlayoutStringResources.PadMixdown0ItemsText, .Items.Items.Count)
        End With

        Dim importTask = MyriadDb.Media.ImportMediaListMixDownAsync(targetItem.MediaId, importParams)
        Await importTask
        Await Task.Delay(500)

        If AppCallback IsNot Nothing Then
            AppCallback.ReleaseDockedProgressBar(Me, progress)
            progress = Nothing
        End If

        Dim metrics As New Dictionary(Of String, Double)
        metrics("numberOfItems") = mixdownList.Items.Count
        metrics("mixdownDuration") = mixdownList.TotalLength.TotalMilliseconds
        ' HookMode is a Boolean, and CDbl converts True to -1 and False to 0, so that is how the
        ' metric records it.
        metrics("hookMode") = CDbl(mixdownList.HookMode)
        MetricsWatcher.TrackEvent("MixdownToMediaItem", Nothing, metrics)

        ' The list is disposed only after the metrics have read its count and total length.
        mixdownList.Dispose()
        mixdownList = Nothing

        ' The success message names ResultingMediaItem from the import parameters, which the
        ' import task fills in.
        If importTask.Result Then
            MessageBox.Show(String.Format(My.Resources.PlayoutStringResources.YourListHasBeenMixedDownTo0Text, importParams.ResultingMediaItem.ToString), GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Information)
        End If
    End Sub

    ''' <summary>
    ''' Renders the pad to an audio file chosen by the user. Unlike the media-item mixdown, it needs
    ''' no database type check up front. It does use the database settings later for the fallback
    ''' format and the cue-sheet options.
    ''' </summary>
    Private Async Sub ExecuteMixdownToFileCommandAsync()
        If RemoteMode Then Exit Sub

        Dim sfd As New SaveFileDialog
        ' The suggested file name reflects HookMode, so hook mixdowns and full mixdowns default to
        ' different names.
        Dim exportFilename As String = If(_MediaListViewModel.MediaList.HookMode, "hookmixdown.wav", "mixdown.wav")

        Dim filter = MultimediaApi.GetExportFormatFilter(AudioFormat.FormatTypeEnum._AllExportable, "|")
        ' A file-dialog filter has to consist of description and pattern pairs, so a trailing
        ' separator from the export filter list is removed before it is assigned.
        If Right(filter, 1) = "|" Then
            filter = filter.Remove(filter.Count - 1)
        End If
        sfd.Filter = filter
        sfd.FilterIndex = 0
        sfd.FileName = exportFilename
        sfd.Title = My.Resources.PlayoutStringResources.MixDownToFileText
        sfd.OverwritePrompt = True
        sfd.CheckPathExists = True
        Try
            If sfd.ShowDialog(Window.GetWindow(Me)) <> True Then Exit Sub
        Catch ex As Exception
            ReportError(My.Resources.PlayoutStringResources.DisplayingSaveAsDialogWindowToDetermineLocationToExportMixdownFileToText, ex)
            Exit Sub
        End Try
        exportFilename = sfd.FileName
        sfd = Nothing

        Try
            ' The existing file is deleted before mixing, through the DFS-aware helper when that
            ' compatibility mode is on. If the delete fails, the user is told and the command
            ' stops.
            If File.Exists(exportFilename) Then
                If DbCoreShared.UseDFSCompatibility Then
                    GeneralEx.DFSDelete(exportFilename)
                Else
                    File.Delete(exportFilename)
                End If
            End If
        Catch ex As Exception
            ReportError(String.Format(My.Resources.MediaResources.DeletingTheExistingFileValueText, exportFilename), ex)
            Exit Sub
        End Try

        ' The output format type is taken from the chosen file's extension. An unrecognised
        ' extension stops the command.
        Dim formatType = MultimediaMethods.GetAudioFormatTypeFromFileExtension(exportFilename)
        If formatType = AudioFormat.FormatTypeEnum._Unknown OrElse _MediaListViewModel?.MediaList Is Nothing Then Exit Sub

        Dim rnd As New Random
        Dim mixdownList As New MediaList
        With _MediaListViewModel.MediaList
            mixdownList.HookMode = .HookMode
            For Each listItem In .Items
                If listItem?.MediaItem IsNot Nothing Then
                    If listItem.ListItemType <> MediaListItem.ListItemTypeEnum._Pause Then
                        Dim flattenedItems = listItem.MediaItem.GetSelfAndRelatedAsFlattened(rnd, Nothing, listItem.MediaItem.RequireAllRelatedMediaItemsToBeValid)
                        If flattenedItems IsNot Nothing Then
                            mixdownList.AddRange(flattenedItems.ToList)
                        End If
                    End If
                End If
            Next
        End With
        If mixdownList.Items.Count <= 0 Then Exit Sub

        ' The suggested sample rate and channel count come from the first flattened item that has
        ' an audio format, and otherwise from the database's primary format. The user can change
        ' them in the format chooser, and cancelling it stops the command.
        Dim firstFormat = (From m In mixdownList.Items Where m.MediaItem.AudioFormat IsNot Nothing Select m.MediaItem.AudioFormat).FirstOrDefault
        Dim exportFormat As AudioFormat
        If firstFormat IsNot Nothing Then
            exportFormat = New AudioFormat(formatType, firstFormat.SampleRate, firstFormat.Channels)
        Else
            exportFormat = New AudioFormat(formatType, _MyriadDatabase.DatabaseSettings.Media.PrimaryAudioFormat.SampleRate, _MyriadDatabase.DatabaseSettings.Media.PrimaryAudioFormat.Channels)
        End If

        If MultimediaUIMethods.ShowFormatChooser(exportFormat, Window.GetWindow(Me), formatType, AudioFormat.FormatChooserSectionEnum._All) = False Then Exit Sub

        With exportFormat
            If .FormatType = AudioFormat.FormatTypeEnum._Wav Then
                ' The same 32-bit WAV size limit is checked, this time against the format the user
                ' actually chose.
                Dim maxLength = TimeSpan.FromSeconds(Integer.MaxValue / .BytesPerSecond)
                If mixdownList.TotalLength > maxLength Then
                    Await Dispatcher.InvokeAsync(Sub() MessageBox.Show(String.Format(My.Resources.PlayoutStringResources.YouCannotCreateMixdownAsWouldBeLargerThanMaximumSizeWavFileText, TrimmedTime(maxLength, TrimTimeParts.LHoursMinsSecs), My.Resources.DateTimeResources.HhMmSsText), GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation))
                    Exit Sub
                End If
            End If
        End With

        Dim progress As ProgressClass = Nothing
        If AppCallback IsNot Nothing Then
            progress = AppCallback.RequestDockedProgressBar(Me, IAppCallback.RequestProgressBarStyleEnum._Standard)
            If progress IsNot Nothing Then
                progress.MultiLineCaption = My.Resources.PlayoutStringResources.MixingDownToFileEllipsisText
                AppCallback.DisplayDockedProgressBar(Me, progress)
            End If
        End If

        Dim mixdownParams As New MediaList.MixdownParams
        With mixdownParams
            .Filename = exportFilename
            .AudioFormat = exportFormat
            .Progress = progress
            .HookMode = mixdownList.HookMode
        End With

        ' MixdownToFile runs on a thread-pool thread so the UI stays responsive. Its Boolean
        ' result decides whether the cue sheet and the success prompt follow.
        Dim mixdownTask = Task.Run(Function() mixdownList.MixdownToFile(mixdownParams))
        Await mixdownTask

        If mixdownTask.Result AndAlso _MyriadDatabase.DatabaseSettings.Media.ExportCueSheetInformation Then
            ' The cue sheet is written beside the audio file, with its type taken from the
            ' extension without the dot. Example: C:\out\mix.mp3 gives C:\out\mix.cue with type
            ' mp3. It uses the now-playing entries the mixdown filled in.
            MyriadMedia.WriteNowPlayingToCueFile(Path.ChangeExtension(exportFilename, "cue"), MyriadDatabaseBasic.DatabaseSettings.Media.ExportCueSheetFileFormat, Path.GetExtension(exportFilename).Replace(".", ""), My.Resources.PlayoutStringResources.PadListMixdownText, "", mixdownParams.PopulatedNowPlayingItems)
        End If

        Await Task.Delay(500)

        If AppCallback IsNot Nothing Then
            AppCallback.ReleaseDockedProgressBar(Me, progress)
            progress = Nothing
        End If

        Dim metrics As New Dictionary(Of String, Double)
        metrics("numberOfItems") = mixdownList.Items.Count
        metrics("mixdownDuration") = mixdownList.TotalLength.TotalMilliseconds
        metrics("hookMode") = CDbl(mixdownList.HookMode)
        MetricsWatcher.TrackEvent("MixdownToFile", Nothing, metrics)

        mixdownList.Dispose()
        mixdownList = Nothing

        If mixdownTask.Result Then
            If _CurrentUser?.Preferences?.MediaItems?.PromptShowInExplorerAfterExport = True AndAlso MessageBox.Show(String.Format(My.Resources.PlayoutStringResources.YourMixdownHasBeenExportedTo011DoYouWantToSeeInExplorerQuestionText, exportFilename, vbCrLf), GetApplicationTitle(), MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.No) = MessageBoxResult.Yes Then
                Try
                    ' The /select switch opens Explorer with the exported file highlighted. The
                    ' quotes keep paths that contain spaces intact.
                    Process.Start("explorer.exe", "/select,""" & exportFilename & """")
                Catch ex As Exception
                End Try
            End If
        End If
    End Sub

#End Region


    ''' <summary>
    ''' Sends the MediaList to the PadPlayer
    ''' </summary>
    ''' <remarks></remarks>
    Public Property SendToPlayerCommand As DelegateCommand = New DelegateCommand(AddressOf SendToPlayer, AddressOf CheckHasItems)

    ''' <summary>
    ''' Passes -1, which is outside the player range, so the first available player is used.
    ''' </summary>
    Private Async Sub SendToPlayer()
        Await SendToPlayerAsync(-1)
    End Sub

    ''' <summary>
    ''' Builds a new playlist from the pad and cues it on one player, leaving the pad itself
    ''' unchanged. Returns False when there are no items, no list player, no media players, nothing
    ''' resolvable, or no player.
    ''' </summary>
    Public Async Function SendToPlayerAsync(playerIndex As Integer) As Task(Of Boolean)
        If _MediaListViewModel Is Nothing Then Return False
        If _MediaListViewModel.MediaList.Items.Count <= 0 Then Return False
        If _MediaListPlayer Is Nothing Then Return False
        If _MediaListPlayer.MediaPlayers Is Nothing Then Return False

        Dim playList As New MediaList With {.HookMode = _MediaListViewModel.MediaList.HookMode}
        For i = 0 To _MediaListViewModel.MediaList.Items.Count - 1
            Dim listItem = _MediaListViewModel.MediaList.Items(i)
            ' Only a pause in the first position is dropped. Example: pause, A, pause, B resolves
            ' A, the second pause and B.
            If Not (i = 0 And listItem.ListItemType = MediaListItem.ListItemTypeEnum._Pause) Then
                ' Each entry is resolved for StationId and AttributesStationId at the current UTC
                ' time. Resolution gives either a list of items, which is added whole, or a single
                ' item. An entry that gives neither is skipped.
                Dim resolved = MediaEngCoreShared.ResolveActualMediaToPlay(listItem.MediaItem, StationId, AttributesStationId, Date.UtcNow, 0)
                If resolved.ItemsList IsNot Nothing Then
                    playList.AddRange(resolved.ItemsList)
                ElseIf resolved.ItemToPlay IsNot Nothing Then
                    playList.AddItem(resolved.ItemToPlay)
                End If
            End If
        Next
        If playList.Items.Count = 0 Then Return False

        Dim players = _MediaListPlayer.MediaPlayers
        Dim player As MediaPlayerBase
        ' An index that IsInRange accepts between 1 and NumberPlayers picks that player directly.
        ' Anything else asks for an available player suited to the playlist's summary content
        ' type.
        If IsInRange(playerIndex, 1, players.NumberPlayers) Then
            player = players.Players(playerIndex)
        Else
            player = players.GetAvailablePlayer(playList.SummaryMediaItem.EffectiveContentType)
        End If
        If player Is Nothing Then Return False

        Return Await player.CueListAsync(playList, Nothing)
    End Function

    ''' <summary>
    ''' Sends the Pad to the Log
    ''' </summary>
    Public Property SendToLogCommand As DelegateCommand = New DelegateCommand(AddressOf SendToLogAsync, AddressOf CanSendToLog)
    ''' <summary>
    ''' Sending needs items, a non-negative station and the log enabled. The setters of StationId
    ''' and IsLogEnabled re-raise this check.
    ''' </summary>
    Private Function CanSendToLog() As Boolean
        If CheckHasItems() = False Then Return False
        If StationId < 0 Then Return False
        If IsLogEnabled = False Then Return False
        Return True
    End Function

    ''' <summary>
    ''' Turns the pad into a new hour in the station's scheduled log. The user's permission to
    ''' mass-edit the log is checked before the log is fetched.
    ''' </summary>
    Private Async Sub SendToLogAsync()
        If _MediaListViewModel Is Nothing OrElse _MediaListViewModel.MediaList.Items.Count <= 0 Then Exit Sub
        If CurrentUser.MyriadPermissions.Log.CanMassEditLog = False Then
            MessageBox.Show(My.Resources.PlayoutStringResources.YouDoNotHaveCorrectPermissionsToMassEditLogByAddingNewHourText, GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
            Exit Sub
        End If

        Dim playoutLog = _MyriadDatabase.GetSharedPlayoutLog(StationId, False)
        If playoutLog Is Nothing Then
            MessageBox.Show(My.Resources.PlayoutStringResources.PadCouldNotBeSentToLogStationIdMeStationIdAsCouldNotBeFoundText, GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
            Exit Sub
        End If

        With playoutLog
            Dim logItems As New LogItemsList
            Dim hourStart As DateTime
            Dim dateTimeParams As SelectDateTimeWindow.SelectDateTimeWindowParams
            Dim hourStartItem As LogItem

            ' The suggested hour is the next whole local hour. Example: at 14:37 it suggests
            ' 15:00.
            hourStart = Now.Date.AddHours(Now.Hour + 1)
            dateTimeParams = New SelectDateTimeWindow.SelectDateTimeWindowParams With {.ShowSeconds = False, .TimeCanOnlySelectHours = True}
            Dim hourStartUtc = hourStart.ToUniversalTime
            ' The dialog works on a UTC value. Its answer is converted back to local time and
            ' truncated to the hour, then converted to UTC again, so minutes never reach the log.
            ' Example: picking 16:20 local gives 16:00.
            If SelectDateTimeWindow.Show(hourStartUtc, My.Resources.PlayoutStringResources.WhichHourInLogDoYouWantToSendThisListToQuestionText, My.Resources.PlayoutStringResources.SendToScheduledLogText, dateTimeParams) = False Then Exit Sub

            hourStart = hourStartUtc.ToLocalTime
            hourStart = hourStart.Date.AddHours(hourStart.Hour)
            hourStartUtc = hourStart.ToUniversalTime

            If PlayoutCoreShared.CanEditHourResult(playoutLog, hourStartUtc, False) <> PlayoutCoreShared.CanEditHourResultEnum._CanEdit Then Exit Sub

            ' An hour that already exists in the log is never overwritten. The user is told and
            ' nothing is sent.
            If .ReadHourStartItem(hourStartUtc, False) IsNot Nothing Then
                MessageBox.Show(String.Format(My.Resources.PlayoutStringResources.Hour0AlreadyExistsInScheduledLogText, hourStart), GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
                Exit Sub
            End If

            ' The hour-start item goes first, carrying the sequence base derived from the UTC hour
            ' and running in automatic mode.
            hourStartItem = New ILog.HourStartItem With {.SequenceBase = LogItemSequence.GetSequenceBaseFromUtcDateTime(hourStartUtc), .HourStartDateTimeUtc = hourStartUtc, .ShowName = My.Resources.PlayoutStringResources.HourFromPadText, .HourMode = DbCoreShared.QaeModeEnum._Auto}.GetAsLogItem(Of LogItem)()
            logItems.Add(hourStartItem)

            For i = 0 To _MediaListViewModel.MediaList.Items.Count - 1
                Dim listItem = _MediaListViewModel.MediaList.Items(i)
                If listItem.ListItemType = MediaListItem.ListItemTypeEnum._Pause Then
                    ' A pause sets the previous log item to stop instead of adding an entry. A
                    ' pause at index 0 is skipped so that it does not mark the hour-start item.
                    ' Example: A, pause, B gives hour start, A with stop, then B.
                    If i <> 0 AndAlso logItems.Count > 0 Then
                        logItems.Last.ChainType = LogItemChainTypeEnum._Stop
                    End If
                Else
                    ' Each item is reread with all additional info for the station before it is
                    ' converted. Items whose read fails are left out of the hour.
                    Dim readResult = Await _MyriadDatabase.MediaBasic.ReadItemAsync(listItem.MediaItem.MediaId, StationId, AttributesStationId, MediaItemAdditionalInfoEnum._All, MediaItemExtraInfoEnum._None, False)
                    If readResult?.Result IsNot Nothing Then
                        Dim newLogItem = .GetNewLogItemFromMediaItem(readResult.Result)
                        If newLogItem IsNot Nothing Then
                            logItems.Add(newLogItem)
                        End If
                    End If
                End If
            Next

            ' If only the hour-start item remains, there is nothing to send.
            If logItems.Count <= 1 Then Exit Sub

            If .AddHour(hourStartUtc, logItems, True, My.Resources.PlayoutStringResources.SentFromPadText, True, False) Then
                MessageBox.Show(String.Format(My.Resources.PlayoutStringResources.YourListHasBeenSentToLogForText, hourStartUtc.ToLocalTime.ToString), GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Information)
            End If
        End With
    End Sub

    Private Sub PadView_MouseDown(sender As Object, e As MouseButtonEventArgs) Handles Me.MouseDown
        Try
            Me.Focus()
        Catch ex As Exception
        End Try
    End Sub

#Region "View Properties"
    ''' <summary>
    ''' Gets or sets whether the control is operating in Remote Mode
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property RemoteMode As Boolean
        Get
            ' DependencyObject values can only be read on their owning thread, and commands may
            ' run on other threads, so off-thread reads are marshalled through the Dispatcher.
            If Me.CheckAccess() Then
                Return GetValue(RemoteModeProperty)
            Else
                Return Dispatcher.Invoke(Function() GetValue(RemoteModeProperty))
            End If
        End Get
        Set(value As Boolean)
            SetValue(RemoteModeProperty, value)
        End Set
    End Property
    ''' <summary>
    ''' Defaults to False. While True, AddRange, FillWithSchedule and both mixdowns are refused.
    ''' </summary>
    Public Shared ReadOnly RemoteModeProperty As DependencyProperty = DependencyProperty.Register("RemoteMode", GetType(Boolean), GetType(PadView), New PropertyMetadata(False))

    Public Property ShowPlayControls As Boolean
        Get
            Return GetValue(ShowPlayControlsProperty)
        End Get
        Set(value As Boolean)
            SetValue(ShowPlayControlsProperty, value)
        End Set
    End Property
    Public Shared ReadOnly ShowPlayControlsProperty As DependencyProperty = DependencyProperty.Register("ShowPlayControls", GetType(Boolean), GetType(PadView), New PropertyMetadata(True))


    Public Property ShowSendToLog As Boolean
        Get
            Return GetValue(ShowSendToLogProperty)
        End Get
        Set(value As Boolean)
            SetValue(ShowSendToLogProperty, value)
        End Set
    End Property
    Public Shared ReadOnly ShowSendToLogProperty As DependencyProperty = DependencyProperty.Register("ShowSendToLog", GetType(Boolean), GetType(PadView), New PropertyMetadata(True))
#End Region

#Region "Preferences"
    ''' <summary>
    ''' The field's type is PadTilePreferences, so any value assigned through TilePreferences must
    ''' be a PadTilePreferences or Nothing for the assignment to convert.
    ''' </summary>
    Private _TilePreferences As New PadTilePreferences
    Public Property TilePreferences As PreferencesBase Implements IViewTilePreferences.TilePreferences
        Get
            Return _TilePreferences
        End Get
        Set(ByVal Value As PreferencesBase)
            ' While no preferences are stored, any value is accepted. Both property names are
            ' announced, because PadTilePreferences exposes the same object.
            If (_TilePreferences Is Nothing OrElse _TilePreferences.Equals(Value) = False) Then
                _TilePreferences = Value
                Dim myps = _TilePreferences
                NotifyPropertyChanged("TilePreferences")
                NotifyPropertyChanged("PadTilePreferences")
            End If
        End Set
    End Property
    Public ReadOnly Property PadTilePreferences As PadTilePreferences
        Get
            Return _TilePreferences
        End Get
    End Property
    Public Sub ResetPreferences() Implements IViewTilePreferences.ResetPreferences
        ' Goes through the setter, so both preference notifications fire with fresh defaults.
        TilePreferences = New PadTilePreferences
    End Sub
#End Region

#Region "Ribbon"
    Private Sub PadView_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        ' Sets Language from the current thread culture so that bound dates, times and numbers
        ' format for the user's locale instead of the WPF default language.
        Language = XmlLanguage.GetLanguage(System.Threading.Thread.CurrentThread.CurrentCulture.Name)

    End Sub


    ''' <summary>
    ''' Returns a list of the Ribbon views
    ''' </summary>
    ''' <returns></returns>
    Public Function GetAllRibbonViews() As List(Of RadRibbonView) Implements IViewRibbon.GetAllRibbonViews
        ' The pad has a single ribbon, so the list always has exactly one element.
        Return New List(Of RadRibbonView) From {trRibbonControl}
    End Function


#End Region

End Class
