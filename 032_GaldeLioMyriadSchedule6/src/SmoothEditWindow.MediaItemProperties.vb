' Connects the media item being edited, the database, the user, the station and the hardware
' manager to the window's bindable state. Each setter checks the incoming value, stores it, and
' then raises PropertyChanged for that property and for any properties that depend on it. The
' MediaItem setter also rebuilds the notes, loops, now-playing and related-item collections and
' decides which optional panels to show. Change events from the media item and the view model set
' IsEdited, which marks the edit as unsaved. Hardware line events are moved onto the UI thread and
' turned into playback commands or into timing marks at the current play position.
Imports GaldeLio.Common6
Imports GaldeLio.Common6.Metrics
Imports GaldeLio.Common6.Utilities
Imports GaldeLio.Common6.UI
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.UI
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadMediaEngineCore6.UI
Imports GaldeLio.MyriadPlayoutCore6
Imports GaldeLio.MyriadPlayoutCore6.Extensions
Imports GaldeLio.MyriadPlayoutCore6.Hardware
Imports GaldeLio.MyriadPlayoutCore6.UI.SmoothEdit
Imports GaldeLio.Smx6
Imports GaldeLio.SmoothStream6.ModGeneral
Imports GaldeLio.MyriadPlayoutCore6.UI
Imports Prism.Commands
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Data
Imports System.Windows.Interop
Imports System.Windows.Threading

