' Lets the user list media items from a remote database, work out the local media id each one will
' get, map remote station attributes to local ones, and pick local attributes to give every item,
' all through properties and Prism commands that the window's XAML binds to. Adding an item opens
' the remote media library as a modal dialog and then runs the media id update for the whole list.
' Every change to ids, mappings or added attributes ends in UpdateLocalMediaItems, so the local
' items are rebuilt from the current state. IsBusy is set during database work and is part of
' several CanExecute checks. Mappings and added attributes are saved by writing them into the
' remote connection's settings object, then writing that object to the local database.
Option Strict On
Option Explicit On

Imports System.Windows.Threading
Imports GaldeLio.Common6
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadPlayoutCore6.Replication
Imports GaldeLio.MyriadDatabaseCore6.DatabasedData
Imports Telerik.Windows.Controls
Imports System.ComponentModel
Imports System.Windows.Markup
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.Stations.Settings.Connections
Imports GaldeLio.Common6.Metrics
Imports GaldeLio.Common6.UI
Imports GaldeLio.MyriadDatabaseCore6.UI.UiDropOperations
Imports Prism.Commands
Imports GaldeLio.Common6.UI.EnumerationExtension
Imports System.Collections.ObjectModel
Imports System.Windows
Imports System.IO
Imports System.Threading
Imports GaldeLio.MyriadPlayoutCore6.Connections.SignalR
Imports GaldeLio.MyriadPublicData.Core

Namespace Replication
Partial Public Class ReplicateMediaWindow
    Inherits System.Windows.Window
    Implements INotifyPropertyChanged

#Region "Observable Properties"

