Imports System.ComponentModel
Imports System.Windows
Imports GaldeLio.Common6
Imports GaldeLio.Common6.Metrics
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadPlayoutCore6.UI.My.Resources
Imports Prism.Commands

''' <summary>
''' The report window's set-up: the database, station and user it reports for, its ribbon commands,
''' the media events that keep its results current, and the selection and artist-name tools.
''' </summary>
Partial Public Class MediaReportWindow

    Private ReadOnly MetricsWatcher As New WindowWatcher(Me)
    Private _ExportMediaFilesCommand As DelegateCommand(Of Boolean?)

    Public Sub New(myriadDatabase As MyriadDatabase, stationId As Integer, currentUser As MyriadUser)
        _SearchPresetsLock = New Object
        _MyriadDatabase = myriadDatabase
        _StationId = stationId
        _CurrentUser = currentUser

        _MoveMediaCommand = New DelegateCommand(AddressOf MoveMedia, AddressOf CanMoveMedia)
        _CopyMediaCommand = New DelegateCommand(AddressOf CopyMedia, AddressOf CanCopyMedia)
        _ExportTransportFilesCommand = New DelegateCommand(AddressOf ExportTransportFiles, AddressOf CanExportTransportFiles)
        _ExportMediaFilesCommand = New DelegateCommand(Of Boolean?)(AddressOf ExportMediaFilesAsync, AddressOf CanExportMediaFiles)
        _RefreshDisplayCommand = New DelegateCommand(AddressOf RefreshDisplay, AddressOf CanRefreshDisplay)
        _ClearSearchSettingsCommand = New DelegateCommand(AddressOf ClearSearchSettings)
        _ExportToCSVCommand = New DelegateCommand(AddressOf ExportToCSVAsync, AddressOf CanExportToCSV)
        _MassChangeCommand = New DelegateCommand(AddressOf ExecuteMassChange, AddressOf CanExecuteMassChange)
        _MassChangeOtherStationCommand = New DelegateCommand(AddressOf MassChangeOtherStation, AddressOf CanMassChangeOtherStation)
        _CopyItemAttributesToOtherStationsCommand = New DelegateCommand(AddressOf CopyItemAttributesToOtherStationsAsync, AddressOf CanMassChangeOtherStation)
        _MassDeleteCommand = New DelegateCommand(AddressOf ExecuteMassDelete, AddressOf CanExecuteMassDelete)
        _MassMediaProcessCommand = New DelegateCommand(AddressOf MassMediaProcess, AddressOf CanMassMediaProcess)
        _SplitArtistNamesCommand = New DelegateCommand(AddressOf SplitArtistNames, AddressOf CanSplitArtistNames)
        _CheckExternalReferencesCommand = New DelegateCommand(AddressOf CheckExternalReferencesAsync, AddressOf CanCheckExternalReferences)
        _ImportFromAdvertManagerCommand = New DelegateCommand(AddressOf ImportFromAdvertManager, AddressOf CanImportFromAdvertManager)
        _ImportFromAutoTrackCommand = New DelegateCommand(AddressOf ExecuteImportFromAutoTrack, AddressOf CanExecuteImportFromAutoTrack)
        _OpenSearchPresetItemCommand = New DelegateCommand(Of MediaLibrarySearchPreset)(AddressOf OpenSearchPresetItem)
        _OpenSearchPresetCommand = New DelegateCommand(Of String)(AddressOf OpenSearchPreset)
        _SaveSearchPresetCommand = New DelegateCommand(Of String)(AddressOf SaveSearchPreset)
        _DeleteSearchPresetCommand = New DelegateCommand(Of String)(AddressOf DeleteSearchPreset, AddressOf CanDeleteSearchPreset)

        InitializeComponent()

        If _MyriadDatabase?.Media IsNot Nothing Then AddHandler _MyriadDatabase.Media.ActionEvent, AddressOf MediaActionEvent
        StartSearchPresetsWatcher()
    End Sub

    Private Sub MediaReportWindow_Closed(sender As Object, e As EventArgs) Handles Me.Closed
        If _MyriadDatabase?.Media IsNot Nothing Then RemoveHandler _MyriadDatabase.Media.ActionEvent, AddressOf MediaActionEvent
        _SearchPresetDirectoryWatcher?.Dispose()
        _SearchPresetDirectoryWatcher = Nothing
    End Sub

    Public ReadOnly Property MyriadDatabase As MyriadDatabase
        Get
            Return _MyriadDatabase
        End Get
    End Property

    ''' <summary>
    ''' True exports each file in a chosen format, False copies it as it is.
    ''' </summary>
    Public ReadOnly Property ExportMediaFilesCommand As DelegateCommand(Of Boolean?)
        Get
            Return _ExportMediaFilesCommand
        End Get
    End Property

    Private Function CanExportMediaFiles(useSpecificFormat As Boolean?) As Boolean
        Return CanExportTransportFiles()
    End Function

    ''' <summary>
    ''' Set when the results no longer match the database; cleared once they are shown again.
    ''' </summary>
    Private Property ItemsChanged As Boolean

    ''' <summary>
    ''' Takes an item out of the grid's selection.
    ''' </summary>
    Private Sub UnselectGridItem(item As MediaItemViewModel)
        MediaLibraryControl.SearchResultsRadGrid.SelectedItems.Remove(item)
    End Sub

    ''' <summary>
    ''' The ribbon's tools depend on what the user may change in the items now listed.
    ''' </summary>
    Private Sub SetAttributesPermissions()
        HelperWpf.RaiseAllDelegateCommandCanExecutes(Me)
    End Sub

    ''' <summary>
    ''' Splits each selected item's artist line ("A feat. B") into its separate artists, keeping
    ''' the line as it was as the item's Display By.
    ''' </summary>
    Private Sub SplitArtistNames()
        Dim items As New List(Of MediaItemViewModel)
        For Each item As MediaItemViewModel In MediaLibraryControl.SearchResultsRadGrid.SelectedItems
            items.Add(item)
        Next
        GetCannotEditItems(items).ForEach(Sub(x) items.Remove(x))
        If items.Count = 0 Then
            MessageBox.Show(PlayoutStringResources.YouMustSelectAtLeastOneItemBeforeYouCanUseMassChangeText, GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            Exit Sub
        End If
        If MessageBox.Show(String.Format(PlayoutStringResources.ValueItemsWillHaveArtistNameLineSplitIntoSeparateArtistsThisProcessCannotBeUndoneText, items.Count), GetApplicationTitle, MessageBoxButton.OKCancel, MessageBoxImage.Question, MessageBoxResult.Cancel) <> MessageBoxResult.OK Then Exit Sub

        Dim changedCount As Integer
        Using New WaitCursor
            Dim additionalInfo As MediaItemAdditionalInfoEnum = MediaItemAdditionalInfoEnum.Scheduling Or MediaItemAdditionalInfoEnum.Notes Or MediaItemAdditionalInfoEnum.Attributes Or MediaItemAdditionalInfoEnum.Levels
            For Each item In items
                Dim mediaItem = _MyriadDatabase.Media.ReadItem(item.MediaId, MediaLibraryControl.AttributesStationId, additionalInfo, False, True)
                If SplitFirstArtistName(mediaItem) AndAlso _MyriadDatabase.Media.WriteItem(mediaItem, additionalInfo, MyriadMedia.WriteMediaItemFlags.None) Then
                    changedCount += 1
                End If
            Next
        End Using
        MetricsWatcher.TrackEvent("SplitArtistNames", GetPropertiesFromPairsArray("ItemsChangedCount", ToInvariantString(changedCount)))
        MessageBox.Show(String.Format(PlayoutStringResources.ValueItemsHaveBeenUpdatedText, changedCount), GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Information)
    End Sub

    ''' <summary>
    ''' False when the item has no unverified first artist whose name splits into two or more.
    ''' </summary>
    Friend Shared Function SplitFirstArtistName(mediaItem As MediaItem) As Boolean
        Dim firstArtist = mediaItem?.Artists?.FirstOrDefault()
        If firstArtist Is Nothing OrElse (firstArtist.Verified.HasValue AndAlso firstArtist.Verified.Value > 0) Then Return False
        Dim artistLine As String = firstArtist.ArtistName
        Dim names = MediaEngCoreShared.SmartProcessArtistNameString(artistLine)
        If names.Count <= 1 Then Return False
        mediaItem.Artists.RemoveAt(0)
        For n = names.Count - 1 To 0 Step -1
            mediaItem.Artists.Insert(0, New ArtistInfo(0, names(n)))
        Next
        mediaItem.DisplayBy = artistLine
        Return True
    End Function

End Class