Partial Public Class SmoothEditWindow
    Inherits Window
    Implements INotifyPropertyChanged, IJogable

    ''' <summary>
    ''' The name passed in must match the bound property name exactly, or the binding will not
    ''' refresh. Callers also pass dependent names, such as "NotesByType[]", so that derived
    ''' bindings update together.
    ''' </summary>
    Protected Friend Sub NotifyPropertyChanged(propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

    Public ReadOnly Property MetricsWatcher() As ViewWatcher
        Get
            Return _MetricsWatcher
        End Get
    End Property

    ''' <summary>
    ''' This handler marks the edit as changed even while the item is loading. The general
    ''' PropertyChanged handler below does not.
    ''' </summary>
    Private Sub _MediaItem_CopyrightPropertyChanged(sender As Object, e As PropertyChangedEventArgs) Handles _MediaItem.CopyrightPropertyChanged
        IsEdited = True
    End Sub

    ''' <summary>
    ''' When the playable length changes, the other timings are checked against the new length. In
    ''' advert playlist mode, markers are rebuilt from the timings and the waveform is redrawn.
    ''' Every timing change marks the edit as changed.
    ''' </summary>
    Private Sub _MediaItem_MediaTimingPropertyChangedEvent(sender As MediaTiming, e As PropertyChangedEventArgs) Handles _MediaItem.MediaTimingPropertyChangedEvent
        If sender Is _MediaItem.MediaLength And e.PropertyName = "Length" Then
            Call _MediaItem.CheckTimings()
        End If
        If _OpenEditorMode = EditMediaTypeEnum.AdvertPlaylist Then
            Call _MediaItem.CreateMarkersFromTiming()
            WaveFormDisplay.UpdateDisplay(True)
        End If
        IsEdited = True
    End Sub

    Private Sub _MediaItem_NotesPropertyChanged(sender As Object, e As Specialized.NotifyCollectionChangedEventArgs) Handles _MediaItem.NotesPropertyChanged
        IsEdited = True
        ' Notes are shown grouped by type, so the indexed binding has to be refreshed as well as
        ' IsEdited.
        NotifyPropertyChanged("NotesByType[]")
    End Sub

    ''' <summary>
    ''' Title and artist changes are queued on the application dispatcher, so the caption and the
    ''' ISRC search command update on the UI thread. The timing and list names are matched but do
    ''' nothing in the Select, so they fall through to the IsEdited check. ImageLocations exits
    ''' early, so image changes never mark the edit as changed. IsEdited is set only when _IsLoading
    ''' is false, so filling in an item does not flag it.
    ''' </summary>
    Private Sub _MediaItem_PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Handles _MediaItem.PropertyChanged
        Select Case e.PropertyName
            Case "ItemTitle", "Artists"
                Application.Current.Dispatcher.BeginInvoke(
                    Sub()
                        Call UpdateCaption()
                        SearchForISRCCommand.RaiseCanExecuteChanged()
                    End Sub)

            Case "Intro", "Hook", "Extro", "Loops", "NowPlayingItems", "ItemType"

            Case "ContentType"
                NotifyPropertyChanged("IsPlayableContentType")
                ' Command content needs the script editor. It is started here and not awaited.
                If _MediaItem.ContentType = MediaContentTypeEnum.Command Then Call _MediaCommandEditor.EnsureMonacoEditorAsync()
            Case "ImageLocations"
                Exit Sub
            Case "CommandText"
                CommandTextBox.Text = MediaItem.CommandText
        End Select
        If _IsLoading = False Then IsEdited = True
    End Sub

    ''' <summary>
    ''' Returns the media item being edited.
    ''' </summary>
    Public Property MediaItem() As MediaItem
        Get
            Return _MediaItem
        End Get
        Private Set(value As MediaItem)
            ' The body runs when the field is Nothing or the value differs. So assigning Nothing
            ' while the field is already Nothing still runs the Else branch below, which clears
            ' the collections.
            If _MediaItem Is Nothing OrElse _MediaItem.Equals(value) = False Then
                _MediaItem = value
                ViewModel.MediaItem = _MediaItem
                NotifyPropertyChanged("MediaItem")
                NotifyPropertyChanged("FirstArtist")
                NotifyPropertyChanged("IsPlayableContentType")
                Call PopulateAdditionalArtists()
                NotifyPropertyChanged("HasArtistSplitSuggestions")

                If _MediaItem Is Nothing Then
                    TitlePanelExtended = _MyriadDatabase.DatabaseSettings.Media.AlwaysShowExternalReferenceOptions
                Else
                    ' The VB string comparison > "" is true only for non-empty text, and Nothing
                    ' compares as empty. The panel opens when the database setting says to always
                    ' show it, or when any of the three reference fields holds text.
                    TitlePanelExtended = _MyriadDatabase.DatabaseSettings.Media.AlwaysShowExternalReferenceOptions Or
                    _MediaItem.DisplayBy > "" Or
                    _MediaItem.DisplayAs > "" Or
                    _MediaItem.ExternalReference > ""
                End If
                Call PopulateCustomFields()
                Call AttachTimingEditors()
                If _MediaItem IsNot Nothing Then
                    Dim stationAttributesId = MyriadDatabase.GetStationAttributesId(StationId)
                    ' Set data binding for related media items. We are binding both collection for list and selected indexes to keep the 2 in sync.
                    RelatedMediaItemsViewModel = New MediaItemsViewModel(_MediaItem.RelatedMediaItems.Select(Function(med) New MediaItemViewModel(med)).ToList) With {.SelectedIndex = _MediaItem.SelectedRelatedMediaItemIndex}

                    With _MediaItem
                        If .Loops.Count > 0 Then ShowLoops = True
                        ' The trigger panel opens when any intro, hook or extro trigger media id
                        ' is nonzero. The media-length ids below also open it.
                        If .Intro.StartMediaId <> 0 Or .Intro.MiddleMediaId <> 0 Or .Intro.EndMediaId <> 0 _
                Or .Hook.StartMediaId <> 0 Or .Hook.EndMediaId <> 0 Or .Extro.StartMediaId <> 0 Then ShowTriggerItems = True
                        If .MediaLength.StartMediaId <> 0 Or .MediaLength.EndMediaId <> 0 Then
                            ShowTriggerItems = True
                            ShowMediaLength = True
                        End If
                        ' The media-length panel also opens when the item has a length and its
                        ' playable range is trimmed. This means it starts after zero, or its end
                        ' is not near TotalLength within the tolerance passed to IsTimeNear. For
                        ' example, a range from 0 to exactly TotalLength does not open it by this
                        ' rule.
                        If .TotalLength > TimeSpan.Zero And (.MediaLength.Start > TimeSpan.Zero Or IsTimeNear(.MediaLength.End, .TotalLength, 0.01) = False) Then ShowMediaLength = True

                        Notes = New TrulyObservableCollection(Of MediaNote)(.Notes)
                        Loops = New TrulyObservableCollection(Of MediaLoopTiming)(.Loops)
                        ' The old now-playing collection is emptied before it is replaced, so
                        ' anything still bound to the old instance sees no items.
                        If NowPlayingItems IsNot Nothing AndAlso NowPlayingItems.Count <> 0 Then
                            NowPlayingItems.Clear()
                        End If

                        If _MediaItem IsNot Nothing Then
                            NowPlayingItems = New TrulyObservableCollection(Of MediaNowPlayingItemViewModel)(_MediaItem.NowPlayingItems.Select(Function(i) New MediaNowPlayingItemViewModel(i)))
                        End If
                        If .NowPlayingItems.Count <> 0 Then ShowNowPlaying = True
                    End With

                    ' The command text format is chosen from the item's existing command text.
                    Call SetCommandTextFormat(_MediaItem.CommandText)

                    ' The sort is added to the default view of whatever the listbox is currently
                    ' bound to, so the binding must already point at the new Loops collection. If
                    ' the view is Nothing, the list is shown unsorted.
                    Dim loopsCV As CollectionView = DirectCast(CollectionViewSource.GetDefaultView(LoopsListbox.ItemsSource), CollectionView)
                    If loopsCV IsNot Nothing Then
                        loopsCV.SortDescriptions.Add(New SortDescription("Start", ListSortDirection.Ascending))
                    End If

                    ' Now-playing entries are view models, so the sort path goes through Model to
                    ' reach the underlying Start time.
                    Dim nowPlayingCV As CollectionView = DirectCast(CollectionViewSource.GetDefaultView(NowPlayingListbox.ItemsSource), CollectionView)
                    If nowPlayingCV IsNot Nothing Then
                        nowPlayingCV.SortDescriptions.Add(New SortDescription("Model.Start", ListSortDirection.Ascending))
                    End If
                Else
                    ' With no item there is nothing to list, so the collections are dropped and
                    ' the command format flag is reset.
                    RelatedMediaItemsViewModel = Nothing
                    Notes = Nothing
                    Loops = Nothing
                    UseLegacyCommandFormat = False
                End If
                ' The report commands depend on the current item, so their CanExecute state is
                ' evaluated again.
                DisplayPlayLogsReportCommand.RaiseCanExecuteChanged()
                RunTestedLogItemsReportCommand.RaiseCanExecuteChanged()
                RunUserHistoryReportCommand.RaiseCanExecuteChanged()
            End If
        End Set
    End Property

