Imports System.ComponentModel
Imports System.IO
Imports System.Windows
Imports GaldeLio.Common6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.UI
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadPlayoutCore6.UI.My.Resources

''' <summary>
''' What the library's commands do with the selected search result: play and cue it, edit,
''' publish, replicate, delete and export it, add it to the pad, the log and the favourites, show
''' its information; and the import of new files.
''' </summary>
Partial Public Class MediaLibraryView

#Region "Properties"

    Public Property AttachToMediaEvents As Boolean
        Get
            Return CBool(GetValue(AttachToMediaEventsProperty))
        End Get
        Set(value As Boolean)
            SetValue(AttachToMediaEventsProperty, value)
        End Set
    End Property

    ''' <summary>
    ''' The library shows a remote database: nothing is imported into it.
    ''' </summary>
    Public Property RemoteMode As Boolean
        Get
            Return CBool(GetValue(RemoteModeProperty))
        End Get
        Set(value As Boolean)
            SetValue(RemoteModeProperty, value)
        End Set
    End Property

    Public ReadOnly Property PlayMediaCommand As Prism.Commands.DelegateCommand(Of QuickPlayMediaModeEnum?)
        Get
            Return _PlayMediaCommand
        End Get
    End Property
    Public ReadOnly Property CueMediaCommand As Prism.Commands.DelegateCommand(Of QuickPlayMediaModeEnum?)
        Get
            Return _CueMediaCommand
        End Get
    End Property
    Public ReadOnly Property PreviewMediaCommand As Prism.Commands.DelegateCommand(Of QuickPlayMediaModeEnum?)
        Get
            Return _PreviewMediaCommand
        End Get
    End Property
    Public ReadOnly Property CueMediaPreviewCommand As Prism.Commands.DelegateCommand(Of QuickPlayMediaModeEnum?)
        Get
            Return _CueMediaPreviewCommand
        End Get
    End Property
    Public ReadOnly Property AddMediaToPadCommand As Prism.Commands.DelegateCommand
        Get
            Return _AddMediaToPadCommand
        End Get
    End Property
    Public ReadOnly Property AddMediaToLogCommand As Prism.Commands.DelegateCommand
        Get
            Return _AddMediaToLogCommand
        End Get
    End Property
    Public ReadOnly Property AddMediaToFavouritesCommand As Prism.Commands.DelegateCommand
        Get
            Return _AddMediaToFavouritesCommand
        End Get
    End Property
    Public ReadOnly Property DisplayItemInfoCommand As Prism.Commands.DelegateCommand
        Get
            Return _DisplayItemInfoCommand
        End Get
    End Property
    Public ReadOnly Property ImportFileCommand As Prism.Commands.DelegateCommand(Of MediaItemTypes?)
        Get
            Return _ImportFileCommand
        End Get
    End Property
    Public ReadOnly Property ImportWizardCommand As Prism.Commands.DelegateCommand
        Get
            Return _ImportWizardCommand
        End Get
    End Property
    Public ReadOnly Property HandleSearchResultsDoubleClickCommand As Prism.Commands.DelegateCommand(Of Object)
        Get
            Return _HandleSearchResultsDoubleClickCommand
        End Get
    End Property

    ''' <summary>
    ''' Whether any search result is selected (the media report's mass commands act on them all).
    ''' </summary>
    Public ReadOnly Property HasSelectedItems As Boolean
        Get
            Return SearchResultsRadGrid.SelectedItems.Count > 0
        End Get
    End Property

    ''' <summary>
    ''' Shows the count of the results again, after items were taken out of them.
    ''' </summary>
    Public Sub PopulateSearchResultsCountAndLabel()
        _ViewModel?.NotifyPropertyChanged(NameOf(MediaLibraryViewModel.FilteredItemCount))
        _ViewModel?.NotifyPropertyChanged(NameOf(MediaLibraryViewModel.HasFilteredDisplayItems))
    End Sub

    ''' <summary>
    ''' The search result the commands act on.
    ''' </summary>
    Private ReadOnly Property SelectedItemViewModel As MediaItemViewModel
        Get
            Return _ViewModel?.FilteredDisplayItems?.SelectedItem
        End Get
    End Property

    ''' <summary>
    ''' A new selection changes what each command may do.
    ''' </summary>
    Private Sub SearchResultsRadGrid_SelectionChangedCommands(sender As Object, e As Telerik.Windows.Controls.SelectionChangeEventArgs) Handles SearchResultsRadGrid.SelectionChanged
        For Each commandToRefresh In New Prism.Commands.DelegateCommandBase() {DeleteMediaCommand, _PlayMediaCommand, _CueMediaCommand, _PreviewMediaCommand, _CueMediaPreviewCommand, EditMediaCommand,
                                                                       PublishMediaCommand, ReplicateToRemoteCommand, ReplicateFromRemoteCommand, _AddMediaToPadCommand, _AddMediaToLogCommand,
                                                                       _AddMediaToFavouritesCommand, _DisplayItemInfoCommand, ExportTransportFileCommand, ExportMediaFileCommand}
            commandToRefresh.RaiseCanExecuteChanged()
        Next
    End Sub

#End Region

#Region "Play, cue and preview"

    Private Function GetQuickPlayParams(item As MediaItemViewModel, playMode As QuickPlayMediaModeEnum?, playerOrder As PlayerOrderSettings.ItemTypesEnum) As QuickPlayParams
        Return New QuickPlayParams(item.MediaItem.DeepCopy, If(playMode, QuickPlayMediaModeEnum.FullItem), MediaEngCoreShared.PlayMediaSourceEnum.MediaList, playerOrder,
                                   MediaEngine, MyriadDatabaseBasic, 0) With {.StationId = StationId}
    End Function

    Private Function CanExecutePlayMedia(playMode As QuickPlayMediaModeEnum?) As Boolean
        Return SelectedItemViewModel IsNot Nothing AndAlso SelectedItemViewModel.HasPlayableContent
    End Function

    Private Async Sub PlayMedia(playMode As QuickPlayMediaModeEnum?)
        Dim item = SelectedItemViewModel
        If item Is Nothing OrElse AppCallback Is Nothing Then Return
        MetricsWatcher.TrackEvent("PlayMedia")
        Await AppCallback.QuickPlayMediaItemAsync(Me, GetQuickPlayParams(item, playMode, PlayerOrderSettings.ItemTypesEnum.Unknown), False)
    End Sub

    Private Async Sub CueMedia(playMode As QuickPlayMediaModeEnum?)
        Dim item = SelectedItemViewModel
        If item Is Nothing Then Return
        MetricsWatcher.TrackEvent("CueMedia")
        Await PlayoutCoreShared.QuickCueMediaItemAsync(GetQuickPlayParams(item, playMode, PlayerOrderSettings.ItemTypesEnum.Unknown), False)
    End Sub

    Private Async Sub PreviewMedia(playMode As QuickPlayMediaModeEnum?)
        Dim item = SelectedItemViewModel
        If item Is Nothing OrElse AppCallback Is Nothing Then Return
        Await AppCallback.QuickPlayMediaItemAsync(Me, GetQuickPlayParams(item, playMode, PlayerOrderSettings.ItemTypesEnum.Preview), False)
    End Sub

    Private Async Sub CueMediaPreview(playMode As QuickPlayMediaModeEnum?)
        Dim item = SelectedItemViewModel
        If item Is Nothing Then Return
        Await PlayoutCoreShared.QuickCueMediaItemAsync(GetQuickPlayParams(item, playMode, PlayerOrderSettings.ItemTypesEnum.Preview), False)
    End Sub

#End Region

#Region "Edit, publish, replicate"

    Private Function CanExecuteEditSingleMedia(editType As EditMediaTypeEnum?) As Boolean
        Return SelectedItemViewModel IsNot Nothing AndAlso DbCoreShared.CanEditMediaItem(SelectedItemViewModel.MediaId, CurrentUser)
    End Function

    ''' <summary>
    ''' As CanExecuteEditSingleMedia, for an item that holds something.
    ''' </summary>
    Private Function CanExecuteEditSingleExistingMedia() As Boolean
        Return CanExecuteEditSingleMedia(Nothing) AndAlso SelectedItemViewModel.ContentStatus <> MediaItemViewModel.ContentStatusEnum.NoContent
    End Function

    Private Sub EditMedia(editType As EditMediaTypeEnum?)
        Dim item = SelectedItemViewModel
        If item Is Nothing Then Return
        MetricsWatcher.TrackEvent("EditMedia")
        RaiseEvent EditItem(Me, New IViewTileEditable.EditMediaIdEventArgs(item.MediaId) With {.EditType = If(editType, EditMediaTypeEnum.Edit)})
    End Sub

    Private Function CanExecutePublishMedia() As Boolean
        Return SelectedItemViewModel IsNot Nothing AndAlso SelectedItemViewModel.HasPlayableContent AndAlso
               If(CurrentUser?.MyriadPermissions?.MediaItems?.CanPublishItems, False)
    End Function

    Private Sub PublishMedia()
        Dim item = SelectedItemViewModel
        If item Is Nothing Then Return
        RaiseEvent PublishItem(Me, New IViewTileEditable.PublishItemEventArgs(item))
    End Sub

    Private Function CanExecuteReplicateToRemote() As Boolean
        Return SelectedItemViewModel IsNot Nothing AndAlso SelectedItemViewModel.HasPlayableContent
    End Function

    Private Sub ReplicateToRemote()
        Dim item = SelectedItemViewModel
        If item Is Nothing Then Return
        RaiseEvent ReplicateItem(Me, New IViewTileReplication.ReplicateItemEventArgs(item) With {.Direction = MyriadCore6.Connections.ReplicationDirectionEnum.Upload})
    End Sub

    Private Function CanExecuteReplicateFromRemote() As Boolean
        Return SelectedItemViewModel IsNot Nothing
    End Function

    Private Sub ReplicateFromRemote()
        Dim item = SelectedItemViewModel
        If item Is Nothing Then Return
        RaiseEvent ReplicateItem(Me, New IViewTileReplication.ReplicateItemEventArgs(item) With {.Direction = MyriadCore6.Connections.ReplicationDirectionEnum.Download})
    End Sub

#End Region

#Region "Add to pad, log and favourites"

    Private Function CanExecuteAddToPad() As Boolean
        Return _PadMediaList IsNot Nothing AndAlso SelectedItemViewModel IsNot Nothing AndAlso SelectedItemViewModel.HasPlayableContent
    End Function

    Private Sub ExecuteAddToPad()
        Dim item = SelectedItemViewModel
        If item Is Nothing OrElse _PadMediaList Is Nothing Then Return
        _PadMediaList.AddItem(item.MediaItem.DeepCopy)
    End Sub

    ''' <summary>
    ''' The station's log is there and the user may edit it.
    ''' </summary>
    Private Function CanExecuteAddToLogFull() As Boolean
        Return MyriadDatabase IsNot Nothing AndAlso StationId > 0 AndAlso SelectedItemViewModel IsNot Nothing AndAlso SelectedItemViewModel.HasPlayableContent AndAlso
               If(CurrentUser?.MyriadPermissions?.Log?.CanEditLog, False)
    End Function

    ''' <summary>
    ''' Puts the item into the station's log before the next item to start.
    ''' </summary>
    Private Sub ExecuteAddToLog()
        Dim item = SelectedItemViewModel
        If item Is Nothing OrElse MyriadDatabase Is Nothing Then Return
        Dim log = MyriadDatabase.GetSharedPlayoutLog(StationId, False)
        If log Is Nothing Then Return
        Dim massEdit As Boolean = If(CurrentUser?.MyriadPermissions?.Log?.CanMassEditLog, False)
        Using New WaitCursor()
            Dim nextSequence = log.ReadFirstItemSequenceAfterTime(Date.UtcNow)
            Dim insertSequence = If(nextSequence.SequenceBase = 0, New LogItemSequence(), log.GetInsertSequenceBefore(nextSequence, massEdit, False))
            If insertSequence.SequenceBase = 0 Then
                MessageBox.Show($"{PlayoutStringResources.LogItemCouldNotBeCreatedForMediaidText} {item.MediaId}", GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
                Return
            End If
            Dim newLogItem = log.GetNewLogItemFromMediaItem(item.MediaItem.DeepCopy)
            newLogItem.ItemSequence = insertSequence
            log.WriteNewItem(newLogItem, False)
        End Using
    End Sub

    Private Function CanExecuteAddToFavourites() As Boolean
        Return _FavouritesModel?.CurrentSet IsNot Nothing AndAlso _FavouritesModel.CurrentSet.IsEditable AndAlso SelectedItemViewModel IsNot Nothing AndAlso SelectedItemViewModel.HasPlayableContent
    End Function

    ''' <summary>
    ''' Puts the item in the current set's first empty favourite, and saves the set.
    ''' </summary>
    Private Sub ExecuteAddToFavourites()
        Dim item = SelectedItemViewModel
        Dim favourites = _FavouritesModel?.CurrentSet
        If item Is Nothing OrElse favourites?.FavouritesList Is Nothing Then Return
        Dim empty = favourites.FavouritesList.FirstOrDefault(Function(f) f.MediaItem Is Nothing)
        If empty Is Nothing Then
            MessageBox.Show(PlayoutStringResources.NoItemsWereAddedToCurrentFavouritesSetText, GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Information)
            Return
        End If
        favourites.SetFavourite(empty.FavouriteIndex, item.MediaItem.DeepCopy)
        favourites.SaveToFile()
    End Sub

#End Region

#Region "Item information"

    Private Function CanExecuteDisplayItemInfo() As Boolean
        Return SelectedItemViewModel IsNot Nothing
    End Function

    Private Sub ExecuteDisplayItemInfo()
        Dim item = SelectedItemViewModel
        If item Is Nothing Then Return
        RaiseEvent DisplayItemInfo(Me, New IViewTileSmartInfoSource.DisplayInfoItemEventArgs(StationId, item, Qae, StationRecentInfo))
    End Sub

    ''' <summary>
    ''' A double-clicked result is handed to the host (a browse dialog takes it as its choice).
    ''' </summary>
    Private Sub HandleSearchResultsDoubleClick(parameter As Object)
        Dim item = If(TryCast(parameter, MediaItemViewModel), SelectedItemViewModel)
        If item Is Nothing Then Return
        RaiseEvent MediaItemLeftDoubleClicked(Me, New MediaItemLeftDoubleClickedArgs With {.MediaItemViewModel = item})
    End Sub

#End Region

#Region "Import and export"

    Private Function CanImportFile(itemType As MediaItemTypes?) As Boolean
        Return CurrentUser IsNot Nothing AndAlso Not RemoteMode
    End Function

    Private Sub ImportFile(itemType As MediaItemTypes?)
        RaiseEvent ImportFiles(Me, New IViewTileEditable.ImportFilesEventArgs() With {.ForceItemType = itemType})
    End Sub

    Private Function CanImportWizard() As Boolean
        Return CanImportFile(Nothing)
    End Function

    Private Sub ImportWizard()
        RaiseEvent ImportFiles(Me, New IViewTileEditable.ImportFilesEventArgs() With {.UseImportWizard = True})
    End Sub

    Private Function CanExecuteExportSingleFile() As Boolean
        Return MyriadDatabase IsNot Nothing AndAlso SelectedItemViewModel IsNot Nothing AndAlso SelectedItemViewModel.HasPlayableContent
    End Function

    Private Async Sub ExportTransportFileAsync()
        Dim item = SelectedItemViewModel
        If item Is Nothing OrElse MyriadDatabase Is Nothing Then Return
        Dim fileName = AskExportFileName(item, "zip", "Transport zip Files|*.zip", PlayoutStringResources.ExportATransportFileText)
        If fileName Is Nothing Then Return
        Dim settings = MyriadDatabase.DatabaseSettings.Media
        Dim exportParams As New MyriadMedia.ExportTransportFileParams With {
            .AudioFormat = If(settings.UseExportTransportFileFormat, settings.ExportTransportFileAudioFormat, Nothing)}
        Await RunExportAsync(Function(progress)
                                 exportParams.Progress = progress
                                 Return MyriadDatabase.Media.ExportTransportFile(item.MediaId, fileName, exportParams)
                             End Function)
    End Sub

    Private Async Sub ExportMediaFileAsync()
        Dim item = SelectedItemViewModel
        If item Is Nothing OrElse MyriadDatabase Is Nothing Then Return
        Dim extension = Path.GetExtension(If(item.MediaItem.MediaLocation, "")).TrimStart("."c)
        If extension = "" Then extension = "wav"
        Dim fileName = AskExportFileName(item, extension, $"{extension.ToUpperInvariant} Files|*.{extension}", PlayoutStringResources.ExportMediaFileText)
        If fileName Is Nothing Then Return
        Dim exportParams As New MyriadMedia.ExportFileParams With {.Item = item.MediaItem}
        Await RunExportAsync(Function(progress)
                                 exportParams.Progress = progress
                                 Return MyriadDatabase.Media.ExportMediaFile(item.MediaId, fileName, exportParams)
                             End Function)
    End Sub

    ''' <summary>
    ''' The file to export to, named by the database's export rule; Nothing when cancelled.
    ''' </summary>
    Private Function AskExportFileName(item As MediaItemViewModel, extension As String, filter As String, title As String) As String
        Dim dialog As New Microsoft.Win32.SaveFileDialog With {
            .Filter = filter, .DefaultExt = extension, .Title = title, .OverwritePrompt = True, .CheckPathExists = True,
            .FileName = $"{MyriadDatabase.DatabaseSettings.Media.GetExportFiletitle(item.MediaItem, "")}.{extension}"}
        If dialog.ShowDialog(Window.GetWindow(Me)) <> True Then Return Nothing
        Return dialog.FileName
    End Function

    ''' <summary>
    ''' Runs an export off the UI thread behind the docked progress bar.
    ''' </summary>
    Private Async Function RunExportAsync(export As Func(Of ProgressClass, Boolean)) As Task
        Dim progress As ProgressClass = AppCallback?.RequestDockedProgressBar(Me, IAppCallback.RequestProgressBarStyleEnum.Standard)
        If progress IsNot Nothing Then
            progress.MultiLineCaption = PlayoutStringResources.ExportingEllipsisText
            AppCallback.DisplayDockedProgressBar(Me, progress)
        End If
        Await Task.Run(Function() export(progress))
        If progress IsNot Nothing Then AppCallback.ReleaseDockedProgressBar(Me, progress)
    End Function

#End Region

#Region "Search presets"

    Private Sub OpenSearchPresetItem(preset As MediaLibrarySearchPreset)
        If preset Is Nothing Then Return
        OpenSearchPreset(preset.PresetName)
    End Sub

    ''' <summary>
    ''' Where the library's search presets are kept: the media reports folder, per database and
    ''' station for a station other than 0; "" when no reports location is set.
    ''' </summary>
    Private Function GetPresetsPath() As String
        If MyriadDatabase?.FileLocations?.Reports Is Nothing Then Return ""
        If StationId = 0 Then Return Path.Combine(MyriadDatabase.FileLocations.Reports, "MediaReports")
        Return Path.Combine(MyriadDatabase.FileLocations.Reports, "MediaReports", MyriadDatabase.DatabaseName & "-" & ModGeneral.ToInvariantString(StationId))
    End Function

#End Region

End Class
