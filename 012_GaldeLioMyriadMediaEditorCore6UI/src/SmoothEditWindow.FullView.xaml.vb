' This part of the editor window holds its main state properties (media item, database, user,
' station ids, temporary path, hardware manager) and the handlers that keep the window in step
' with them. Assigning MediaItem pushes the item into the view model, decides which optional
' panels to open and rebuilds the loops, now-playing and related-item collections from it. Events
' from the item and the view model set IsEdited and re-query command states. Most property setters
' raise PropertyChanged only when the value differs, so WPF bindings on this window refresh.
Imports System.ComponentModel
Imports System.IO
Imports System.Runtime.CompilerServices
Imports System.Windows
Imports System.Windows.Data
Imports System.Windows.Threading
Imports GaldeLio.Common6
Imports GaldeLio.Common6.Errors
Imports GaldeLio.Common6.Metrics
Imports GaldeLio.Common6.UI
Imports GaldeLio.HardCoreClient6
Imports GaldeLio.Multimedia6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.UI
Imports GaldeLio.MyriadMediaEditorCore6
Imports GaldeLio.MyriadMediaEditorCore6.UI.SmoothEdit
Imports GaldeLio.MyriadMediaEditorCore6.Validation
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadMediaEngineCore6.UI
Imports GaldeLio.MyriadPlayoutCore6.Hardware
Imports GaldeLio.MyriadPlayoutCore6.UI
Imports GongSolutions.Wpf.DragDrop
Imports Prism.Commands
Imports Telerik.Windows.Controls
Imports GaldeLio.MyriadDatabaseCore6.UI.IsrcSearch
Imports GaldeLio.MyriadMediaEngineCore6.Validation
Imports GaldeLio.Smx6
Imports System.Windows.Controls.Primitives