#Region "INotifyChanged member"

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Callers pass NameOf of the property, so a renamed property still raises the name its
    ''' bindings use.
    ''' </summary>
    Protected Friend Sub NotifyPropertyChanged(propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

#End Region

#Region "Database Info"

    ''' <summary>
    ''' Created during field initialization, before the constructor body runs, and held in a
    ''' read-only field so the reference lives as long as the window.
    ''' </summary>
    Private ReadOnly _WindowWatcher As Object = New WindowWatcher(Me)

    ''' <summary>
    ''' Stays at this default text until RemotePlayoutServerDetails is assigned through its setter,
    ''' which reformats it.
    ''' </summary>
    Private _WindowTitle As String = My.Resources.PlayoutStringResources.BrowseMediaInRemoteDatabaseText

    Public Property WindowTitle As String
        Set(value As String)
            ' A Nothing current value always accepts the new value and notifies, so setting
            ' Nothing twice raises PropertyChanged both times; otherwise Equals decides whether
            ' anything changed.
            If _WindowTitle Is Nothing OrElse Not _WindowTitle.Equals(value) Then
                _WindowTitle = value
                NotifyPropertyChanged(NameOf(WindowTitle))
            End If
        End Set
        Get
            Return _WindowTitle
        End Get
    End Property

    Private _MyriadDatabase As MyriadDatabase

    ''' <summary>
    ''' Local Myriad Database
    ''' </summary>
    Public Property MyriadDatabase As MyriadDatabase
        Set(value As MyriadDatabase)
            If _MyriadDatabase Is Nothing OrElse _MyriadDatabase.Equals(value) = False Then
                _MyriadDatabase = value
                NotifyPropertyChanged(NameOf(MyriadDatabase))
            End If
        End Set
        Get
            Return _MyriadDatabase
        End Get
    End Property

    Private _DirectoryDatabase As Directory6.DirectoryDatabase

    Public Property DirectoryDatabase As Directory6.DirectoryDatabase
        Set(value As Directory6.DirectoryDatabase)
            If _DirectoryDatabase Is Nothing OrElse _DirectoryDatabase.Equals(value) = False Then
                _DirectoryDatabase = value
                NotifyPropertyChanged(NameOf(DirectoryDatabase))
            End If
        End Set
        Get
            Return _DirectoryDatabase
        End Get
    End Property

    Private _CurrentUser As MyriadUser

    Public Property CurrentUser As MyriadUser
        Set(value As MyriadUser)
            If _CurrentUser Is Nothing OrElse _CurrentUser.Equals(value) = False Then
                _CurrentUser = value
                NotifyPropertyChanged(NameOf(CurrentUser))
            End If
        End Set
        Get
            Return _CurrentUser
        End Get
    End Property

    Private _MediaWindowLibraryPreferences As MediaLibraryTilePreferences

    Public Property MediaWindowLibraryPreferences As MediaLibraryTilePreferences
        Set(value As MediaLibraryTilePreferences)
            If _MediaWindowLibraryPreferences Is Nothing OrElse _MediaWindowLibraryPreferences.Equals(value) = False Then
                _MediaWindowLibraryPreferences = value
                NotifyPropertyChanged(NameOf(MediaWindowLibraryPreferences))
            End If
        End Set
        Get
            Return _MediaWindowLibraryPreferences
        End Get
    End Property

    ''' <summary>
    ''' Starts as an empty settings object rather than Nothing, so the save methods can write to it
    ''' straight away; the field initializer bypasses the setter, so the title is not reformatted at
    ''' this point.
    ''' </summary>
    Private _RemotePlayoutServerDetails As RemoteDatabaseSettings = New RemoteDatabaseSettings

    Public Property RemotePlayoutServerDetails As RemoteDatabaseSettings
        Set(value As RemoteDatabaseSettings)
            If _RemotePlayoutServerDetails Is Nothing OrElse _RemotePlayoutServerDetails.Equals(value) = False Then
                _RemotePlayoutServerDetails = value
                ' The description fills the title placeholder; with a Nothing value the
                ' null-conditional passes Nothing, which String.Format renders as empty text.
                WindowTitle = String.Format(My.Resources.PlayoutStringResources.BrowseMediaInRemoteDatabase0Text, _RemotePlayoutServerDetails?.Description)
                NotifyPropertyChanged(NameOf(RemotePlayoutServerDetails))
            End If
        End Set
        Get
            Return _RemotePlayoutServerDetails
        End Get
    End Property

    Private _ShowSchedulePlusFeatures As Boolean

    ''' <summary>
    ''' Indicates whether to show/hide features that are only applicable in the Enhanced edition of Myriad.
    ''' </summary>
    Public Property ShowSchedulePlusFeatures As Boolean
        Set(value As Boolean)
            ' Notifies only on a real change, e.g. setting True when already True raises nothing.
            If _ShowSchedulePlusFeatures.Equals(value) = False Then
                _ShowSchedulePlusFeatures = value
                NotifyPropertyChanged(NameOf(ShowSchedulePlusFeatures))
            End If
        End Set
        Get
            Return _ShowSchedulePlusFeatures
        End Get
    End Property

#End Region

#End Region

    ''' <summary>
    ''' InitializeComponent runs first so the XAML elements exist before the database, directory and
    ''' user are assigned and their change notifications are raised.
    ''' </summary>
    Public Sub New(database As MyriadDatabase, directory As Directory6.DirectoryDatabase, currentUser As MyriadUser, stationId As Integer)
        InitializeComponent()
        Me.MyriadDatabase = database
        Me.DirectoryDatabase = directory
        Me.CurrentUser = currentUser

        ' Only enabled stations are listed. For stations 1 (enabled), 2 (disabled) and 3 (enabled)
        ' the list becomes the all-stations entry with id -1, then 1, then 3.
        Dim stationInfos = database.Stations.Values.Where(Function(s) s.IsEnabled).ToList()
        ' Built by hand with id -1 and inserted at index 0, so it is always the first choice.
        Dim allStationsInfo = New StationInfo With {.StationId = -1, .IsEnabled = True, .StationName = "<" & MyriadDatabaseCore6.My.Resources.DatabaseResources.AllStationsText & ">"}
        stationInfos.Insert(0, allStationsInfo)
        Me.AllStationInfos = stationInfos
        Me.LocalStationId = stationId

        ' LocalAttributes reads this attribute station id rather than stationId itself, so local
        ' attributes come from whichever station the database says holds them.
        _AttributeStationId = MyriadDatabase.GetStationAttributesId(stationId)

    End Sub

    ''' <summary>
    ''' These are the items in the list of items to replicate.
    ''' </summary>
    Public Property MediaItems As ObservableCollection(Of ReplicateMediaItemInfo) = New ObservableCollection(Of ReplicateMediaItemInfo)

    ''' <summary>
    ''' Field initializers bind the command to this instance's methods; adding is enabled only while
    ''' CanExecuteRemoteCommand allows it.
    ''' </summary>
    Private _AddRemoteMediaItemsCommand As DelegateCommand = New DelegateCommand(AddressOf AddRemoteMediaItems, AddressOf CanExecuteRemoteCommand)

    Public ReadOnly Property AddRemoteMediaItemsCommand As DelegateCommand
        Get
            Return _AddRemoteMediaItemsCommand
        End Get
    End Property

    ''' <summary>
    ''' Has no CanExecute, so it is always enabled; the handler itself skips an empty list or an
    ''' empty selection.
    ''' </summary>
    Private _RemoveSelectedRemoteMediaItemsCommand As DelegateCommand(Of IEnumerable(Of Object)) = New DelegateCommand(Of IEnumerable(Of Object))(AddressOf RemoveSelectedRemoteMediaItems)

    Public ReadOnly Property RemoveSelectedRemoteMediaItemsCommand As DelegateCommand(Of IEnumerable(Of Object))
        Get
            Return _RemoveSelectedRemoteMediaItemsCommand
        End Get
    End Property

    ''' <summary>
    ''' Collects the selected items, asks for confirmation with their count, then removes them from
    ''' MediaItems.
    ''' </summary>
    Private Sub RemoveSelectedRemoteMediaItems(items As IEnumerable(Of Object))
        Dim selectedItems As List(Of ReplicateMediaItemInfo)
        selectedItems = Nothing
        If HasItems(Me.MediaItems) Then
            selectedItems = New List(Of ReplicateMediaItemInfo)
            For Each item As ReplicateMediaItemInfo In items
                If TypeOf item Is ReplicateMediaItemInfo Then
                    selectedItems.Add(item)
                End If
            Next
        End If
        ' selectedItems stays Nothing when MediaItems is empty, so no prompt is shown then.
        If selectedItems Is Nothing = False AndAlso selectedItems.Count <> 0 Then
            ' Any answer other than Yes leaves the list untouched.
            If MessageBox.Show(String.Format(My.Resources.PlayoutStringResources.AreYouSureYouWantToRemove0SelectedItemSFromListQuestionText, selectedItems.Count), GetApplicationTitle(), MessageBoxButton.YesNo, MessageBoxImage.Question) <> MessageBoxResult.Yes Then
                Exit Sub
            End If
            ' Below 50 items each Remove raises its own change notification. From 50 up the list
            ' is rebuilt instead: for 200 of 1000 items, one Clear and one AddRange replace 200
            ' separate removals.
            If selectedItems.Count < 50 Then
                For Each item As ReplicateMediaItemInfo In selectedItems
                    Me.MediaItems.Remove(item)
                Next
            Else
                Dim allItems = Me.MediaItems.ToList()
                For Each item In selectedItems
                    allItems.Remove(item)
                Next
                Me.MediaItems.Clear()
                ' AddRange is skipped when every item was selected, leaving the list cleared.
                If allItems.Any() Then
                    Me.MediaItems.AddRange(allItems)
                End If
            End If
        End If
    End Sub

    Private _MediaIdMatchingModes As List(Of EnumerationMember)

    Private _MediaIdMatching As MediaIdMatchingModeEnum

    Private _ForceReDownload As Boolean

    ''' <summary>
    ''' Has no CanExecute; UpdateMediaIdsAsync returns on its own when there is no database or no
    ''' listed item.
    ''' </summary>
    Private _UpdateMediaIdsCommand As DelegateCommand = New DelegateCommand(AddressOf UpdateMediaIdsAsync)

    Private _DisplayRemoteStationAttributesCommand As DelegateCommand = New DelegateCommand(AddressOf DisplayRemoteStationAttributes, AddressOf CanExecuteRemoteCommand)

    ''' <summary>
    ''' Declared WithEvents so the collection's events can be handled through Handles clauses;
    ''' mappings start empty.
    ''' </summary>
    Private WithEvents _MatchedAttributes As ObservableCollection(Of MatchedAttribute) = New ObservableCollection(Of MatchedAttribute)

    Private _AutoDetectMappingsCommand As DelegateCommand = New DelegateCommand(AddressOf AutoDetectMappings, AddressOf CanExecuteRemoteCommand)

    Private _AddMappingCommand As DelegateCommand = New DelegateCommand(AddressOf AddMapping, AddressOf CanExecuteRemoteCommand)

    ''' <summary>
    ''' Has no CanExecute; RemoveMappings ignores a Nothing selection.
    ''' </summary>
    Private _RemoveMappingsCommand As DelegateCommand(Of IEnumerable(Of Object)) = New DelegateCommand(Of IEnumerable(Of Object))(AddressOf RemoveMappings)

    ''' <summary>
    ''' Saving mappings and saving attributes each have their own CanExecute, separate from the
    ''' remote and local checks.
    ''' </summary>
    ''' <summary>
    ''' Adding a local attribute depends on the local-side check, not on the remote connection
    ''' check.
    ''' </summary>
    Private _AddAttributeCommand As DelegateCommand = New DelegateCommand(AddressOf AddAttribute, AddressOf CanExecuteLocalCommand)

    Private _RemoveAttributesCommand As DelegateCommand(Of IEnumerable(Of Object)) = New DelegateCommand(Of IEnumerable(Of Object))(AddressOf RemoveAttributes)

    ''' <summary>
    ''' Its enabled state is re-evaluated whenever AddAttribute or RemoveAttributes calls
    ''' RaiseCanExecuteChanged.
    ''' </summary>
    Private _SaveAttributesCommand As DelegateCommand = New DelegateCommand(AddressOf SaveAttributesAsync, AddressOf CanSaveAttributes)

    Private _Cts As CancellationTokenSource

    Private _AppLog As AppLog

    Private _LastLogFileName As String

    Friend WithEvents _ReplicationClient As ReplicationClient

    Private _ResClient As ResClient

    Private _RemoteDatabaseDescription As DatabaseDescription

    Private _RemoteDatabaseWrapper As MyriadDatabaseReplicationWrapper

    ''' <summary>
    ''' Read by RemoteAttributes and by the remote media library that AddRemoteMediaItems opens.
    ''' </summary>
    Private _RemoteStationId As Integer

    Private _ProgressBarWindow As ProgressBarWindow

    Private _Progress As ProgressClass
    ''' <summary>
    ''' The progress of the replication running, shown in its progress window.
    ''' </summary>
    Public Property Progress As ProgressClass
        Get
            Return _Progress
        End Get
        Set(value As ProgressClass)
            ' Notifies on every assignment with no equality check, so assigning the same object
            ' again still refreshes bindings.
            _Progress = value
            NotifyPropertyChanged(NameOf(Progress))
        End Set
    End Property

    ''' <summary>
    ''' Set once in the constructor from the local station id and read by LocalAttributes.
    ''' </summary>
    Private _AttributeStationId As Integer

    Private _IsBusy As Boolean

    Private _IsSyncingSelection As Boolean

    ''' <summary>
    ''' Contains the search preferences that are saved after each search.
    ''' </summary>
    Private _RemoteSearchParams As SearchMediaParams

#Region "Remote information"

    Public Property AllStationInfos As List(Of StationInfo)

    Public Property RemoteDatabaseDescription As DatabaseDescription
        Get
            Return _RemoteDatabaseDescription
        End Get
        Set(value As DatabaseDescription)
            ' Notifies on every assignment, even when the value is unchanged.
            _RemoteDatabaseDescription = value
            NotifyPropertyChanged(NameOf(RemoteDatabaseDescription))
        End Set
    End Property

    ''' <summary>
    ''' The remote station whose media and attributes are read. Setting it reloads the remote
    ''' attribute list.
    ''' </summary>
    Public Property RemoteStationId As Integer
        Get
            Return _RemoteStationId
        End Get
        Set(value As Integer)
            ' RemoteAttributes and LocalAttributes are computed on each read, so they are notified
            ' too, and bindings query the lists again.
            _RemoteStationId = value
            NotifyPropertyChanged(NameOf(RemoteStationId))
            NotifyPropertyChanged(NameOf(RemoteAttributes))
            NotifyPropertyChanged(NameOf(LocalAttributes))
        End Set
    End Property

    ''' <summary>
    ''' The attributes of the remote station, offered for mappings.
    ''' </summary>
    Public ReadOnly Property RemoteAttributes As List(Of StationAttribute)
        Get
            ' Nothing until the remote wrapper exists. Each read queries the remote wrapper again,
            ' so callers that need the list more than once should keep it in a local variable.
            Return _RemoteDatabaseWrapper?.GetAllStationAttributes(_RemoteStationId, True)
        End Get
    End Property

    ''' <summary>
    ''' The attributes of the local station, offered for mappings and for attributes given to every
    ''' replicated item.
    ''' </summary>
    Public ReadOnly Property LocalAttributes As List(Of StationAttribute)
        Get
            ' Nothing while no local database is set; like RemoteAttributes, it queries on every
            ' read.
            Return _MyriadDatabase?.GetAllStationAttributes(_AttributeStationId, True)
        End Get
    End Property

    ''' <summary>
    ''' Plain auto-properties with no notification; AddMapping and AddAttribute read whatever the UI
    ''' last set here.
    ''' </summary>
    Public Property SelectedRemoteAttribute As StationAttribute
    Public Property SelectedLocalAttribute As StationAttribute

#End Region

#Region "Media ids"

    ''' <summary>
    ''' Gives each listed item the local media id its matching mode finds: the remote item's own id,
    ''' the local item with the same external reference or unique id, or else the first free id of
    ''' its type. The local items are then rebuilt with these ids.
    ''' </summary>
    Private Async Sub UpdateMediaIdsAsync()
        ' Returns before IsBusy is set, so an empty list or a missing database changes nothing.
        If _MyriadDatabase Is Nothing OrElse Not HasItems(MediaItems) Then Return
        IsBusy = True
        Try
            ' Enumerates a copy, because the awaits below give the UI time to change MediaItems,
            ' and changing an ObservableCollection during its own enumeration throws.
            For Each item In MediaItems.ToList()
                Dim remoteItem = item.RemoteItem?.MediaItem
                ' Entries without a remote media item keep the local id they already had.
                If remoteItem Is Nothing Then Continue For
                ' Zero means no match, and reaching the fallback below depends on it.
                Dim localMediaId As Integer = 0
                Select Case MediaIdMatching
                    Case MediaIdMatchingModeEnum.ByMediaId
                        localMediaId = remoteItem.MediaId
                    Case MediaIdMatchingModeEnum.ByExtReference
                        localMediaId = Await _MyriadDatabase.Media.FindMediaIdByExternalReferenceAsync(remoteItem.ExternalReference, True)
                    Case MediaIdMatchingModeEnum.ByGuid
                        Dim guidResult = Await _MyriadDatabase.Media.FindMediaIdByGuidAsync(remoteItem.Guid)
                        ' The Guid match counts only when the result has no failure or exception
                        ' text; VB compares a Nothing string as equal to "", so Nothing also
                        ' counts as no failure.
                        If guidResult IsNot Nothing AndAlso Not guidResult.FailOrExceptionMessage() > "" Then localMediaId = guidResult.Result
                End Select
                ' Any result of zero or less falls back to the first free id of the item's type.
                ' For example, ByExtReference finding no local item, or ByMediaId with a remote id
                ' of 0, both end here.
                If localMediaId <= 0 Then localMediaId = _MyriadDatabase.Media.FindFirstAvailableIdByItemType(CType(remoteItem.ItemType, MyriadCore6.MyriadItemTypes), False, False, True)
                item.LocalMediaId = localMediaId
            Next
            ' Local items are rebuilt once, after every id has been assigned, rather than once per
            ' item.
            UpdateLocalMediaItems()
        Catch ex As Exception
            ' Being an Async Sub, this method has no caller to receive an exception, so errors are
            ' caught and reported here, and Finally always clears IsBusy.
            ReportError(My.Resources.PlayoutStringResources.MatchByMediaIdText, ex, False)
        Finally
            IsBusy = False
        End Try
    End Sub

    ''' <summary>
    ''' Lists the item selected in the remote database's media library, opened over this window.
    ''' </summary>
    Private Sub AddRemoteMediaItems()
        ' The library browses the remote station for both media and attributes, reading through
        ' the remote database wrapper.
        Dim library As New MediaLibraryView With {.StationId = _RemoteStationId, .AttributesStationId = _RemoteStationId}
        library.MyriadDatabaseBasic = _RemoteDatabaseWrapper
        Dim addButton As New Button With {.Content = My.Resources.GeneralResources.AddText, .IsDefault = True, .MinWidth = 80, .Margin = New Thickness(5)}
        Dim panel As New DockPanel
        DockPanel.SetDock(addButton, Dock.Bottom)
        addButton.HorizontalAlignment = HorizontalAlignment.Right
        panel.Children.Add(addButton)
        panel.Children.Add(library)
        ' Owned by this window and shown modally, so this window stays blocked until the library
        ' closes.
        Dim libraryWindow As New Window With {.Owner = Me, .Title = WindowTitle, .Content = panel, .Width = 900, .Height = 600, .WindowStartupLocation = WindowStartupLocation.CenterOwner}
        ' Setting DialogResult to True closes the dialog; closing it any other way gives False,
        ' and the next line returns.
        AddHandler addButton.Click, Sub() libraryWindow.DialogResult = True
        If libraryWindow.ShowDialog() <> True Then Return
        Dim selectedItem = library.ViewModel?.FilteredDisplayItems?.SelectedItem
        ' Only the single selected item is taken. A remote media id that is already listed, say
        ' 1234, is ignored, and listed entries without a remote item are compared as id 0.
        If selectedItem Is Nothing OrElse MediaItems.Any(Function(i) If(i.RemoteItem?.MediaItem?.MediaId, 0) = selectedItem.MediaItem.MediaId) Then Return
        MediaItems.Add(New ReplicateMediaItemInfo With {.RemoteItem = selectedItem})
        ' Recomputes ids for the whole list, not only the new entry; Execute returns before the
        ' async update has finished.
        UpdateMediaIdsCommand.Execute()
    End Sub

#End Region

#Region "Mappings and attributes"

    Public ReadOnly Property AddMappingCommand As DelegateCommand
        Get
            Return _AddMappingCommand
        End Get
    End Property

    Public ReadOnly Property RemoveMappingsCommand As DelegateCommand(Of IEnumerable(Of Object))
        Get
            Return _RemoveMappingsCommand
        End Get
    End Property

    Public ReadOnly Property AddAttributeCommand As DelegateCommand
        Get
            Return _AddAttributeCommand
        End Get
    End Property

    Public ReadOnly Property RemoveAttributesCommand As DelegateCommand(Of IEnumerable(Of Object))
        Get
            Return _RemoveAttributesCommand
        End Get
    End Property

    Public ReadOnly Property SaveAttributesCommand As DelegateCommand
        Get
            Return _SaveAttributesCommand
        End Get
    End Property

    Private Function CanExecuteLocalCommand() As Boolean
        ' Requires only the local database and not busy; unlike the remote commands, it does not
        ' depend on the remote connection.
        Return _MyriadDatabase IsNot Nothing AndAlso Not IsBusy
    End Function

    ''' <summary>
    ''' Maps each remote attribute without a mapping to the local attribute of the same item type,
    ''' attribute type and description.
    ''' </summary>
    Private Sub AutoDetectMappings()
        ' Each attribute list is read once, because each property read queries its database again.
        Dim remoteList = RemoteAttributes
        Dim localList = LocalAttributes
        If remoteList Is Nothing OrElse localList Is Nothing Then Return
        For Each remoteAttribute In remoteList
            ' A remote attribute already mapped, matched on item type, attribute type and
            ' attribute number, is skipped, so repeated runs add no duplicates and manual mappings
            ' are kept.
            If MatchedAttributes.Any(Function(m) m.RemoteAttribute IsNot Nothing AndAlso m.RemoteAttribute.ItemType = remoteAttribute.ItemType AndAlso
                                         m.RemoteAttribute.AttributeType = remoteAttribute.AttributeType AndAlso m.RemoteAttribute.AttributeNumber = remoteAttribute.AttributeNumber) Then Continue For
            ' Matches on item type, attribute type and description ignoring case, so remote
            ' "Genre" pairs with local "GENRE" of the same types; the first such local attribute
            ' is used.
            Dim localAttribute = localList.FirstOrDefault(Function(l) l.ItemType = remoteAttribute.ItemType AndAlso l.AttributeType = remoteAttribute.AttributeType AndAlso
                                                              String.Equals(l.Description, remoteAttribute.Description, StringComparison.OrdinalIgnoreCase))
            ' A remote attribute with no local match stays unmapped.
            If localAttribute IsNot Nothing Then MatchedAttributes.Add(New MatchedAttribute With {.RemoteAttribute = remoteAttribute, .LocalAttribute = localAttribute})
        Next
        UpdateLocalMediaItems()
    End Sub

    ''' <summary>
    ''' Maps the selected remote attribute to the selected local attribute.
    ''' </summary>
    Private Sub AddMapping()
        ' Adds the pair without checking for an existing mapping of the same remote attribute,
        ' unlike AutoDetectMappings.
        If SelectedRemoteAttribute Is Nothing OrElse SelectedLocalAttribute Is Nothing Then Return
        MatchedAttributes.Add(New MatchedAttribute With {.RemoteAttribute = SelectedRemoteAttribute, .LocalAttribute = SelectedLocalAttribute})
        UpdateLocalMediaItems()
    End Sub

    Private Sub RemoveMappings(items As IEnumerable(Of Object))
        If items Is Nothing Then Return
        ' The selection is copied first, so removing mappings cannot alter the sequence being
        ' enumerated when it is a live view of the same list; items that are not mappings are
        ' ignored.
        For Each mapping In items.OfType(Of MatchedAttribute)().ToList()
            MatchedAttributes.Remove(mapping)
        Next
        UpdateLocalMediaItems()
    End Sub

    ''' <summary>
    ''' The selected local attribute is given to every replicated item.
    ''' </summary>
    Private Sub AddAttribute()
        ' An attribute that is already in NewAttributes is not added a second time.
        If SelectedLocalAttribute Is Nothing OrElse NewAttributes.Contains(SelectedLocalAttribute) Then Return
        NewAttributes.Add(SelectedLocalAttribute)
        ' Lets the save command re-check its CanExecute after the list has changed.
        SaveAttributesCommand.RaiseCanExecuteChanged()
        UpdateLocalMediaItems()
    End Sub

    Private Sub RemoveAttributes(items As IEnumerable(Of Object))
        If items Is Nothing Then Return
        For Each attribute In items.OfType(Of StationAttribute)().ToList()
            NewAttributes.Remove(attribute)
        Next
        SaveAttributesCommand.RaiseCanExecuteChanged()
        UpdateLocalMediaItems()
    End Sub

    Private Function CanSaveMappings() As Boolean
        ' Needs the settings object, the local database and no work in progress.
        Return RemotePlayoutServerDetails IsNot Nothing AndAlso _MyriadDatabase IsNot Nothing AndAlso Not IsBusy
    End Function

    Private Function CanSaveAttributes() As Boolean
        Return RemotePlayoutServerDetails IsNot Nothing AndAlso _MyriadDatabase IsNot Nothing AndAlso Not IsBusy
    End Function

    ''' <summary>
    ''' Stores the mappings in the remote database connection's settings.
    ''' </summary>
    Private Async Sub SaveMappingsAsync()
        ' Only mappings with both sides set are stored, and the whole stored list is replaced by
        ' the current one.
        RemotePlayoutServerDetails.MatchedAttributes = MatchedAttributes.Where(Function(m) m.RemoteAttribute IsNot Nothing AndAlso m.LocalAttribute IsNot Nothing).
            Select(Function(m) New RemoteDatabaseSettings.MatchedAttribute With {
                       .RemoteAttr = New RemoteDatabaseSettings.MatchedAttributeItem(m.RemoteAttribute),
                       .LocalAttr = New RemoteDatabaseSettings.MatchedAttributeItem(m.LocalAttribute)}).ToList()
        ' The settings are changed in memory first and then persisted, so a failed write still
        ' leaves the new list on the settings object.
        Await WriteRemotePlayoutServerDetailsAsync()
    End Sub

    ''' <summary>
    ''' Stores the attributes given to every replicated item in the connection's settings.
    ''' </summary>
    Private Async Sub SaveAttributesAsync()
        ' Only item type, attribute type and attribute number are stored for each attribute.
        RemotePlayoutServerDetails.NewAttributes = NewAttributes.Select(Function(a) New SimpleItemAttributeWithItemType With {
                                                                            .ItemType = a.ItemType, .AttributeType = a.AttributeType, .AttributeNumber = a.AttributeNumber}).ToList()
        Await WriteRemotePlayoutServerDetailsAsync()
    End Sub

    Private Async Function WriteRemotePlayoutServerDetailsAsync() As Task
        ' IsBusy is set for the duration of the write, so commands that check Not IsBusy are
        ' disabled; Finally clears it even if the write throws, and the exception then passes to
        ' the calling method.
        IsBusy = True
        Try
            Dim writeResult = Await _MyriadDatabase.WriteDatabaseConnectionAsync(Of RemoteDatabaseSettings)(RemotePlayoutServerDetails)
            ' A Nothing result yields a Nothing message, which VB compares as equal to "", so no
            ' message box is shown; only non-empty failure text is shown.
            If writeResult?.FailOrExceptionMessage() > "" Then
                MessageBox.Show(writeResult.FailOrExceptionMessage(), GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End If
        Finally
            IsBusy = False
        End Try
    End Function

#End Region

End Class
End Namespace