#Region "Public Properties"

    ''' <summary>
    ''' Returns the view model for this UI
    ''' </summary>
    Public ReadOnly Property ViewModel() As SmoothEditViewModel
        Get
            Return _ViewModel
        End Get
    End Property

    ''' <summary>
    ''' Only true is passed on. A false from the view model never clears the window's IsEdited.
    ''' </summary>
    Private Sub _ViewModel_IsEditedChanged(sender As SmoothEditViewModel, edited As Boolean) Handles _ViewModel.IsEditedChanged
        If edited Then
            IsEdited = True
        End If
    End Sub

    Public Property MyriadDatabase() As MyriadDatabase
        Get
            Return _MyriadDatabase
        End Get
        Private Set(value As MyriadDatabase)
            ' The advert line control gets the same database. NoteTypes and CustomFieldsDisplay
            ' are read from the database, so they are notified here too.
            If _MyriadDatabase Is Nothing OrElse _MyriadDatabase.Equals(value) = False Then
                _MyriadDatabase = value
                AdvertLineCtrl.MyriadDatabase = _MyriadDatabase
                NotifyPropertyChanged("MyriadDatabase")
                NotifyPropertyChanged("NoteTypes")
                NotifyPropertyChanged("CustomFieldsDisplay")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Returns (or sets) the user that is making the edit.
    ''' </summary>
    Public Property CurrentUser() As MyriadUser
        Get
            Return _CurrentUser
        End Get
        Set(value As MyriadUser)
            ' The user's SmoothEdit preferences set the description and timing toggles. Setting
            ' Nothing keeps whatever toggles were already shown.
            If _CurrentUser Is Nothing OrElse _CurrentUser.Equals(value) = False Then
                _CurrentUser = value
                NotifyPropertyChanged("CurrentUser")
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

    Public Property StationId() As Integer
        Get
            Return _StationId
        End Get
        Set(value As Integer)
            ' The id is passed to the view model only if one exists at that moment. A view model
            ' created later does not receive this value from here.
            If _StationId.Equals(value) = False Then
                _StationId = value
                If _ViewModel IsNot Nothing Then _ViewModel.StationId = _StationId
                NotifyPropertyChanged(NameOf(StationId))
            End If
        End Set
    End Property

    Public Property AttributesStationId() As Integer
        Get
            Return _AttributesStationId
        End Get
        Set(value As Integer)
            ' Works the same way as StationId, but for the station whose attributes are used.
            If _AttributesStationId.Equals(value) = False Then
                _AttributesStationId = value
                If _ViewModel IsNot Nothing Then _ViewModel.AttributesStationId = _AttributesStationId
                NotifyPropertyChanged(NameOf(AttributesStationId))
            End If
        End Set
    End Property

    Public Property TemporaryPathOverride() As String
        Get
            Return _TemporaryPathOverride
        End Get
        Set(value As String)
            ' A non-empty path is created on disk. CreateDirectory does nothing when the folder
            ' already exists, and any failure is caught so the setter still completes.
            If _TemporaryPathOverride Is Nothing OrElse _TemporaryPathOverride.Equals(value) = False Then
                _TemporaryPathOverride = value
                NotifyPropertyChanged("TemporaryPathOverride")
                If _TemporaryPathOverride > "" Then
                    Try
                        Call System.IO.Directory.CreateDirectory(_TemporaryPathOverride)
                    Catch ex As Exception
                        'should list to log but you get so many I'm not sure this is a good idea
                    End Try
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Because this is a WithEvents field, reassigning it through the property unhooks the old
    ''' manager's handlers and hooks the new one's.
    ''' </summary>
    Private WithEvents _HardwareManager As HardwareManager
    Public Property HardwareManager() As HardwareManager
        Get
            Return _HardwareManager
        End Get
        Set(value As HardwareManager)
            If _HardwareManager Is Nothing OrElse _HardwareManager.Equals(value) = False Then
                _HardwareManager = value
                NotifyPropertyChanged("HardwareManager")
            End If
        End Set
    End Property

    ''' <summary>
    ''' For a local line, the assignment's HasClearAction decides whether an off transition counts,
    ''' and the line index becomes the source reference.
    ''' </summary>
    Private Sub _HardwareManager_LineEvent(sender As HardwareManager, lineAssignment As HardwareManagerBase.LineAssignment, ev As HardCoreClient6.HardwareEvent) Handles _HardwareManager.LineEvent
        Call ProcessHwLineAssignmentEventAsync(lineAssignment.Assignment, ev.IsOn, lineAssignment.Assignment.HasClearAction, CStr(lineAssignment.Address.LineIndex))
    End Sub

    ''' <summary>
    ''' Lines from other devices always pass true, so both their on and off transitions reach the
    ''' handler.
    ''' </summary>
    Private Sub _HardwareManager_OtherDeviceLineEvent(sender As HardwareManagerBase, e As HardwareManagerBase.OtherDeviceLineEventArgs) Handles _HardwareManager.OtherDeviceLineEvent
        Call ProcessHwLineAssignmentEventAsync(e.Assignment, e.IsOn, True, e.SourceReference)
    End Sub

    Private Sub ProcessHwLineAssignmentEventAsync(assignment As LineAssignmentBase, isOn As Boolean, triggerOnClear As Boolean, sourceReference As String)
        ' Dispatcher.Invoke runs this same method again on the UI thread and blocks the calling
        ' thread until it returns. The nested call then passes this check.
        If Not Dispatcher.CheckAccess() Then
            Dispatcher.Invoke(Sub() ProcessHwLineAssignmentEventAsync(assignment, isOn, triggerOnClear, sourceReference))
            Exit Sub
        End If
        ' Only the active editor window reacts to hardware lines, so other open editors ignore
        ' the same event.
        If IsActive = False Then Exit Sub
        ' An off transition is processed only when triggerOnClear is set. An on transition is
        ' always processed.
        If isOn = False AndAlso triggerOnClear = False Then Exit Sub
        Select Case assignment.AssignmentType
            Case HardwareManagerBase.LineAssignmentTypeEnum.MediaEditorControl
                Select Case DirectCast(assignment, MediaEditorControl).Action
                    Case MediaEditorControl.ActionEnum.PlayAudio
                        ' Commands run only when CanExecute allows it, so a hardware press cannot
                        ' start playback that the buttons would refuse.
                        If PlayPauseCommand.CanExecute Then
                            PlayPauseCommand.Execute()
                        End If
                    Case MediaEditorControl.ActionEnum.PlayHook
                        If PlayHookCommand.CanExecute Then
                            PlayHookCommand.Execute()
                        End If
                    Case MediaEditorControl.ActionEnum.SetIntroStart
                        If MediaItem Is Nothing Then Exit Sub
                        ' The intro start is set to the play position. If the intro end is past
                        ' the extro start, the extro start moves to 10 ms after the intro end. For
                        ' example, an intro end of 1:00.000 and an extro start of 0:58 give an
                        ' extro start of 1:00.010. CheckTimings and UpdateMarkers then validate
                        ' the timings and redraw the markers.
                        MediaItem.Intro.Start = CurrentPosition
                        If MediaItem.Intro.End > MediaItem.Extro.Start Then MediaItem.Extro.Start = MediaItem.Intro.End.Add(TimeSpan.FromSeconds(0.01))
                        MediaItem.CheckTimings()
                        Call UpdateMarkers()
                    Case MediaEditorControl.ActionEnum.SetIntroEnd
                        If MediaItem Is Nothing Then Exit Sub
                        ' Uses the same overlap rule as intro start, with the new end taken from
                        ' the play position.
                        MediaItem.Intro.End = CurrentPosition
                        If MediaItem.Intro.End > MediaItem.Extro.Start Then MediaItem.Extro.Start = MediaItem.Intro.End.Add(TimeSpan.FromSeconds(0.01))
                        MediaItem.CheckTimings()
                        Call UpdateMarkers()
                    Case MediaEditorControl.ActionEnum.SetExtroStartEnd
                        If MediaItem Is Nothing Then Exit Sub
                        ' The extro runs from the play position to the end of the media length. If
                        ' it now starts before the intro end, the intro end is pulled to 10 ms
                        ' before it. For example, a position of 0:45 with an intro end of 0:50
                        ' gives an intro end of 0:44.990.
                        MediaItem.Extro.SetStartAndEnd(CurrentPosition, MediaItem.MediaLength.End)
                        If MediaItem.Extro.Start < MediaItem.Intro.End Then MediaItem.Intro.End = MediaItem.Extro.Start.Subtract(TimeSpan.FromSeconds(0.01))
                        MediaItem.CheckTimings()
                        Call UpdateMarkers()
                    Case MediaEditorControl.ActionEnum.SetHookStart
                        If MediaItem Is Nothing Then Exit Sub
                        ' The hook has no cross-check with the intro or extro here, so only
                        ' CheckTimings keeps it consistent.
                        MediaItem.Hook.Start = CurrentPosition
                        MediaItem.CheckTimings()
                        Call UpdateMarkers()
                    Case MediaEditorControl.ActionEnum.SetHookEnd
                        If MediaItem Is Nothing Then Exit Sub
                        MediaItem.Hook.End = CurrentPosition
                        MediaItem.CheckTimings()
                        Call UpdateMarkers()
                End Select
        End Select
    End Sub

    ''' <summary>
    ''' Indicates if this is being viewed on a device rather than a standalone unit.
    ''' </summary>
    Public ReadOnly Property ShowPadFeatures() As Boolean
        Get
            Return _ShowPadFeatures
        End Get
    End Property

    ''' <summary>
    ''' Indicates if this is being viewed on a standalone unit rather than a device.
    ''' </summary>
    Public ReadOnly Property ShowStandaloneFeatures() As Boolean
        Get
            Return _ShowStandaloneFeatures
        End Get
    End Property

    ''' <summary>
    ''' This is a WithEvents field, so assigning a new player moves the list-changed handler below
    ''' to that player.
    ''' </summary>
    Private WithEvents _PadMediaListPlayer As MediaListPlayer
    ''' <summary>
    ''' A change to the pad's media list may change whether the editor action command can run, so
    ''' the check is queued on this window's dispatcher.
    ''' </summary>
    Private Sub _PadMediaListPlayer_MediaListChangedEvent(mediaListPlayer As MediaListPlayer, e As Specialized.NotifyCollectionChangedEventArgs) Handles _PadMediaListPlayer.MediaListChangedEvent
        Dispatcher.BeginInvoke(
            Sub()
                Call AudioEditorActionCommand.RaiseCanExecuteChanged()
            End Sub)
    End Sub

    Public ReadOnly Property AudioSettingsCommand() As DelegateCommand
        Get
            Return _AudioSettingsCommand
        End Get
    End Property

    Private Sub ShowAudioSettings()

    End Sub

    Public ReadOnly Property CurrentYear() As Integer
        Get
            ' The year is read from the local clock on every access, and no change notification is
            ' raised for it.
            Return Date.Now.Year
        End Get
    End Property
#End Region
    Public ReadOnly Property HasAdditionalArtists() As Boolean
        Get
            ' Returns false both when the list has not been populated and when it is empty.
            Return _AdditionalArtists IsNot Nothing AndAlso _AdditionalArtists.Count > 0
        End Get
    End Property

End Class