Partial Public Class SmoothEditWindow
    Inherits Window
    Implements INotifyPropertyChanged
    Implements IJogable

    ''' <summary>
    ''' NotifyPropertyChanged
    ''' </summary>
    ''' <param name="propName">Property that has changed</param>
    Protected Friend Sub NotifyPropertyChanged(<Runtime.CompilerServices.CallerMemberName> Optional propName As String = Nothing)
        ' When called with no argument, CallerMemberName fills propName with the calling
        ' property's name. Callers that need to refresh a different, dependent property pass
        ' NameOf explicitly.
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

    Public ReadOnly Property MetricsWatcher As ViewWatcher
        Get
            Return _MetricsWatcher
        End Get
    End Property

    Private Sub _MediaItem_CopyrightPropertyChanged(sender As Object, e As PropertyChangedEventArgs) Handles _MediaItem.CopyrightPropertyChanged
        IsEdited = True
    End Sub

    ''' <summary>
    ''' A change to Length on the MediaLength timing makes the item re-check its timings. In Marker
    ''' mode, markers are rebuilt from the timings and the waveform is redrawn. Either way the
    ''' window is marked edited, with no loading guard.
    ''' </summary>
    Private Sub _MediaItem_MediaTimingPropertyChangedEvent(sender As MediaTiming, e As PropertyChangedEventArgs) Handles _MediaItem.MediaTimingPropertyChangedEvent
        'determine if the timing that has changed is a marker
        If sender Is _MediaItem.MediaLength And e.PropertyName = "Length" Then
            _MediaItem.CheckTimings()
        End If

        If _OpenEditorMode = EditMediaTypeEnum.Marker Then
            _MediaItem.CreateMarkersFromTiming()
            WaveformDisplayView.UpdateDisplay(True)
        End If
        IsEdited = True
    End Sub

    ''' <summary>
    ''' Title and artist changes queue the caption update and the ISRC command re-query on the
    ''' application dispatcher, so they run later on the UI thread. The bare Case lines for Intro
    ''' through ItemType do nothing themselves but still reach the IsEdited step below.
    ''' </summary>
    Private Sub _MediaItem_PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Handles _MediaItem.PropertyChanged
        Select Case e.PropertyName
            Case NameOf(MediaItemViewModel.ItemTitle)
                Application.Current.Dispatcher.BeginInvoke(Sub()
                                                               UpdateCaption()
                                                               SearchForISRCCommand.RaiseCanExecuteChanged()
                                                           End Sub)
            Case NameOf(MediaItem.Artists)
                Application.Current.Dispatcher.BeginInvoke(Sub()
                                                               UpdateCaption()
                                                               SearchForISRCCommand.RaiseCanExecuteChanged()
                                                           End Sub)
                NotifyPropertyChanged(NameOf(FirstArtist))
                NotifyPropertyChanged(NameOf(AdditionalArtists))
            Case NameOf(MediaItem.Intro)
            Case NameOf(MediaItem.Hook)
            Case NameOf(MediaItem.Loops)
            Case NameOf(MediaItem.NowPlayingItems)
            Case NameOf(MediaItemViewModel.Extro)
            Case NameOf(MediaItem.ItemType)
            Case NameOf(MediaItemViewModel.ContentType)
                ' A content-type change can make the item playable or not and can enable or
                ' disable waveform scanning. Switching to Command also makes sure the command
                ' editor is ready.
                NotifyPropertyChanged(NameOf(IsPlayableContentType))
                If _MediaItem.ContentType = MediaContentTypesEnum.Command Then
                    _MediaCommandEditor.EnsureMonacoEditorAsync()
                End If
                ScanWaveformCommand.RaiseCanExecuteChanged()
            Case NameOf(MediaItem.MediaLocation)
                ScanWaveformCommand.RaiseCanExecuteChanged()
            Case NameOf(MediaItem.ImageLocations)
                ' Returning here skips the IsEdited step, so image location changes never mark the
                ' window edited.
                Return
            Case NameOf(MediaItem.CommandText)
                CommandTextBox.Text = MediaItem.CommandText
            Case NameOf(MediaItem.CustomFields)
                PopulateCustomFields()
        End Select

        ' This guard means property changes raised while the item is being loaded don't count as
        ' user edits.
        If _IsLoading = False Then
            IsEdited = True
        End If
    End Sub

    ''' <summary>
    ''' Only the window itself assigns the item. Each assignment resets the editor layout and
    ''' collections around the new item, or clears them when the item is Nothing.
    ''' </summary>
    Public Property MediaItem As MediaItem
        Get
            Return _MediaItem
        End Get
        Private Set(ByVal value As MediaItem)
            ' When the current item is Nothing, the body always runs, even if the new value is
            ' also Nothing.
            If _MediaItem Is Nothing OrElse Not _MediaItem.Equals(value) Then
                _MediaItem = value
                ViewModel.MediaItem = _MediaItem

                NotifyPropertyChanged(NameOf(MediaItem))
                NotifyPropertyChanged(NameOf(FirstArtist))
                NotifyPropertyChanged(NameOf(IsPlayableContentType))
                PopulateAdditionalArtists()

                NotifyPropertyChanged(NameOf(HasArtistSplitSuggestions))


                If _MediaItem Is Nothing Then
                    TitlePanelExtended = _MyriadDatabase.DatabaseSettings.Media.AlwaysShowExternalReferenceOptions
                Else
                    ' VB compares strings so that Nothing counts as empty. The panel opens when
                    ' the database setting asks for it or when any of the three fields has text;
                    ' for example, DisplayAs "Live" alone is enough.
                    TitlePanelExtended = _MyriadDatabase.DatabaseSettings.Media.AlwaysShowExternalReferenceOptions _
                                                                  Or (_MediaItem.DisplayBy > "") _
                                                                  Or (_MediaItem.DisplayAs > "") _
                                                                  Or (_MediaItem.ExternalReference > "")
                End If
                PopulateCustomFields()
                AttachTimingEditors()

                If _MediaItem IsNot Nothing Then
                    Dim attributesStationId As Integer = MyriadDatabase.GetStationAttributesId(StationId)
                    ' Radio test items get one related entry per voice-tracking station. Every
                    ' other type wraps its stored related items, keeping the saved selected index.
                    If _MediaItem.ContentType = MediaContentTypesEnum.RadioTestItem Then
                        PopulateRelatedFromPerStationList()
                    Else
                        RelatedMediaItemsViewModel = New MediaItemsViewModel(_MediaItem.RelatedMediaItems.Select(Function(i) New MyriadDatabaseCore6.MediaItemViewModel(i, False)).ToList) With {
.SelectedIndex = _MediaItem.SelectedRelatedMediaItemIndex
}
                    End If
                    Dim mi As MediaItem = _MediaItem
                    ' Check what doesn't fit
                    If mi.Loops.Count > 0 Then ShowLoops = True
                    If mi.Intro.StartMediaId <> 0 Or mi.Intro.MiddleMediaId <> 0 Or mi.Intro.EndMediaId <> 0 Or
                        mi.Hook.StartMediaId <> 0 Or mi.Hook.EndMediaId <> 0 Or
                        mi.Extro.StartMediaId <> 0 Then ShowTriggerItems = True

                    ' Start or end trigger media on the length timing needs both the trigger panel
                    ' and the media length panel. The next test also opens media length when the
                    ' start is trimmed or the end is not near the total length within 0.01, as
                    ' IsTimeNear judges it.
                    If mi.MediaLength.StartMediaId <> 0 Or mi.MediaLength.EndMediaId <> 0 Then
                        ShowTriggerItems = True
                        ShowMediaLength = True
                    End If

                    'Open Media Length if we have lengths and it has trimmed start or end
                    If mi.TotalLength > TimeSpan.Zero And _
                        (mi.MediaLength.Start > TimeSpan.Zero Or
                        Not IsTimeNear(mi.MediaLength.End, mi.TotalLength, 0.01)) Then ShowMediaLength = True
                    ' The loop list is copied into a collection that reports changes to its items,
                    ' for binding in the loops list.
                    Loops = New TrulyObservableCollection(Of MediaLoopTiming)(mi.Loops)

                    ' The previous now-playing collection is emptied before it is replaced with
                    ' view models built from the new item.
                    If Me.NowPlayingItems IsNot Nothing AndAlso Me.NowPlayingItems.Count <> 0 Then Me.NowPlayingItems.Clear()
                    If _MediaItem IsNot Nothing Then
                        NowPlayingItems = New TrulyObservableCollection(Of MediaNowPlayingItemViewModel)(_MediaItem.NowPlayingItems.Select(Function(i) New MediaNowPlayingItemViewModel(i)))
                    End If
                    If mi.NowPlayingItems.Count <> 0 Then
                        ShowNowPlaying = True
                    End If

                    ' Decides from the stored command text which command format the editor uses.
                    SetCommandTextFormat(_MediaItem.CommandText)

                    ' The sort is applied to the list's default view, so the loops show in start
                    ' order without reordering the bound collection. Now-playing entries are
                    ' sorted the same way through Model.Start.
                    Dim collectionView As CollectionView = CollectionViewSource.GetDefaultView(LoopsListbox.ItemsSource)
                    If collectionView IsNot Nothing Then
                        collectionView.SortDescriptions.Add(New SortDescription("Start", ComponentModel.ListSortDirection.Ascending))
                    End If
                    Dim collectionViewNowPlaying As CollectionView = CollectionViewSource.GetDefaultView(NowPlayingListbox.ItemsSource)
                    If collectionViewNowPlaying IsNot Nothing Then
                        collectionViewNowPlaying.SortDescriptions.Add(New SortDescription("Model.Start", ComponentModel.ListSortDirection.Ascending))
                    End If
                Else
                    ' With no item, the related list and loops are dropped and the legacy command
                    ' format flag is reset.
                    RelatedMediaItemsViewModel = Nothing
                    Loops = Nothing
                    UseLegacyCommandFormat = False
                End If

                ' The report commands are re-queried after every real assignment, whether an item
                ' was set or cleared.
                Me.DisplayPlayLogsReportCommand.RaiseCanExecuteChanged()
                RunTestedLogItemsReportCommand.RaiseCanExecuteChanged()
                RunUserHistoryReportCommand.RaiseCanExecuteChanged()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Builds one entry for each station whose enabler code allows multi-station voice tracking.
    ''' Each entry gets the item's existing related item for that station, if any, and is then
    ''' filled from the database using that station's attributes id. Stations without such an
    ''' enabler code get no entry.
    ''' </summary>
    Private Sub PopulateRelatedFromPerStationList()
        Dim relatedItems = New List(Of PerStationMediaItemViewModel)
        For Each stationInfo In ViewModel.StationsWithAttributes
            If stationInfo.EnablerCodeInfo IsNot Nothing AndAlso stationInfo.EnablerCodeInfo.MultiStationVoiceTracking Then
                Dim relatedItem As New PerStationMediaItemViewModel(Nothing, False) With {
    .StationInfo = stationInfo
}
                ' IsEnabled must be set before the database fill, or the details are left empty.
                relatedItem.IsEnabled = True ' If IsEnabled is false, details are not populated.
                Dim stationId = stationInfo.Model.StationId
                Dim relatedMediaItem = _MediaItem.RelatedMediaItems.FirstOrDefault(Function(item) item.RelatedMediaItemStationId = stationId)
                If relatedMediaItem IsNot Nothing Then
                    relatedItem.MediaItem = relatedMediaItem
                End If
                DbCoreShared.SetMediaItemViewModelFromDatabase(relatedItem, MyriadDatabase, stationId, MyriadDatabase.GetStationAttributesId(stationId))
                relatedItems.Add(relatedItem)
            End If
        Next
        ' New items may not be dragged into this list, so it stays limited to the stations built
        ' above.
        RelatedMediaItemsViewModel = New MediaItemsViewModel(relatedItems) With {
            .InhibitDragDropNewItems = True
        }
    End Sub

    ''' <summary>
    ''' The view model is created with the window and declared WithEvents, so the Handles clauses
    ''' below are attached from the start.
    ''' </summary>
    Private WithEvents _ViewModel As New SmoothEditViewModel

    Public ReadOnly Property ViewModel As SmoothEditViewModel
        Get
            Return _ViewModel
        End Get
    End Property

    Private Sub _ViewModel_IsEditedChanged(sender As SmoothEditViewModel, isEdited As Boolean) Handles _ViewModel.IsEditedChanged
        ' Only True is passed on. The view model reporting False does not clear the window's
        ' edited flag, although the future-moves command is still re-queried.
        If isEdited Then
            Me.IsEdited = True
        End If
        EditFutureMovesCommand.RaiseCanExecuteChanged()
    End Sub

    Private Sub _ViewModel_ItemTypeChanged(sender As SmoothEditViewModel, e As EventArgs) Handles _ViewModel.ItemTypeChanged
        EditFutureMovesCommand.RaiseCanExecuteChanged()
    End Sub

    Private Sub _ViewModel_NoteAdded(sender As SmoothEditViewModel, note As MediaNote) Handles _ViewModel.NoteAdded
        ' Switches the notes tabs to the first tab whose NoteType matches the added note; with no
        ' tabs or no match, the selection stays as it was.
        If NotesTabControl.Items.Count > 0 Then
            Dim firstItem As NoteType = NotesTabControl.Items.Cast(Of Object).Select(Function(item) CType(item, NoteType)).Where(Function(nt) nt.NoteType = note.NoteType).FirstOrDefault
            If firstItem IsNot Nothing Then
                NotesTabControl.SelectedItem = firstItem
            End If

        End If
    End Sub

    ''' <summary>
    ''' Handle for MyriadDatabase
    ''' </summary>
    Public Property MyriadDatabase As MyriadDatabase
        Get
            Return _MyriadDatabase
        End Get
        Private Set(ByVal value As MyriadDatabase)
            ' CustomFieldsDisplay is also notified because its content comes from the database.
            If _MyriadDatabase Is Nothing OrElse Not _MyriadDatabase.Equals(value) Then
                _MyriadDatabase = value

                NotifyPropertyChanged(NameOf(MyriadDatabase))
                NotifyPropertyChanged(NameOf(CustomFieldsDisplay))
            End If
        End Set
    End Property

    Public Property CurrentUser As MyriadUser
        Get
            Return _CurrentUser
        End Get
        Set(value As MyriadUser)
            ' A new user is passed on to the view model, and that user's SmoothEdit preferences
            ' for descriptions and timings are applied. Setting Nothing leaves the current display
            ' flags unchanged.
            If _CurrentUser Is Nothing OrElse Not _CurrentUser.Equals(value) Then
                _CurrentUser = value

                NotifyPropertyChanged(NameOf(CurrentUser))

                If ViewModel IsNot Nothing Then ViewModel.CurrentUser = _CurrentUser

                If _CurrentUser IsNot Nothing Then
                    With _CurrentUser.Preferences.SmoothEdit
                        ShowDescriptions = .ShowDescriptions
                        ShowTimings = .ShowTimings
                    End With
                End If
                RunUserHistoryReportCommand.RaiseCanExecuteChanged()
            End If
        End Set
    End Property

    Public Property StationId As Integer
        Get
            Return _StationId
        End Get
        Set(value As Integer)
            ' The station id is forwarded to the view model so both sides use the same station.
            If Not _StationId.Equals(value) Then
                _StationId = value
                If _ViewModel IsNot Nothing Then _ViewModel.StationId = _StationId
                NotifyPropertyChanged(NameOf(StationId))
            End If
        End Set
    End Property

    Public Property AttributesStationId As Integer
        Get
            Return _AttributesStationId
        End Get
        Set(value As Integer)
            ' The attributes station id is kept separately from StationId and forwarded to the
            ' view model the same way.
            If Not _AttributesStationId.Equals(value) Then
                _AttributesStationId = value
                If _ViewModel IsNot Nothing Then _ViewModel.AttributesStationId = _AttributesStationId
                NotifyPropertyChanged(NameOf(AttributesStationId))
            End If
        End Set
    End Property

    Public Property TemporaryPathOverride As String
        Get
            Return _TemporaryPathOverride
        End Get
        Set(value As String)
            ' A non-empty path is created on disk right away. CreateDirectory does nothing for an
            ' existing folder, and any failure is swallowed, so the value is stored even when the
            ' folder cannot be made.
            If _TemporaryPathOverride Is Nothing OrElse Not _TemporaryPathOverride.Equals(value) Then
                _TemporaryPathOverride = value
                NotifyPropertyChanged(NameOf(TemporaryPathOverride))
                If _TemporaryPathOverride > "" Then
                    Try
                        Directory.CreateDirectory(_TemporaryPathOverride)
                    Catch ex As Exception
                    End Try
                End If
            End If
        End Set
    End Property

    Private WithEvents _HardwareManager As HardwareManager
    ''' <summary>
    ''' Handle for the Hardware Manager
    ''' </summary>
    Public Property HardwareManager As HardwareManager
        Get
            Return _HardwareManager
        End Get
        Set(ByVal value As HardwareManager)
            ' Assigning through the property attaches the WithEvents field, so handlers declared
            ' on _HardwareManager follow the new instance.
            If _HardwareManager Is Nothing OrElse Not _HardwareManager.Equals(value) Then
                _HardwareManager = value

                NotifyPropertyChanged(NameOf(HardwareManager))
            End If
        End Set
    End Property

End Class
