' Backs a media report window that shows the media library view, offers ribbon commands over the
' selected media items, and manages saved search presets. Most commands can run only while items
' are selected, and every DelegateCommand is re-evaluated whenever the selection or the busy state
' changes. MediaActionEvent keeps the filtered result list in step with add, modify and disable
' notifications by editing it in place, ordered by MediaId. Presets are JSON files with the .mrs
' extension in a folder derived from the database's reports location and the station.
' StartSearchPresetsWatcher loads them once, creating defaults if needed, before a
' FileSystemWatcher reloads them on the UI thread whenever files change.
#If TELERIK_VER_BETA = "" Then
Imports Telerik.Licensing
#End If

Imports System.Runtime.InteropServices
Imports System.IO
Imports System.Windows
Imports System.ComponentModel
Imports System.ComponentModel.DataAnnotations
Imports System.Data.SqlClient
Imports Prism.Commands
Imports Telerik.Windows.Controls
Imports Telerik.Windows.Controls.GridView
Imports Newtonsoft.Json
Imports System.Collections.ObjectModel
Imports GaldeLio.Common6
Imports GaldeLio.Common6.Metrics
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.UI
Imports GaldeLio.MyriadMediaEngineCore6

Partial Public Class MediaReportWindow
    Inherits Window
    Implements INotifyPropertyChanged

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Callers pass property names as literal strings, so renaming a property means updating those
    ''' strings as well.
    ''' </summary>
    Protected Friend Sub NotifyPropertyChanged(propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

    ''' <summary>
    ''' Supplies the settings and file locations used by the preset folder and the per-station
    ''' check; every access is null-conditional, so a missing database turns those features off
    ''' instead of throwing.
    ''' </summary>
    Private _MyriadDatabase As MyriadDatabase
    ''' <summary>
    ''' Station the window reports on: ExecuteMassChange targets it, and 0 selects the shared
    ''' MediaReports preset folder instead of a per-station subfolder.
    ''' </summary>
    Private _StationId As Integer
    ''' <summary>
    ''' Backing fields for the ribbon commands, exposed only through read-only properties so
    ''' bindings cannot replace them.
    ''' </summary>
    Private _MoveMediaCommand As DelegateCommand
    Private _CopyMediaCommand As DelegateCommand
    Private _ExportTransportFilesCommand As DelegateCommand
    Private _RefreshDisplayCommand As DelegateCommand
    Private _ClearSearchSettingsCommand As DelegateCommand
    Private _ExportToCSVCommand As DelegateCommand
    Private _MassChangeCommand As DelegateCommand
    Private _MassChangeOtherStationCommand As DelegateCommand
    Private _CopyItemAttributesToOtherStationsCommand As DelegateCommand
    Private _MassDeleteCommand As DelegateCommand
    Private _MassMediaProcessCommand As DelegateCommand
    Private _SplitArtistNamesCommand As DelegateCommand
    Private _CheckExternalReferencesCommand As DelegateCommand
    Private _ImportFromAdvertManagerCommand As DelegateCommand
    Private _ImportFromAutoTrackCommand As DelegateCommand

    ''' <summary>
    ''' Updates FilteredDisplayItems directly instead of re-running the search. New or modified
    ''' items are inserted before the first entry with a larger MediaId, so a list already in
    ''' ascending order stays sorted: ids 3, 7, 9 plus new id 8 give insertPos 2 and the list 3, 7,
    ''' 8, 9. If no id is larger, insertPos stays at Count and the item is appended.
    ''' </summary>
    Private Sub MediaActionEvent(sender As MyriadMedia, e As MyriadMedia.MyriadMediaActionEventArgs)
        Select Case e.Action
            Case MyriadMedia.MyriadMediaEventArgsBase.ActionFlags.AddMedia
                Dim items As MediaItemsViewModel = Me.MediaLibraryControl.ViewModel.FilteredDisplayItems
                Dim insertPos As Integer = items.Count
                ' The view model is built from the event's ParamObject and then filled from the
                ' database for this window's station before being placed in the list.
                Dim newItem As New MediaItemViewModel(e.ParamObject, False)
                DbCoreShared.SetMediaItemViewModelFromDatabase(newItem, Me.MediaLibraryControl.ViewModel.MyriadDatabaseBasic, Me.MediaLibraryControl.ViewModel.StationId, -1)
                For i As Integer = 0 To items.Count - 1
                    If items(i).MediaId > newItem.MediaId Then
                        insertPos = i
                        Exit For
                    End If
                Next
                items.Insert(insertPos, newItem)

            Case MyriadMedia.MyriadMediaEventArgsBase.ActionFlags.ModifyMedia
                Dim items As MediaItemsViewModel = Me.MediaLibraryControl.ViewModel.FilteredDisplayItems
                Dim newItem As New MediaItemViewModel(e.ParamObject, False)
                DbCoreShared.SetMediaItemViewModelFromDatabase(newItem, Me.MediaLibraryControl.ViewModel.MyriadDatabaseBasic, Me.MediaLibraryControl.ViewModel.StationId, -1)
                ' Removes every entry with the modified id, walking backwards so RemoveAt does not
                ' skip the entries that shift down; the item is then re-inserted in order, so a
                ' modified item that was not listed before gets added.
                For i As Integer = items.Count - 1 To 0 Step -1
                    If items(i).MediaId = newItem.MediaId Then items.RemoveAt(i)
                Next
                Dim insertPos As Integer = items.Count
                For i As Integer = 0 To items.Count - 1
                    If items(i).MediaId > newItem.MediaId Then
                        insertPos = i
                        Exit For
                    End If
                Next
                items.Insert(insertPos, newItem)

            Case MyriadMedia.MyriadMediaEventArgsBase.ActionFlags.DisableMedia
                'note that received media ID may not be the same as what comes through on params
                If (e.Flags And 8) = 0 Then
                    For i As Integer = Me.MediaLibraryControl.ViewModel.FilteredDisplayItems.Count - 1 To 0 Step -1
                        If Me.MediaLibraryControl.ViewModel.FilteredDisplayItems(i).MediaId = e.MediaId Then
                            Me.MediaLibraryControl.ViewModel.FilteredDisplayItems.RemoveAt(i)
                            Exit For
                        End If
                    Next
                End If

        End Select
    End Sub

#Region "Ribbon"

    Public ReadOnly Property MoveMediaCommand As DelegateCommand
        Get
            Return _MoveMediaCommand
        End Get
    End Property
    ''' <summary>
    ''' MediaLibraryControl is checked for Nothing because CanExecute can be evaluated before the
    ''' named control exists.
    ''' </summary>
    Private Function CanMoveMedia() As Boolean
        Return MediaLibraryControl IsNot Nothing AndAlso MediaLibraryControl.HasSelectedItems
    End Function

    Public ReadOnly Property CopyMediaCommand As DelegateCommand
        Get
            Return _CopyMediaCommand
        End Get
    End Property
    Private Function CanCopyMedia() As Boolean
        Return MediaLibraryControl IsNot Nothing AndAlso MediaLibraryControl.HasSelectedItems
    End Function

    Public ReadOnly Property ExportTransportFilesCommand As DelegateCommand
        Get
            Return _ExportTransportFilesCommand
        End Get
    End Property
    Private Function CanExportTransportFiles() As Boolean

        ' An explicit CanExportLocally of False blocks export even with a selection; if any link
        ' in the permission chain is Nothing, only the selection decides.
        If MediaLibraryControl?.CurrentUser?.MyriadPermissions?.MediaItems IsNot Nothing AndAlso Not MediaLibraryControl.CurrentUser.MyriadPermissions.MediaItems.CanExportLocally Then
            Return False
        End If

        Return MediaLibraryControl IsNot Nothing AndAlso MediaLibraryControl.HasSelectedItems
    End Function

    Public ReadOnly Property RefreshDisplayCommand As DelegateCommand
        Get
            Return _RefreshDisplayCommand
        End Get
    End Property
    Private Function CanRefreshDisplay() As Boolean
        Return True
    End Function
    ''' <summary>
    ''' Advanced mode runs AdvancedSearchCommand without a CanExecute check, while simple mode runs
    ''' SearchMediaCommand only when it can execute; OpenSearchPreset relies on this to apply a
    ''' loaded preset.
    ''' </summary>
    Private Sub RefreshDisplay()
        If MediaLibraryControl.ViewModel.SearchMediaParams.AdvancedMode Then
            MediaLibraryControl.ViewModel.AdvancedSearchCommand.Execute()
        Else
            If MediaLibraryControl.ViewModel.SearchMediaCommand.CanExecute() Then
                MediaLibraryControl.ViewModel.SearchMediaCommand.Execute()
            End If
        End If
    End Sub

    Public ReadOnly Property ClearSearchSettingsCommand As DelegateCommand
        Get
            Return _ClearSearchSettingsCommand
        End Get
    End Property
    ''' <summary>
    ''' Starts from fresh default search parameters but keeps the advanced-mode choice and the
    ''' date/hour bypass, and sets the item type to all items.
    ''' </summary>
    Private Sub ClearSearchSettings()
        Dim existingSearchParams As SearchMediaParams = MediaLibraryControl.ViewModel.SearchMediaParams
        Dim newSearchParams As New SearchMediaParams()
        newSearchParams.AdvancedMode = existingSearchParams.AdvancedMode
        newSearchParams.BypassDateHourRestrictions = existingSearchParams.BypassDateHourRestrictions
        newSearchParams.UseItemType = False
        newSearchParams.ItemType = MediaItemTypes.AllItems
        ' The attribute controls are updated from the new parameters before those parameters
        ' replace the current ones; OpenSearchPreset uses the same order.
        MediaLibraryControl.ViewModel.UpdateAttributesFromSearchParams(newSearchParams)
        MediaLibraryControl.ViewModel.SearchMediaParams = newSearchParams
    End Sub

    Public ReadOnly Property ExportToCSVCommand As DelegateCommand
        Get
            Return _ExportToCSVCommand
        End Get
    End Property
    Private Function CanExportToCSV() As Boolean
        Return MediaLibraryControl IsNot Nothing AndAlso MediaLibraryControl.HasSelectedItems
    End Function

#End Region

#Region "Check Permissions"

    ''' <summary>
    ''' Returns the subset of the given items the current user may not edit, as judged by
    ''' DbCoreShared.CanEditMediaItem; an empty input or a fully editable selection yields an empty
    ''' list.
    ''' </summary>
    Private Function GetCannotEditItems(selectedItems As List(Of MediaItemViewModel)) As List(Of MediaItemViewModel)
        Dim ret As New List(Of MediaItemViewModel)
        For Each selectedItem In selectedItems
            If Not DbCoreShared.CanEditMediaItem(selectedItem.MediaId, _CurrentUser, True) Then
                ret.Add(selectedItem)
            End If
        Next
        Return ret
    End Function

#End Region
    Private _CurrentUser As MyriadUser
    ''' <summary>
    ''' A change is applied only when the value differs: it mirrors the flag to the view model,
    ''' disables the ribbon while busy, notifies bindings and re-evaluates every command.
    ''' </summary>
    Public Property IsBusy As Boolean
        Get
            Return _IsBusy
        End Get
        Set(value As Boolean)
            If Not _IsBusy.Equals(value) Then
                _IsBusy = value
                MediaLibraryControl.ViewModel.IsBusy = value
                trRibbonControl.IsEnabled = Not _IsBusy
                Me.NotifyPropertyChanged("IsBusy")
                HelperWpf.RaiseAllDelegateCommandCanExecutes(Me)
            End If
        End Set
    End Property
    Private _IsBusy As Boolean


    ''' <summary>
    ''' Most CanExecute predicates depend on HasSelectedItems, so all commands are re-evaluated on
    ''' every selection change.
    ''' </summary>
    Private Sub MediaLibraryControl_SelectionChanged(ByVal sender As Object, ByVal e As SelectionChangeEventArgs) Handles MediaLibraryControl.SelectionChanged
        HelperWpf.RaiseAllDelegateCommandCanExecutes(Me)
    End Sub

    ''' <summary>
    ''' A double-click edits the item when editing is allowed and otherwise only shows its
    ''' information.
    ''' </summary>
    Private Sub MediaLibraryControl_MediaItemLeftDoubleClicked(sender As Object, e As MediaLibraryView.MediaItemLeftDoubleClickedArgs) Handles MediaLibraryControl.MediaItemLeftDoubleClicked
        With Me.MediaLibraryControl
            If .EditMediaCommand.CanExecute(Nothing) Then
                .EditMediaCommand.Execute(Nothing)
            Else
                .DisplayItemInfoCommand.Execute()
            End If
        End With
    End Sub

#Region "Mass change"

    Public ReadOnly Property MassChangeCommand As DelegateCommand
        Get
            Return _MassChangeCommand
        End Get
    End Property
    Private Function CanExecuteMassChange() As Boolean
        Return MediaLibraryControl IsNot Nothing AndAlso MediaLibraryControl.HasSelectedItems
    End Function
    Private Sub ExecuteMassChange()
        StartMassChange(_StationId)
    End Sub

    Public ReadOnly Property MassChangeOtherStationCommand As DelegateCommand
        Get
            Return _MassChangeOtherStationCommand
        End Get
    End Property
    ''' <summary>
    ''' Available only when the database settings enable per-station attributes, in addition to the
    ''' usual selection requirement.
    ''' </summary>
    Private Function CanMassChangeOtherStation() As Boolean
        If _MyriadDatabase?.DatabaseSettings?.Media Is Nothing OrElse Not _MyriadDatabase.DatabaseSettings.Media.EnablePerStationAttributes Then
            Return False
        Else
            Return CanExecuteMassChange()
        End If
    End Function
    ''' <summary>
    ''' A negative id from the station picker means the user cancelled; picking the window's own
    ''' station asks for confirmation, and No, the default, aborts.
    ''' </summary>
    Private Sub MassChangeOtherStation()
        Dim selectStationParams As New SelectStationWindow.SelectStationParams()
        selectStationParams.ShowOnAirInformation = False
        selectStationParams.ShowChildStations = False
        Dim selectStationId As Integer = SelectStationWindow.Show(Me, _MyriadDatabase, StationInfo.StationTypeEnum.BroadcastStation, selectStationParams)
        If selectStationId < 0 Then
            'cancelled
            Exit Sub
        ElseIf selectStationId = _StationId Then
            If MessageBox.Show(My.Resources.PlayoutStringResources.YouHaveSelectedSameStationYouAlreadyHaveOpenAreYouSureYouSelectedCorrectStationToApplyChangesToQuestionText, GetApplicationTitle, MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.No) = MessageBoxResult.No Then
                Exit Sub
            End If
        End If
        StartMassChange(selectStationId)
    End Sub

    Public ReadOnly Property CopyItemAttributesToOtherStationsCommand As DelegateCommand
        Get
            Return _CopyItemAttributesToOtherStationsCommand
        End Get
    End Property

#End Region

    Public ReadOnly Property MassDeleteCommand As DelegateCommand
        Get
            Return _MassDeleteCommand
        End Get
    End Property
    Private Function CanExecuteMassDelete() As Boolean
        Return MediaLibraryControl IsNot Nothing AndAlso MediaLibraryControl.HasSelectedItems
    End Function

#Region "Mass Media Processing"
    ''' <summary>
    ''' Collects the grid's selected rows and filters out those the user cannot edit. Answering No
    ''' to "continue" leads to a second question about de-selecting them; either answer then exits
    ''' without processing, and Yes only removes those rows from the grid selection. Answering Yes
    ''' to "continue" drops them from the working list only. For example, 5 selected with 2
    ''' uneditable gives 3 processed items.
    ''' </summary>
    Private Sub MassMediaProcess()
        Dim equ As New List(Of MediaItemViewModel)
        For Each existingItem In MediaLibraryControl.SearchResultsRadGrid.SelectedItems
            equ.Add(CType(existingItem, MediaItemViewModel))
        Next
        Dim cannotEditItems As List(Of MediaItemViewModel) = GetCannotEditItems(equ)
        If cannotEditItems IsNot Nothing AndAlso cannotEditItems.Count > 0 Then
            'asl users if they want to de-select
            If MessageBox.Show(String.Format(My.Resources.PlayoutStringResources.ThereAre0ItemsThatYouDoNotHavePermissionToEditDeleteTheseWillNotBeProcessedDoYouWantToContinueQuestionText, cannotEditItems.Count), GetApplicationTitle, MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.No) = MessageBoxResult.No Then
                If MessageBox.Show(My.Resources.PlayoutStringResources.DoYouWantItemsThatYouDontHavePermissionToEditToBeDeSelectedQuestionText, GetApplicationTitle, MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.No) = MessageBoxResult.Yes Then
                    cannotEditItems.ForEach(Sub(item As MediaItemViewModel) MediaLibraryControl.SearchResultsRadGrid.SelectedItems.Remove(item))
                    Exit Sub
                Else
                    Exit Sub
                End If
            Else
                cannotEditItems.ForEach(Sub(item As MediaItemViewModel) equ.Remove(item))
            End If
        End If
        ' If every selected item was uneditable, the filtered list is empty, and a warning
        ' replaces the processing window.
        If equ Is Nothing OrElse equ.Count = 0 Then
            MessageBox.Show(My.Resources.PlayoutStringResources.YouMustSelectAtLeastOneMediaItemThatYouHavePermissionToEditDeleteBeforeYouCanUseMediaProcessingFeatureText, GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Warning)
            Exit Sub
        End If

        ' Only the editable items reach MediaProcessingWindow, passed through
        ' MassMediaProcessingParams.
        Dim massMediaProcessingParams As New MassMediaProcessingParams()
        massMediaProcessingParams.Items.AddRange(equ)
        MediaProcessingWindow.Show(Me, massMediaProcessingParams, _MyriadDatabase)
    End Sub
    Public ReadOnly Property MassMediaProcessCommand As DelegateCommand
        Get
            Return _MassMediaProcessCommand
        End Get
    End Property
    Private Function CanMassMediaProcess() As Boolean
        Return MediaLibraryControl IsNot Nothing AndAlso MediaLibraryControl.HasSelectedItems
    End Function
#End Region
#Region "Split Artist Names"

    Public ReadOnly Property SplitArtistNamesCommand As DelegateCommand
        Get
            Return _SplitArtistNamesCommand
        End Get
    End Property
    Private Function CanSplitArtistNames() As Boolean
        Return MediaLibraryControl IsNot Nothing AndAlso MediaLibraryControl.HasSelectedItems
    End Function

    Public ReadOnly Property CheckExternalReferencesCommand As DelegateCommand
        Get
            Return _CheckExternalReferencesCommand
        End Get
    End Property
    Private Function CanCheckExternalReferences() As Boolean
        Return MediaLibraryControl IsNot Nothing AndAlso MediaLibraryControl.HasSelectedItems
    End Function

    Public ReadOnly Property ImportFromAdvertManagerCommand As DelegateCommand
        Get
            Return _ImportFromAdvertManagerCommand
        End Get
    End Property
    Private Function CanImportFromAdvertManager() As Boolean
        Return MediaLibraryControl IsNot Nothing AndAlso MediaLibraryControl.HasSelectedItems
    End Function

    Public ReadOnly Property ImportFromAutoTrackCommand As DelegateCommand
        Get
            Return _ImportFromAutoTrackCommand
        End Get
    End Property

    Private Function CanExecuteImportFromAutoTrack() As Boolean
        Return MediaLibraryControl IsNot Nothing AndAlso MediaLibraryControl.HasSelectedItems
    End Function

#End Region

#Region "Search Presets and Dropbox"

    ''' <summary>
    ''' Returns Reports\MediaReports for station 0, otherwise a subfolder named from the database
    ''' name, a hyphen and the invariant station number, so station 12 gives
    ''' "MediaReports\&lt;DatabaseName&gt;-12". Without a reports location it returns an empty
    ''' string.
    ''' </summary>
    Private Function GetPresetsPath() As String
        If _MyriadDatabase?.FileLocations?.Reports Is Nothing Then
            Return ""
        ElseIf _StationId = 0 Then
            Return Path.Combine(_MyriadDatabase.FileLocations.Reports, "MediaReports")
        Else
            Return Path.Combine(_MyriadDatabase.FileLocations.Reports, "MediaReports", _MyriadDatabase.DatabaseName & "-" & ModGeneral.ToInvariantString(_StationId))
        End If
    End Function

    ''' <summary>
    ''' Presets are loaded with defaults before watching starts; watcher creation is wrapped in Try
    ''' so an unusable folder just leaves the list without live updates.
    ''' </summary>
    Private Sub StartSearchPresetsWatcher()
        If _MyriadDatabase?.FileLocations Is Nothing Then Exit Sub

        LoadSearchPresets(True)

        Try
            _SearchPresetDirectoryWatcher = New FileSystemWatcher(GetPresetsPath(), "*.mrs")
            With _SearchPresetDirectoryWatcher
                ' Watches file name, directory name and last-write changes for *.mrs files in the
                ' preset folder only.
                .NotifyFilter = NotifyFilters.LastWrite Or NotifyFilters.FileName Or NotifyFilters.DirectoryName
                .EnableRaisingEvents = True
            End With
        Catch ex As Exception
        End Try

    End Sub
    Private WithEvents _SearchPresetDirectoryWatcher As FileSystemWatcher
    Private Sub _SearchPresetDirectoryWatcher_Changed(sender As Object, e As FileSystemEventArgs) Handles _SearchPresetDirectoryWatcher.Changed
        'we don't do anything as there will be an event to handle rename as well
    End Sub
    ''' <summary>
    ''' FileSystemWatcher raises events on a background thread, so the reload is marshalled to the
    ''' UI thread because SearchPresetItems is bound there. Reloads pass False so deleting every
    ''' preset does not recreate the defaults.
    ''' </summary>
    Private Sub _SearchPresetDirectoryWatcher_Created(sender As Object, e As FileSystemEventArgs) Handles _SearchPresetDirectoryWatcher.Created
        Dispatcher.Invoke(Sub()
                              LoadSearchPresets(False)
                          End Sub)
    End Sub
    Private Sub _SearchPresetDirectoryWatcher_Deleted(sender As Object, e As FileSystemEventArgs) Handles _SearchPresetDirectoryWatcher.Deleted
        Dispatcher.Invoke(Sub()
                              LoadSearchPresets(False)
                          End Sub)
    End Sub

    Private Sub _SearchPresetDirectoryWatcher_Renamed(sender As Object, e As RenamedEventArgs) Handles _SearchPresetDirectoryWatcher.Renamed
        Dispatcher.Invoke(Sub()
                              LoadSearchPresets(False)
                          End Sub)

    End Sub
    Private ReadOnly _SearchPresetsLock As Object
    ''' <summary>
    ''' Ensures the folder exists, then under _SearchPresetsLock reads every .mrs file into a new
    ''' collection, so startup and watcher reloads do not interleave. Any exception is swallowed,
    ''' leaving the previous list in place.
    ''' </summary>
    Private Sub LoadSearchPresets(createDefaults As Boolean)
        Try
            If _MyriadDatabase?.FileLocations Is Nothing Then Exit Sub
            If Not SharedMethods.CreateDirectory(GetPresetsPath(), False) Then Exit Sub

            SyncLock _SearchPresetsLock

                Dim directoryList = Directory.GetFiles(GetPresetsPath(), "*.mrs", SearchOption.TopDirectoryOnly)
                If (directoryList.Count = 0) Then

                    ' Defaults are written only when the folder holds no presets and the caller
                    ' asked for them: advanced-mode searches for songs, links and adverts.
                    If createDefaults Then
                        Dim allItemsSearch As New SearchMediaParams()
                        allItemsSearch.AdvancedMode = True
                        allItemsSearch.UseItemType = True
                        allItemsSearch.ItemType = MediaItemTypes.Song
                        SavePreset(Path.Combine(GetPresetsPath(), "All Songs.mrs"), allItemsSearch)
                        Dim allLinksSearch As New SearchMediaParams()
                        allLinksSearch.AdvancedMode = True
                        allLinksSearch.UseItemType = True
                        allLinksSearch.ItemType = MediaItemTypes.Link
                        SavePreset(Path.Combine(GetPresetsPath(), "All Links.mrs"), allLinksSearch)
                        Dim allAdvertsSearch As New SearchMediaParams()
                        allAdvertsSearch.AdvancedMode = True
                        allAdvertsSearch.UseItemType = True
                        allAdvertsSearch.ItemType = MediaItemTypes.Advert
                        SavePreset(Path.Combine(GetPresetsPath(), "All Adverts.mrs"), allAdvertsSearch)
                        ' The folder is listed again so the newly written defaults are loaded in
                        ' the same pass.
                        directoryList = Directory.GetFiles(GetPresetsPath(), "*.mrs", SearchOption.TopDirectoryOnly)
                    End If
                End If

                Dim presets As New List(Of MediaLibrarySearchPreset)
                For Each item In directoryList
                    Dim newPreset As New MediaLibrarySearchPreset()
                    newPreset.LoadFromFile(item)
                    presets.Add(newPreset)
                Next
                ' A new collection is assigned on every load so the setter sees a different
                ' instance and raises both change notifications.
                SearchPresetItems = New ObservableCollection(Of MediaLibrarySearchPreset)(presets)

            End SyncLock
        Catch ex As Exception

        End Try

    End Sub

    Public ReadOnly Property HasSearchPresets As Boolean
        Get
            Return ModGeneral.HasItems(_SearchPresetItems)
        End Get
    End Property

    Public Property SearchPresetItems As ObservableCollection(Of MediaLibrarySearchPreset)
        Get
            Return _SearchPresetItems
        End Get
        Set(value As ObservableCollection(Of MediaLibrarySearchPreset))
            ' ObservableCollection compares by reference, so only a new instance, or the first
            ' assignment over Nothing, triggers notifications for SearchPresetItems and
            ' HasSearchPresets.
            If _SearchPresetItems Is Nothing OrElse Not _SearchPresetItems.Equals(value) Then
                _SearchPresetItems = value
                NotifyPropertyChanged("SearchPresetItems")
                NotifyPropertyChanged("HasSearchPresets")
            End If
        End Set
    End Property
    Private _SearchPresetItems As ObservableCollection(Of MediaLibrarySearchPreset)

    Public Property OpenSearchPresetItemCommand As DelegateCommand(Of MediaLibrarySearchPreset)
        Get
            Return _OpenSearchPresetItemCommand
        End Get
        Set(value As DelegateCommand(Of MediaLibrarySearchPreset))
            _OpenSearchPresetItemCommand = value
        End Set
    End Property
    Private _OpenSearchPresetItemCommand As DelegateCommand(Of MediaLibrarySearchPreset)
    ''' <summary>
    ''' The metric is tracked before the null check, so it is recorded even when no preset is
    ''' passed; otherwise it forwards the preset's name to OpenSearchPresetCommand.
    ''' </summary>
    Public Sub OpenSearchPresetItem(preset As MediaLibrarySearchPreset)
        MetricsWatcher.TrackEvent("OpenSearchPresetItem")

        If preset Is Nothing Then Exit Sub
        OpenSearchPresetCommand.Execute(preset.PresetName)
    End Sub

    Public Property OpenSearchPresetCommand As DelegateCommand(Of String)
        Get
            Return _OpenSearchPresetCommand
        End Get
        Set(value As DelegateCommand(Of String))
            _OpenSearchPresetCommand = value
        End Set
    End Property
    Private _OpenSearchPresetCommand As DelegateCommand(Of String)
    ''' <summary>
    ''' Builds the file path as the preset name plus .mrs in the preset folder and returns silently
    ''' if the file is missing. Read or parse failures are reported as non-fatal errors naming the
    ''' file.
    ''' </summary>
    Public Sub OpenSearchPreset(presetName As String)
        MetricsWatcher.TrackEvent("OpenSearchPreset")

        Dim filePath As String = Path.Combine(GetPresetsPath(), presetName & ".mrs")
        If Not File.Exists(filePath) Then Exit Sub

        Try
            Dim presetText As String = File.ReadAllText(filePath)
            Dim viewModelSearchParams As SearchMediaParams = MediaLibraryControl?.ViewModel?.SearchMediaParams
            Dim newSearchParams As SearchMediaParams = JsonConvert.DeserializeObject(Of SearchMediaParams)(presetText)
            If newSearchParams IsNot Nothing Then
                ' The date/hour bypass is taken from the current search rather than from the file:
                ' with current parameters set to False the result is False, and with no current
                ' parameters it defaults to True.
                newSearchParams.BypassDateHourRestrictions = (viewModelSearchParams Is Nothing OrElse viewModelSearchParams.BypassDateHourRestrictions)

                MediaLibraryControl.ViewModel.UpdateAttributesFromSearchParams(newSearchParams)
                MediaLibraryControl.ViewModel.SearchMediaParams = newSearchParams
                ' RefreshDisplay runs the search in whichever mode the loaded preset selected.
                RefreshDisplay()
            End If

        Catch ex As Exception
            ReportError(String.Format(My.Resources.PlayoutStringResources.ReadingPresetFromText, filePath), ex, False)
        End Try

    End Sub

    Public Property SaveSearchPresetCommand As DelegateCommand(Of String)
        Get
            Return _SaveSearchPresetCommand
        End Get
        Set(value As DelegateCommand(Of String))
            _SaveSearchPresetCommand = value
        End Set
    End Property
    Private _SaveSearchPresetCommand As DelegateCommand(Of String)


#End Region

End Class
