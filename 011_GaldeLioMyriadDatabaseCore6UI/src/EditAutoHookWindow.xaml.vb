' Edits an auto hook log item in a WPF window. The constructor binds the window to a database, a
' station, a media engine and an app callback. SetLogItemAsync must run before OK, populate or cue
' actions, because those read _LogItem, Params and MediaListViewModel. It loads Params from JSON
' in the log item's InformationString(1) and, in live mode, rebuilds the hooked media list from
' JSON in Settings. Every edit to the list raises MediaListChangedEvent, whose handler fills the
' new view models, refreshes the commands and re-cues the embedded player. ProcessOk writes Params
' and the list back into the log item as JSON, along with the live flag in Information(3).
Imports System.Collections.Specialized
Imports System.ComponentModel
Imports System.Windows
Imports GaldeLio.Common6
Imports GaldeLio.Common6.UI
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadMediaEngineCore6
Imports Newtonsoft.Json
Imports Prism.Commands

''' <summary>
''' Interaction logic for EditAutoHookWindow.xaml
''' </summary>
Public Class EditAutoHookWindow
    Inherits Window
    Implements INotifyPropertyChanged

    Public Shadows Event PropertyChanged As PropertyChangedEventHandler _
        Implements INotifyPropertyChanged.PropertyChanged
    ''' <summary>
    ''' Raises PropertyChanged with a literal name, so each name passed in must match the bound
    ''' property's name exactly or the binding will not refresh.
    ''' </summary>
    Protected Friend Shadows Sub NotifyPropertyChanged(ByVal propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

    ''' <summary>
    ''' Built around this window; the OK and Cancel paths report to it through TrackEvent,
    ''' UserClickedOk and UserClickedCancel.
    ''' </summary>
    Private ReadOnly _WindowWatcher As New Common6.Metrics.WindowWatcher(Me)
    Private ReadOnly _AppCallback As IAppCallback
    Private _MyriadDatabase As MyriadDatabase
    Public Property MyriadDatabase As MyriadDatabase
        Get
            Return _MyriadDatabase
        End Get
        Set(ByVal value As MyriadDatabase)
            ' The first assignment always notifies while the backing field is Nothing, even when
            ' value is also Nothing; after that it notifies only when Equals reports a different
            ' value.
            If _MyriadDatabase Is Nothing OrElse Not _MyriadDatabase.Equals(value) Then
                _MyriadDatabase = value
                NotifyPropertyChanged("MyriadDatabase")
            End If
        End Set
    End Property

    Private _StationId As Integer
    Public Property StationId As Integer
        Get
            Return _StationId
        End Get
        Set(ByVal value As Integer)
            If Not _StationId.Equals(value) Then
                _StationId = value
                NotifyPropertyChanged("StationId")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Looked up once in the constructor from the station id, and passed alongside StationId
    ''' whenever a media item view model is filled from the database; changing StationId later does
    ''' not recompute it.
    ''' </summary>
    Private _AttributesStationId As Integer
    ''' <summary>
    ''' The station's shared playout log, which supplies the default auto hook params and the
    ''' populate routine used by PopulateList.
    ''' </summary>
    Private _Log As MyriadLog
    ''' <summary>
    ''' Set by SetLogItemAsync when a live-mode list stored in Settings could not be read; ProcessOk
    ''' checks it so that an empty list does not overwrite the stored data.
    ''' </summary>
    Private _StoredListLoadFailed As Boolean
    Private _LogItem As LogItem
    Public ReadOnly Property LogItem As LogItem
        Get
            Return _LogItem
        End Get
    End Property

    ''' <summary>
    ''' The setter only swaps the whole object; the media buttons change members such as
    ''' StartMediaId in place, without going through this setter.
    ''' </summary>
    Private _Params As AutoHookParams
    Public Property Params As AutoHookParams
        Get
            Return _Params
        End Get
        Set(value As AutoHookParams)
            If _Params Is Nothing OrElse Not _Params.Equals(value) Then
                _Params = value
                NotifyPropertyChanged("Params")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Decides how OK and Cancel end the window: Close when True, DialogResult when False.
    ''' </summary>
    Public Property IsNonModal As Boolean

    Private _ShowPopulateListOptions As Boolean
    Public Property ShowPopulateListOptions As Boolean
        Get
            Return _ShowPopulateListOptions
        End Get
        Set(value As Boolean)
            If Not _ShowPopulateListOptions.Equals(value) Then
                _ShowPopulateListOptions = value
                NotifyPropertyChanged("ShowPopulateListOptions")
            End If
        End Set
    End Property

    Private Sub New()
        MyBase.New
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Calls GetStationAttributesId and GetSharedPlayoutLog on database directly, so database must
    ''' not be Nothing; the media engine is handed to the embedded player view.
    ''' </summary>
    Public Sub New(ByVal database As MyriadDatabase, ByVal stationId As Integer, ByVal mediaEngine As MyriadMediaEngineCore6.MediaEngine, ByVal showPopulateListOptions As Boolean, ByVal appCallback As IAppCallback)
        InitializeComponent
        MyriadDatabase = database
        Me.StationId = stationId
        _AttributesStationId = database.GetStationAttributesId(stationId)
        _Log = database.GetSharedPlayoutLog(stationId, False)
        _AppCallback = appCallback
        SimpleMediaPlayerView.MediaEngine = mediaEngine
        Me.ShowPopulateListOptions = showPopulateListOptions
    End Sub

    ''' <summary>
    ''' Inside this class, Show resolves to this private wrapper, which calls Window.Show.
    ''' </summary>
    Private Shadows Sub [Show]
        MyBase.Show()
    End Sub

    ''' <summary>
    ''' Any exception from deserializing InformationString(1) is swallowed and treated like a
    ''' missing value, so invalid JSON falls through to the station defaults and then to a new
    ''' AutoHookParams.
    ''' </summary>
    Public Async Function SetLogItemAsync(ByVal logItem As LogItem) As Task
        _LogItem = logItem
        _StoredListLoadFailed = False
        Dim loadedParams As AutoHookParams = Nothing
        Try
            loadedParams = JsonConvert.DeserializeObject(Of AutoHookParams)(logItem.InformationString(1))
        Catch ex As Exception
        End Try
        If loadedParams Is Nothing Then loadedParams = CloneObject.CloneEx(_Log.StationSettings.AutoHooks.Defaults)
        If loadedParams Is Nothing Then loadedParams = New AutoHookParams
        Params = loadedParams

        ' Created in hook mode with internal updates inhibited, so adding each stored item does
        ' not trigger a recompute.
        Dim newMediaList As New MediaList(New MediaItems, True) With {
            .HookMode = True,
            .InhibitUpdateInternalVars = True}
        ' The stored list is rebuilt only in live mode and only when Settings holds non-blank
        ' text; otherwise the list starts empty.
        If Params.LiveMode AndAlso Not String.IsNullOrWhiteSpace(logItem.Settings) Then
            Try
                Dim hookdData As List(Of AutoHookListItem) = JsonConvert.DeserializeObject(Of List(Of AutoHookListItem))(logItem.Settings)
                ' A single batch read for every stored MediaId at this station, instead of one
                ' read per entry.
                Dim mediaItemsResult As ObjectResult(Of MediaItems) = Await MyriadDatabase.Media.ReadItemsAsync(hookdData.Select(Function(i) i.MediaId).ToList, Me._StationId, False, MediaItemAdditionalInfoEnum.None)
                If mediaItemsResult?.Result IsNot Nothing Then
                    For Each hookItem In hookdData
                        ' A stored entry whose MediaId is absent from the result is dropped
                        ' without notice; if a MediaId appears twice, each entry is matched to the
                        ' same database item.
                        Dim hookMediaItem As MediaItem = mediaItemsResult.Result.FirstOrDefault(Function(item1) item1.MediaId = hookItem.MediaId)
                        If hookMediaItem IsNot Nothing Then
                            ' The hook is changed on the DeepCopy result rather than on the item
                            ' held in mediaItemsResult.
                            hookMediaItem = hookMediaItem.DeepCopy
                            Dim sectionTiming As MediaTiming = Nothing
                            ' Bounds of 0 and 0 give a plain entry with no section timing; a start
                            ' of 12.5 with an end of 0 gives a MediaTiming of 12.5s to 0s, which
                            ' is also set as the hook.
                            If hookItem.SectionStartSeconds > 0 OrElse hookItem.SectionEndSeconds > 0 Then
                                sectionTiming = New MediaTiming(TimeSpan.FromSeconds(hookItem.SectionStartSeconds), TimeSpan.FromSeconds(hookItem.SectionEndSeconds))
                                hookMediaItem.Hook.SetStartAndEnd(sectionTiming)
                            End If
                            newMediaList.AddItem(New MediaListItem(hookItem.ListItemType, hookMediaItem, sectionTiming) With {
                                .VolumeChanges = hookItem.VolumeChanges})
                        End If
                    Next
                    ' we have stored the list items directly in logItem.Settings, so no need to hook items up to the list. We just want their original hook values.
                    newMediaList.InhibitUpdateInternalVars = False
                    ' Internal vars stay inhibited while items are added and are recomputed once
                    ' here. In every other case the flag is cleared after this block.
                    newMediaList.UpdateInternalVars()
                Else
                    ' A read that returns Nothing flags the failure, and the list stays empty.
                    _StoredListLoadFailed = True
                End If
            Catch ex As Exception
                ' Bad JSON, a Nothing list from the deserializer, or a failed read all land here
                ' and flag the failure.
                _StoredListLoadFailed = True
            End Try
        End If
        ' Clears the inhibit flag on the paths that skipped the rebuild, so that later edits
        ' recompute the list.
        newMediaList.InhibitUpdateInternalVars = False

        Dim newMediaListViewModel As New MediaListViewModel(newMediaList)
        For Each item In newMediaListViewModel.Items
            ' Fills each view model from the database before the list is published to the
            ' bindings.
            DbCoreShared.SetMediaItemViewModelFromDatabase(item, _MyriadDatabase, StationId, _AttributesStationId)
        Next
        ' Assigning through the property rewires the WithEvents field, so the change handler now
        ' follows the new list; the player is cued afterwards.
        MediaListViewModel = newMediaListViewModel
        Await CueMediaItemAsync()
    End Function

    ''' <summary>
    ''' ProcessOk takes no parameter, so the command's MediaItemViewModel argument is ignored.
    ''' </summary>
    Public ReadOnly Property OkCommand As DelegateCommand(Of MediaItemViewModel) = New DelegateCommand(Of MediaItemViewModel)(AddressOf ProcessOk)

    ''' <summary>
    ''' Set only by the Cancel button handler; ProcessOk never changes it.
    ''' </summary>
    Public Cancelled As Boolean
    Private Sub ProcessOk()
        ' Three outcomes: live mode with a failed load and an empty list leaves Settings and
        ' Information(3) alone; live mode with a list rewrites both; any other case clears
        ' Settings and sets Information(3) to 0. InformationString(1) is rewritten in all three.
        If Params.LiveMode AndAlso _StoredListLoadFailed AndAlso MediaListViewModel?.MediaList?.Items IsNot Nothing AndAlso MediaListViewModel.MediaList.Items.Count = 0 Then
            ' The stored list could not be read, so Settings and NumberItems keep their stored values.
        ElseIf Params.LiveMode AndAlso MediaListViewModel?.MediaList?.Items IsNot Nothing Then
            ' Counts full items plus sections; for example, 3 full items and 2 sections give 5.
            Params.NumberItems = MediaListViewModel.MediaList.FullCount + MediaListViewModel.MediaList.SectionCount
            Dim hookedItems As New List(Of AutoHookListItem)
            For Each listItem In MediaListViewModel.MediaList.Items
                ' Skips Nothing entries and Section entries with no SectionTiming, because no
                ' section bounds could be written for them.
                If listItem?.MediaItem IsNot Nothing AndAlso (listItem.ListItemType <> MediaListItem.ListItemTypeEnum.Section OrElse listItem.SectionTiming IsNot Nothing) Then
                    hookedItems.Add(New AutoHookListItem With {
                                    .MediaId = listItem.MediaItem.MediaId,
                                    .ListItemType = listItem.ListItemType,
                                    .SectionStartSeconds = If(listItem.ListItemType = MediaListItem.ListItemTypeEnum.Section, ModGeneral.RoundUpToMillisecond(listItem.SectionTiming.Start).TotalSeconds, 0),
                                    .SectionEndSeconds = If(listItem.ListItemType = MediaListItem.ListItemTypeEnum.Section, ModGeneral.RoundUpToMillisecond(listItem.SectionTiming.End).TotalSeconds, 0),
                                    .VolumeChanges = listItem.VolumeChanges})
                End If
            Next
            _LogItem.Settings = JsonConvert.SerializeObject(hookedItems)
            ' 1 marks that Settings holds a stored list; the else branch writes 0 when it clears
            ' Settings.
            _LogItem.Information(3) = 1
        Else
            _LogItem.Settings = Nothing
            _LogItem.Information(3) = 0
        End If
        _LogItem.InformationString(1) = JsonConvert.SerializeObject(Params)

        ' liveMode is stored as "True" or "False" through CStr, and numberItems as an
        ' invariant-culture string.
        Dim propertyDictionary As New Dictionary(Of String, String) From {
            {"liveMode", CStr(Params.LiveMode)},
            {"numberItems", Params.NumberItems.ToInvariantString}}
        Dim metricsDictionary As New Dictionary(Of String, Double)
        _WindowWatcher.TrackEvent("ProcessOk", propertyDictionary, metricsDictionary)
        _WindowWatcher.UserClickedOk()
        ' A non-modal window is closed directly; a modal one ends by setting DialogResult.
        If IsNonModal Then
            Close()
        Else
            DialogResult = True
        End If
    End Sub

    ''' <summary>
    ''' This handler closes the window only in non-modal mode; in both modes it records the
    ''' cancellation first.
    ''' </summary>
    Private Sub CancelButton_Click(sender As Object, e As RoutedEventArgs) Handles CancelButton.Click
        Cancelled = True
        _WindowWatcher.UserClickedCancel()
        If IsNonModal Then
            Close()
        End If
    End Sub

    Protected Overrides Sub OnSourceInitialized(e As EventArgs)
        ' The background hook is applied only under the dark Telerik theme.
        If TelerikMethods.Current.IsDarkTheme Then
            BackgroundColourManager.HookWindowForBackground(Me)
        End If
    End Sub

    Private Sub Me_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        ' Applies the culture settings to the window once it has loaded.
        HelperWpf.SetFrameworkElementCulture(Me)
    End Sub

#Region "Media item buttons"

    Private Sub ChooseStartMediaItemButton_Click(sender As Object, e As RoutedEventArgs) Handles ChooseStartMediaItemButton.Click
        ' The current ID is passed as the initial selection; a negative result leaves Params
        ' unchanged.
        Dim mediaId = DbCoreUIShared.BrowseForMediaId(MyriadDatabase, 0, Nothing, Me, Params.StartMediaId, MediaContentTypesEnum.JingleBed)
        If mediaId >= 0 Then
            Params.StartMediaId = mediaId
        End If
    End Sub

    Private Sub ChooseSeparatorMediaItemButton_Click(sender As Object, e As RoutedEventArgs) Handles ChooseSeparatorMediaItemButton.Click
        Dim mediaId = DbCoreUIShared.BrowseForMediaId(MyriadDatabase, 0, Nothing, Me, Params.SeparatorMediaId, MediaContentTypesEnum.JingleBed)
        If mediaId >= 0 Then
            Params.SeparatorMediaId = mediaId
        End If
    End Sub

    Private Sub ChooseEndMediaItemButton_Click(sender As Object, e As RoutedEventArgs) Handles ChooseEndMediaItemButton.Click
        Dim mediaId = DbCoreUIShared.BrowseForMediaId(MyriadDatabase, 0, Nothing, Me, Params.EndMediaId, MediaContentTypesEnum.JingleBed)
        If mediaId >= 0 Then
            Params.EndMediaId = mediaId
        End If
    End Sub

    Private Sub ChooseAlternateMediaItemButton_Click(ByVal sAlternateer As Object, ByVal e As System.Windows.RoutedEventArgs) Handles ChooseAlternateMediaItemButton.Click
        Dim mediaId = DbCoreUIShared.BrowseForMediaId(MyriadDatabase, 0, Nothing, Me, Params.AlternateMediaId, MediaContentTypesEnum.JingleBed)
        If mediaId >= 0 Then
            Params.AlternateMediaId = mediaId
        End If
    End Sub

    ''' <summary>
    ''' One handler serves all four Search buttons, and sender decides which ID is set; a Nothing
    ''' selection or any exception leaves Params unchanged.
    ''' </summary>
    Private Async Sub SearchStartMediaItemButton_Click(sender As Object, e As RoutedEventArgs) Handles SearchStartMediaItemButton.Click, SearchSeparatorMediaItemButton.Click, SearchEndMediaItemButton.Click, SearchAlternateMediaItemButton.Click
        Try
            Dim browseParams As New MyriadDatabaseCore6.MediaLibrary.BrowseForLibraryItemParams With {
                .StationId = _StationId}
            Dim selectedItem As MediaItem = Await _AppCallback.BrowseForLibraryItemAsync(Me, MyriadDatabase, MyriadDatabase.CurrentUser, Nothing, browseParams)
            If selectedItem IsNot Nothing Then
                If sender Is SearchStartMediaItemButton Then
                    Params.StartMediaId = selectedItem.MediaId
                ElseIf sender Is SearchSeparatorMediaItemButton Then
                    Params.SeparatorMediaId = selectedItem.MediaId
                ElseIf sender Is SearchEndMediaItemButton Then
                    Params.EndMediaId = selectedItem.MediaId
                ElseIf sender Is SearchAlternateMediaItemButton Then
                    Params.AlternateMediaId = selectedItem.MediaId
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' WithEvents ties MediaListChangedEvent to whichever view model is currently assigned, so
    ''' replacing it moves the handler to the new list.
    ''' </summary>
    Private WithEvents _MediaListViewModel As MediaListViewModel
    Public Property MediaListViewModel As MediaListViewModel
        Get
            Return _MediaListViewModel
        End Get
        Set(value As MediaListViewModel)
            If _MediaListViewModel Is Nothing OrElse Not _MediaListViewModel.Equals(value) Then
                _MediaListViewModel = value
                NotifyPropertyChanged("MediaListViewModel")
            End If
        End Set
    End Property

    Public ReadOnly Property PopulateListCommand As DelegateCommand = New DelegateCommand(AddressOf PopulateList)

    ''' <summary>
    ''' Runs the log's populate routine on a temporary AutoHook log item that copies the current
    ''' sequence and Params with StopAtNextHook turned off. On success it switches to live mode and
    ''' appends the produced items, which raises the change handler. Needs SetLogItemAsync to have
    ''' run, since it reads _LogItem and Params.
    ''' </summary>
    Private Sub PopulateList()
        Dim populateParams As AutoHookParams = CloneObject.CloneEx(Me.Params)
        populateParams.StopAtNextHook = False
        Dim newLogItem As New LogItem() With {
            .ItemType = MyriadItemTypes.AutoHook,
            .ItemSequence = Me._LogItem.ItemSequence}
        newLogItem.InformationString(1) = JsonConvert.SerializeObject(populateParams)
        If _Log.PopulateAutoHookLogItem(newLogItem, False) Then
            ' Success
            Me.Params.LiveMode = True
            Me.MediaListViewModel.MediaList.AddRange(newLogItem.MediaList)
        End If
    End Sub

    Public ReadOnly Property RemoveMediaListItemCommand As DelegateCommand(Of MediaItemViewModel) = New DelegateCommand(Of MediaItemViewModel)(AddressOf RemoveMediaListItem)

    Private Sub RemoveMediaListItem(item As MediaItemViewModel)
        If item IsNot Nothing Then
            ' The view model's index is used on MediaList.Items, so this relies on both
            ' collections keeping the same order.
            Dim index As Integer = MediaListViewModel.Items.IndexOf(item)
            MediaListViewModel.MediaList.Items.RemoveAt(index)
        End If
    End Sub

    Public ReadOnly Property ResetMediaListItemCommand As DelegateCommand(Of MediaItemViewModel) = New DelegateCommand(Of MediaItemViewModel)(AddressOf ResetMediaListItem, AddressOf CanResetMediaListItem)

    ''' <summary>
    ''' Restores the hook from the database, resets the section to span from the hook start to the
    ''' end of the media, re-cues unless the player is playing, and then refreshes this command's
    ''' CanExecute state.
    ''' </summary>
    Private Async Sub ResetMediaListItem(item As MediaItemViewModel)
        If item IsNot Nothing Then
            Dim index As Integer = MediaListViewModel.Items.IndexOf(item)
            If IsInRange(index, 0, MediaListViewModel.MediaList.Items.Count - 1) Then
                Dim listItem As MediaListItem = MediaListViewModel.MediaList.Items(index)
                ' Before the section is set, the item's hook is restored from the database copy. If
                ' the read returns no item, the hook is left as it is.
                Dim mediaItemResult As ObjectResult(Of MediaItem) = Await _MyriadDatabase.MediaBasic.ReadItemAsync(listItem.MediaItem.MediaId)
                Dim databaseItem As MediaItem = mediaItemResult?.Result
                If databaseItem IsNot Nothing Then
                    listItem.MediaItem.Hook.Start = databaseItem.Hook.Start
                    listItem.MediaItem.Hook.End = databaseItem.Hook.End
                End If
                ' For example, a hook start of 5s and a media length ending at 180s give a section
                ' from 5s to 180s.
                listItem.SectionTiming = New MediaTiming(listItem.MediaItem.Hook.Start, listItem.MediaItem.MediaLength.End)
                If SimpleMediaPlayerView.TransportStatus <> Multimedia6.MediaTransportStatusEnum.Playing Then
                    Await CueMediaItemAsync()
                End If
                Me.ResetMediaListItemCommand.RaiseCanExecuteChanged()
            End If
        End If
    End Sub

    ''' <summary>
    ''' True only when the entry has a section and a hook, and the section differs from the span
    ''' running from the hook start to the media length end; a section of 5s to 180s with a hook
    ''' start of 5s and an end of 180s returns False.
    ''' </summary>
    Private Function CanResetMediaListItem(item As MediaItemViewModel) As Boolean
        If item Is Nothing Then
            Return False
        Else
            Dim index As Integer = MediaListViewModel.Items.IndexOf(item)
            If Not IsInRange(index, 0, MediaListViewModel.MediaList.Items.Count - 1) Then
                Return False
            Else
                Dim listItem As MediaListItem = MediaListViewModel.MediaList.Items(index)
                If listItem?.SectionTiming Is Nothing OrElse listItem?.MediaItem?.Hook Is Nothing Then
                    Return False
                Else
                    If listItem.SectionTiming.Start = listItem.MediaItem.Hook.Start AndAlso listItem.SectionTiming.End = listItem.MediaItem.MediaLength.End Then
                        Return False
                    End If
                End If
            End If
        End If
        Return True
    End Function

    Private Sub AddItemButton_Click(sender As Object, e As RoutedEventArgs) Handles AddItemButton.Click
        ' Browses for this station with the JingleBed content type; the result is added as a plain
        ' MediaItem entry, which the change handler may turn into a section.
        Dim browsedItem = DbCoreUIShared.BrowseForMediaItem(MyriadDatabase, StationId, MyriadDatabase.CurrentUser, Me, 0, MediaContentTypesEnum.JingleBed)
        If browsedItem IsNot Nothing Then
            MediaListViewModel.MediaList.AddItem(browsedItem, MediaListItem.ListItemTypeEnum.MediaItem)
        End If
    End Sub

    ''' <summary>
    ''' For Add and Replace, a new entry without section timing whose hook has length becomes a
    ''' Section spanning the hook start to the end of the media, and the view model at the matching
    ''' index is filled from the database. Exceptions are swallowed so that, for every action
    ''' including removals, the commands are refreshed, HasItems is notified and the player is
    ''' re-cued.
    ''' </summary>
    Private Async Sub _MediaListViewModel_MediaListChangedEvent(changedList As MediaList, e As NotifyCollectionChangedEventArgs) Handles _MediaListViewModel.MediaListChangedEvent
        Select Case e.Action
            Case NotifyCollectionChangedAction.Add, NotifyCollectionChangedAction.Replace
                Try
                    For Each newItem As Object In e.NewItems
                        Dim newListItem As MediaListItem = TryCast(newItem, MediaListItem)
                        If newListItem IsNot Nothing Then
                            If newListItem.SectionTiming Is Nothing AndAlso newListItem.MediaItem.Hook.HasLength Then
                                newListItem.ListItemType = MediaListItem.ListItemTypeEnum.Section
                                newListItem.SectionTiming = New MediaTiming(newListItem.MediaItem.Hook.Start, newListItem.MediaItem.MediaLength.End)
                            End If
                            Dim index As Integer = changedList.Items.IndexOf(newListItem)
                            If IsInRange(index, 0, _MediaListViewModel.Items.Count - 1) Then
                                DbCoreShared.SetMediaItemViewModelFromDatabase(_MediaListViewModel.Items(index), _MyriadDatabase, StationId, _AttributesStationId)
                            End If
                        End If
                    Next
                Catch ex As Exception
                End Try
        End Select
        HelperWpf.RaiseAllDelegateCommandCanExecutes(Me)
        NotifyPropertyChanged("HasItems")
        System.Windows.Input.CommandManager.InvalidateRequerySuggested()
        Await CueMediaItemAsync()
    End Sub

    ''' <summary>
    ''' Recomputes the edited list, then gives the player the CloneEx result with HookMode off and
    ''' recomputed, while the edited list stays in hook mode.
    ''' </summary>
    Private Async Function CueMediaItemAsync() As Task
        MediaListViewModel.MediaList.UpdateInternalVars()
        Dim cueMediaList = CloneObject.CloneEx(MediaListViewModel.MediaList)
        cueMediaList.HookMode = False
        cueMediaList.UpdateInternalVars()

        ' make sure that simple player completes cueing status before we start any new action
        Await SimpleMediaPlayerView.SetMediaListAsync(cueMediaList)
    End Function

    ''' <summary>
    ''' Each time the player reaches Stopped, the list is cued again through DispatchService.Invoke.
    ''' </summary>
    Private Sub SimpleMediaPlayerView_TransportStatusChanged(sender As SimpleMediaPlayerView, newStatus As MediaDeviceBase.StatusBaseEnum) Handles SimpleMediaPlayerView.TransportStatusChanged
        Select Case newStatus
            Case MediaDeviceBase.StatusBaseEnum.Stopped
                DispatchService.Invoke(Async Sub()
                                           Await CueMediaItemAsync()
                                       End Sub)
        End Select
    End Sub

End Class
