' Drives the metadata and timing side of a media editing window: hardware line events, artist
' editing, length recalculation, playback section tracking and the timing editors bound to the
' current media item. Hardware events arrive through the two line handlers and funnel into one
' dispatcher, which acts only while the window is active and then runs commands or moves intro,
' hook and extro points to the current position. The first artist lives directly in the media
' item's Artists list, while the later artists are mirrored in a separate observable collection
' whose change events rebuild that list. Timing editors are built around the item's timing objects
' and raise events that refresh the matching waveform marker.
Imports System.Collections.Specialized
Imports System.ComponentModel
Imports System.Windows.Controls
Imports System.Windows
Imports GaldeLio.Common6
Imports GaldeLio.Common6.UI
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6.UI
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadPlayoutCore6
Imports GaldeLio.MyriadPlayoutCore6.Hardware
Imports GaldeLio.MyriadPlayoutCore6.UI
Imports GaldeLio.SmoothStream6
Imports Prism.Commands
Imports GaldeLio.MyriadMediaEditorCore6.UI.My.Resources

Partial Public Class SmoothEditWindow
    Inherits Window
    Implements INotifyPropertyChanged, IJogable

#Region "IJogable"
    Private Sub _HardwareManager_LineEvent(sender As Hardware.HardwareManager, lineAssignment As Hardware.HardwareManagerBase.LineAssignment, ev As HardCoreClient6.HardwareEvent) Handles _HardwareManager.LineEvent
        ' Hardware-manager line events pass their assignment's own clear-action flag, so an off
        ' transition only triggers an action when the assignment asks for it.
        Me.ProcessHwLineAssignmentEventAsync(lineAssignment.Assignment, ev.IsOn, lineAssignment.Assignment.HasClearAction, lineAssignment.Address.LineIndex)
    End Sub

    Private Sub _HardwareManager_OtherDeviceLineEvent(sender As HardwareManagerBase, e As HardwareManagerBase.OtherDeviceLineEventArgs) Handles _HardwareManager.OtherDeviceLineEvent
        ' Events from other devices always pass True for triggerOnClear, so both the on and the
        ' off transition of such a line run the action.
        Me.ProcessHwLineAssignmentEventAsync(e.Assignment, e.IsOn, True, e.SourceReference)
    End Sub

#Region "Hardware Manager - Events"
    ''' <summary>
    ''' Shared entry point for both hardware event sources. It runs synchronously, and every marker
    ''' action needs a loaded MediaItem, otherwise the case is left without change.
    ''' </summary>
    Private Sub ProcessHwLineAssignmentEventAsync(assignment As LineAssignmentBase, isOn As Boolean, triggerOnClear As Boolean, sourceReference As String)

        ' Dispatcher.Invoke reads IsActive on the UI thread and blocks until it returns, so the
        ' hardware thread only acts on behalf of the window that currently has focus.
        If Dispatcher.Invoke(New Func(Of Boolean)(Function() IsActive)) Then
            If isOn OrElse triggerOnClear Then
                Select Case assignment.AssignmentType
                    Case HardwareManagerBase.LineAssignmentTypeEnum.MediaEditorControl
                        Dim mediaEditorLineAssignment As MediaEditorControl = assignment
                        Select Case mediaEditorLineAssignment.Action
                            Case MediaEditorControl.ActionEnum.PlayPause   'Play
                                ' Commands are only executed when CanExecute allows it, so a
                                ' pressed button cannot bypass the same guards the on-screen
                                ' buttons use.
                                If PlayPauseCommand.CanExecute() Then PlayPauseCommand.Execute()
                            Case MediaEditorControl.ActionEnum.PlayHook
                                If PlayHookCommand.CanExecute() Then PlayHookCommand.Execute()
                            Case MediaEditorControl.ActionEnum.SetIntroStart
                                If MediaItem Is Nothing Then Exit Select
                                MediaItem.Intro.Start = CurrentPosition
                                ' Keeps the extro from starting inside the intro: with an intro
                                ' end of 0:10 and an extro start of 0:08, the extro start becomes
                                ' 0:10.01.
                                If MediaItem.Intro.End > MediaItem.Extro.Start Then MediaItem.Extro.Start = MediaItem.Intro.End.Add(TimeSpan.FromSeconds(0.01))
                                MediaItem.CheckTimings()
                                UpdateMarkers()
                            Case MediaEditorControl.ActionEnum.SetIntroEnd
                                If MediaItem Is Nothing Then Exit Select
                                MediaItem.Intro.End = CurrentPosition
                                If MediaItem.Intro.End > MediaItem.Extro.Start Then MediaItem.Extro.Start = MediaItem.Intro.End.Add(TimeSpan.FromSeconds(0.01))
                                MediaItem.CheckTimings()
                                UpdateMarkers()
                            Case MediaEditorControl.ActionEnum.SetExtro
                                If MediaItem Is Nothing Then Exit Select
                                ' The extro is set as one range running from the current position
                                ' to the end of the media length, not just a new start point.
                                MediaItem.Extro.SetStartAndEnd(CurrentPosition, MediaItem.MediaLength.End)
                                ' Mirror of the intro rule: an extro start of 0:05 with an intro
                                ' end of 0:07 pulls the intro end back to 0:04.99.
                                If MediaItem.Extro.Start < MediaItem.Intro.End Then MediaItem.Intro.End = MediaItem.Extro.Start.Subtract(TimeSpan.FromSeconds(0.01))
                                MediaItem.CheckTimings()
                                UpdateMarkers()
                            Case MediaEditorControl.ActionEnum.SetHookStart
                                If MediaItem Is Nothing Then Exit Select

                                ' Hook points are set without adjusting the other sections; any
                                ' consistency is left to CheckTimings.
                                MediaItem.Hook.Start = CurrentPosition
                                MediaItem.CheckTimings()
                                UpdateMarkers()
                            Case MediaEditorControl.ActionEnum.SetHookEnd
                                If MediaItem Is Nothing Then Exit Select

                                MediaItem.Hook.End = CurrentPosition
                                MediaItem.CheckTimings()
                                UpdateMarkers()
                        End Select
                End Select
            End If
        End If
    End Sub
#End Region '(End) Hardware Manager - Events
#End Region '(End) IJogable        

#Region "Pad Player"
    Public ReadOnly Property ShowPadFeatures As Boolean = True

    Public ReadOnly Property ShowStandaloneFeatures As Boolean

    Private WithEvents _PadMediaListPlayer As MediaListPlayer

    Private Sub _PadMediaListPlayer_MediaListChangedEvent(mediaListPlayer As MediaListPlayer, e As NotifyCollectionChangedEventArgs) Handles _PadMediaListPlayer.MediaListChangedEvent
        ' BeginInvoke queues the command refresh on the UI thread without blocking whichever
        ' thread raised the list change.
        Dispatcher.BeginInvoke(Sub() AudioEditorActionCommand.RaiseCanExecuteChanged())
    End Sub

    Public ReadOnly Property AudioSettingsCommand As New DelegateCommand(AddressOf ShowAudioSettings)

    Private Sub ShowAudioSettings()
    End Sub
#End Region '(END) Pad Player

    Public ReadOnly Property CurrentYear As Integer
        Get
            ' Read from the clock on every get, so a binding only sees a new year when it re-reads
            ' the property.
            Return DateTime.Now.Year
        End Get
    End Property


#Region "Additional Artists"

    Public ReadOnly Property HasAdditionalArtists As Boolean
        Get
            Return Me._AdditionalArtists IsNot Nothing AndAlso Me._AdditionalArtists.Count > 0
        End Get
    End Property

    ''' <summary>
    ''' The first artist is stored as element 0 of the media item's Artists list rather than in the
    ''' additional-artists collection; reading it returns an empty string when there is no item or
    ''' no artist.
    ''' </summary>
    Public Property FirstArtist As String
        Get
            If Me._MediaItem Is Nothing OrElse Me._MediaItem.Artists.Count = 0 Then Return String.Empty
            Return Me._MediaItem.Artists(0).ArtistName
        End Get
        Set(value As String)
            If Me._MediaItem Is Nothing Then Exit Property
            If Me._MediaItem.Artists.Count = 0 Then
                ' An empty list gets a new entry with ID 0 so that element 0 always exists after
                ' the first assignment.
                Me._MediaItem.Artists.Add(New ArtistInfo(0, value))
            Else
                With Me._MediaItem.Artists(0)
                    .ArtistName = value
                    ' Renaming resets ArtistId to 0, so the entry does not keep the identifier
                    ' belonging to the previous name.
                    .ArtistId = 0
                End With
            End If
            Me.NotifyPropertyChanged("FirstArtist")
            ' The split suggestion depends on the first artist's text, so it is re-announced
            ' together with it.
            Me.NotifyPropertyChanged("HasArtistSplitSuggestions")

            ViewModel?.MediaItemPreviewViewModel?.NotifyPropertyChanged("ItemSubTitle")

            Me.IsEdited = True
        End Set
    End Property

    ''' <summary>
    ''' True only when the first artist has text, has not been marked verified, and the splitter
    ''' returns two or more names. Because FirstArtist is non-blank only when Artists has an entry,
    ''' FirstOrDefault below is not expected to be Nothing here.
    ''' </summary>
    Public ReadOnly Property HasArtistSplitSuggestions As Boolean
        Get
            Dim firstArtistName = Me.FirstArtist
            If String.IsNullOrWhiteSpace(firstArtistName) Then Return False

            Dim firstArtistInfo = Me.MediaItem.Artists.FirstOrDefault()
            ' A Verified value above zero, set by the verify button, suppresses the suggestion
            ' permanently for that artist.
            If firstArtistInfo.Verified.HasValue AndAlso firstArtistInfo.Verified.Value > 0 Then Return False

            Dim suggestedSplit = MediaEngCoreShared.SmartProcessArtistNameString(firstArtistName)

            If suggestedSplit Is Nothing OrElse suggestedSplit.Count <= 1 Then Return False

            Return True
        End Get
    End Property

    Private Sub SplitArtistNamesSuggestionButton_Click(sender As Object, e As RoutedEventArgs) Handles SplitArtistNamesSuggestionButton.Click
        Dim firstArtistName = Me.FirstArtist
        Dim suggestedSplit = MediaEngCoreShared.SmartProcessArtistNameString(firstArtistName)
        If suggestedSplit Is Nothing OrElse suggestedSplit.Count <= 1 Then Exit Sub

        ' The default and the only rejecting answer is No; any other result proceeds with the
        ' split.
        If MessageBox.Show(String.Format(PlayoutStringResources.MyriadHasDetectedThatArtistYouHaveEntered0MightActuallyBeNames2OrMoreArtistsJoinedTogetherWouldYouLikeMyriadToSplitThisTextUpForYouSetDisplayByCorrectlyQuestionText, Me.FirstArtist), GetApplicationTitle(), MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.No) <> MessageBoxResult.No Then
            ' Names after the first are added to the additional list one by one, and each Add
            ' raises CollectionChanged, which rebuilds the item's Artists list each time.
            For n = 1 To suggestedSplit.Count - 1
                Me._AdditionalArtists.Add(New ArtistInfo(0, suggestedSplit(n)))
            Next
            Me.FirstArtist = suggestedSplit(0)
            ' The original combined string is kept as DisplayBy, so the displayed credit stays as
            ' typed while the artists become separate entries; the title panel is then expanded to
            ' show them.
            Me._MediaItem.DisplayBy = firstArtistName
            Me.TitlePanelExtended = True
        End If
    End Sub

    Private Sub VerifyArtistNamesSuggestionButton_Click(sender As Object, e As RoutedEventArgs) Handles VerifyArtistNamesSuggestionButton.Click
        If Me.MediaItem?.Artists?.Count <= 0 Then Exit Sub
        ' Marking the first artist verified makes HasArtistSplitSuggestions return False, hiding
        ' the suggestion button.
        Me.MediaItem.Artists.FirstOrDefault().Verified = 1
        Me.SetTextEdited()
        Me.NotifyPropertyChanged("HasArtistSplitSuggestions")
    End Sub

    ''' <summary>
    ''' Builds the additional list from every artist after the first. Assigning through the property
    ''' rewires the WithEvents handlers to the new collection and raises both change notifications.
    ''' </summary>
    Private Sub PopulateAdditionalArtists()
        If Me._MediaItem Is Nothing Then
            Me.AdditionalArtists = Nothing
            Exit Sub
        End If
        Me.AdditionalArtists = New TrulyObservableCollection(Of ArtistInfo)(Me._MediaItem.Artists.Skip(1))
    End Sub

    ''' <summary>
    ''' Rebuilds Artists from the additional list: it trims the list down to the first entry and
    ''' appends every additional artist with a non-blank name. For example, Artists [A, B, C] with
    ''' additional [B, blank, D] becomes [A, B, D].
    ''' </summary>
    Private Sub UpdateMediaItemAdditionalArtists()

        If Me._MediaItem Is Nothing OrElse Me._MediaItem.Artists Is Nothing Then Exit Sub

        With Me._MediaItem.Artists
            While .Count > 1
                .RemoveAt(1)
            End While
            If Me._AdditionalArtists IsNot Nothing AndAlso Me._AdditionalArtists.Count <> 0 Then
                ' If the item had no artists at all, setting FirstArtist to an empty string
                ' creates a blank entry at index 0, so the first additional artist is not promoted
                ' to first artist.
                If Me._MediaItem.Artists.Count <= 0 Then Me.FirstArtist = ""
                For Each additional In Me._AdditionalArtists
                    If Not String.IsNullOrWhiteSpace(additional.ArtistName) Then .Add(additional)
                Next
            End If
        End With
        ' The item is flagged as edited even when the rebuild produced the same list.
        Me.IsEdited = True
    End Sub

    ''' <summary>
    ''' Declared WithEvents, so assigning a new collection detaches the handlers from the old one
    ''' and attaches them to the new one.
    ''' </summary>
    Private WithEvents _AdditionalArtists As TrulyObservableCollection(Of ArtistInfo)

    Public Property AdditionalArtists As TrulyObservableCollection(Of ArtistInfo)
        Get
            Return Me._AdditionalArtists
        End Get
        Set(value As TrulyObservableCollection(Of ArtistInfo))
            ' A reference to the same collection is ignored, avoiding needless rebinding and
            ' notifications.
            If Me._AdditionalArtists IsNot Nothing AndAlso Me._AdditionalArtists.Equals(value) Then Exit Property
            Me._AdditionalArtists = value
            Me.NotifyPropertyChanged("AdditionalArtists")
            Me.NotifyPropertyChanged("HasAdditionalArtists")
        End Set
    End Property

    Private Sub _AdditionalArtists_CollectionChanged(sender As Object, e As NotifyCollectionChangedEventArgs) Handles _AdditionalArtists.CollectionChanged
        ' Item property changes also arrive through CollectionChanged. They are skipped here
        ' because ItemPropertyChangedEvent handles them by rebuilding Artists itself; here only
        ' adds, removes and moves rebuild Artists.
        If TypeOf e Is TrulyObservableCollection(Of ArtistInfo).NotifyCollectionItemPropertyChangedEventArgs Then Exit Sub
        Me.UpdateMediaItemAdditionalArtists()
        Me.NotifyPropertyChanged("HasAdditionalArtists")
    End Sub

    Private Sub _AdditionalArtists_ItemPropertyChangedEvent(sender As Object, e As PropertyChangedEventArgs) Handles _AdditionalArtists.ItemPropertyChangedEvent
        ' Editing a name inside an existing entry also rebuilds Artists, so a blank entry added
        ' earlier is copied into the item once it gets a name.
        Me.UpdateMediaItemAdditionalArtists()
    End Sub

    Public Property AddArtistCommand As DelegateCommand

    Private Sub AddArtist()
        ' The new entry starts blank, so UpdateMediaItemAdditionalArtists skips it until a name is
        ' typed in.
        Me._AdditionalArtists.Add(New ArtistInfo())
    End Sub

    Public Property RemoveArtistCommand As DelegateCommand(Of ArtistInfo)

    Private Sub RemoveArtist(artist As ArtistInfo)
        If artist Is Nothing Then Exit Sub
        ' Removing raises CollectionChanged, which rewrites the item's Artists list without this
        ' entry.
        Me._AdditionalArtists.Remove(artist)
    End Sub

    ''' <summary>
    ''' The swap writes the artist through FirstArtist, so notifications, the ArtistId reset and
    ''' IsEdited all apply to the swap.
    ''' </summary>
    Private Sub SwapTitleArtistButton_Click(sender As Object, e As RoutedEventArgs) Handles SwapTitleArtistButton.Click
        If Me._MediaItem IsNot Nothing Then
            With Me._MediaItem
                Dim oldTitle = .ItemTitle
                Dim oldArtist = Me.FirstArtist
                .ItemTitle = oldArtist
                Me.FirstArtist = oldTitle
            End With
        End If
    End Sub

    Private Sub SwapArtistDescriptionButton_Click(sender As Object, e As RoutedEventArgs) Handles SwapArtistDescriptionButton.Click
        If Me._MediaItem IsNot Nothing Then
            With Me._MediaItem
                Dim oldArtist = Me.FirstArtist
                Dim oldDescription = .ItemDescription
                ' Same approach as the title swap: the description text becomes the first artist
                ' through the property and the old artist name becomes the description.
                Me.FirstArtist = oldDescription
                .ItemDescription = oldArtist
            End With
        End If
    End Sub

    Public Property TitlePanelExtended As Boolean
        Get
            Return Me._TitlePanelExtended
        End Get
        Set(value As Boolean)
            If Me._TitlePanelExtended.Equals(value) Then Exit Property
            Me._TitlePanelExtended = value
            Me.NotifyPropertyChanged("TitlePanelExtended")
        End Set
    End Property

    Public Property AvailableAlbumTitles As List(Of String)
        Get
            Return Me._AvailableAlbumTitles
        End Get
        Set(value As List(Of String))
            If Me._AvailableAlbumTitles IsNot Nothing AndAlso Me._AvailableAlbumTitles.Equals(value) Then Exit Property
            Me._AvailableAlbumTitles = value
            Me.NotifyPropertyChanged("AvailableAlbumTitles")
        End Set
    End Property

#End Region '(End) Additional Artists

#Region "Misc. Methods"

    ''' <summary>
    ''' Brings the item's length into line with what is actually loaded. Related-content types take
    ''' their timing from related items, playout types are left untouched, and all other types read
    ''' the length from the editor or the player.
    ''' </summary>
    Private Sub CheckAndUpdateTimes(ByVal shouldUpdateMarkers As Boolean)
        With Me._MediaItem
            Select Case .ContentType
                Case MediaContentTypesEnum.IntroExtroContent, MediaContentTypesEnum.HookedIntroExtroContent, MediaContentTypesEnum.IdentHookBumperContent, MediaContentTypesEnum.IdentBumperContent
                    .UpdateTimingFromRelated()
                Case MediaContentTypesEnum.PlayoutContent, MediaContentTypesEnum.MultitrackPlayoutContent, MediaContentTypesEnum.IDPlayoutContent
                    Exit Sub
                Case Else
                    ' The flag is raised while the timings are rewritten and cleared again on both
                    ' ways out of this branch.
                    Me.InhibitUpdatingMarkers = True
                    Dim newLength As TimeSpan = TimeSpan.Zero
                    If Me._OpenEditorMode = EditMediaTypeEnum.Editor Then
                        ' In editor mode the length comes from the editor's current sample
                        ' position converted to time; otherwise it comes from the player's loaded
                        ' item, provided the player has a state.
                        newLength = Me._AxEditor.GetTimeFromSamples(Me._AxEditor.Editor.Position.TotalSamples)
                    ElseIf Me._Player.State.Status <> MediaPlayerState.StatusEnum.None Then
                        newLength = Me._Player.State.MediaItem.TotalLength
                    Else
                        Me.InhibitUpdatingMarkers = False
                        Exit Sub
                    End If
                    ' Negative lengths are clamped to zero before comparison.
                    newLength = Max(newLength, TimeSpan.Zero)
                    Dim oldLength = .TotalLength
                    If newLength <> oldLength Then
                        ' A previously zero length means the item had no timing yet, so the whole
                        ' media range is set and the extro is collapsed onto the end. Markers are
                        ' then refreshed even if the caller did not ask for it.
                        If oldLength = TimeSpan.Zero Then
                            .TotalLength = newLength
                            .MediaLength.SetStartAndEnd(TimeSpan.Zero, newLength)
                            .Extro.SetStartAndEnd(newLength, newLength)
                            shouldUpdateMarkers = True
                        Else
                            .TotalLength = newLength
                            .MediaLength.End = .TotalLength
                            ' The length and hook editors were built with 0 to TotalLength as
                            ' their outer range, so their upper bounds follow the new length.
                            Me._MediaLengthTimingEditor.OverallMediaLength.End = .TotalLength
                            Me._HookTimingEditor.OverallMediaLength.End = .TotalLength
                            ' An extro sitting at the old end stays at the end: with an old length
                            ' of 3:00, an extro start of 2:59.95 is within 0.1 s, so a new length
                            ' of 3:05 moves the extro to 3:05. An extro that starts earlier is
                            ' left where it is.
                            If .Extro.Start >= oldLength - TimeSpan.FromSeconds(0.1) Then
                                .Extro.SetStartAndEnd(newLength, newLength)
                            End If
                        End If
                    End If
                    .CheckTimings()
                    Me.InhibitUpdatingMarkers = False
                    If shouldUpdateMarkers Then Me.UpdateMarkers()
            End Select
        End With
    End Sub

    ''' <summary>
    ''' Stores the position and classifies it into a playback section, checking extro first, then
    ''' loop, intro and finally pre-intro.
    ''' </summary>
    Private Sub UpdateAudioPosition(newPosition As TimeSpan, updateWaveDisplay As Boolean) Implements IJogable.UpdateAudioPosition
        Me.CurrentPosition = newPosition
        With Me._MediaItem
            ' An extro start of zero counts as having no extro. With intro 0:00 to 0:10 and an
            ' extro at 3:00, 3:10 is Extro, 1:00 is Loop and 0:05 is Intro.
            If .Extro.Start > TimeSpan.Zero And newPosition >= .Extro.Start Then
                Me.CurrentPositionSection = MediaPlayerState.CurrentSectionEnum.Extro
            ElseIf newPosition >= .Intro.End Then
                Me.CurrentPositionSection = MediaPlayerState.CurrentSectionEnum.Loop
            ElseIf newPosition >= .Intro.Start And newPosition <= .Intro.End Then
                Me.CurrentPositionSection = MediaPlayerState.CurrentSectionEnum.Intro
            Else
                ' Anything before the intro start is Pre.
                Me.CurrentPositionSection = MediaPlayerState.CurrentSectionEnum.Pre
            End If
        End With

        Try
            DispatchService.Invoke(
                Sub()
                End Sub)
        Catch ex As Exception
            'Invoke can be "lost" if trying to access the Dispatcher directly when shutting down, 
            'which causes a system exceptioon is end user doesn't close the app in a 'clean' manner 
        End Try
    End Sub

#End Region '(End) Misc. Methods

#Region "Wrap Panel Controls"

    Public Property ShowDescriptions As Boolean
        Get
            Return Me._ShowDescriptions
        End Get
        Set(value As Boolean)
            If Me._ShowDescriptions.Equals(value) Then Exit Property
            Me._ShowDescriptions = value
            Me.NotifyPropertyChanged("ShowDescriptions")
            ' Only these two options, descriptions and timings, are written back to the current
            ' user's preferences when a user is set.
            If Me._CurrentUser IsNot Nothing Then Me._CurrentUser.Preferences.SmoothEdit.ShowDescriptions = value
        End Set
    End Property

    Public Property ShowTimings As Boolean
        Get
            Return Me._ShowTimings
        End Get
        Set(value As Boolean)
            If Me._ShowTimings.Equals(value) Then Exit Property
            Me._ShowTimings = value
            Me.NotifyPropertyChanged("ShowTimings")
            If Me._CurrentUser IsNot Nothing Then Me._CurrentUser.Preferences.SmoothEdit.ShowTimings = value
        End Set
    End Property

    Public Property ShowTriggerItems As Boolean
        Get
            Return Me._ShowTriggerItems
        End Get
        Set(value As Boolean)
            If Me._ShowTriggerItems.Equals(value) Then Exit Property
            Me._ShowTriggerItems = value
            Me.NotifyPropertyChanged("ShowTriggerItems")
        End Set
    End Property

    Public Property ShowMediaLength As Boolean
        Get
            Return Me._ShowMediaLength
        End Get
        Set(value As Boolean)
            If Me._ShowMediaLength.Equals(value) Then Exit Property
            Me._ShowMediaLength = value
            Me.NotifyPropertyChanged("ShowMediaLength")
        End Set
    End Property

    Public Property ShowLoops As Boolean
        Get
            Return Me._ShowLoops
        End Get
        Set(value As Boolean)
            If Me._ShowLoops.Equals(value) Then Exit Property
            Me._ShowLoops = value
            Me.NotifyPropertyChanged("ShowLoops")
        End Set
    End Property

    Public Property ShowNowPlaying As Boolean
        Get
            Return Me._ShowNowPlaying
        End Get
        Set(value As Boolean)
            If Me._ShowNowPlaying.Equals(value) Then Exit Property
            Me._ShowNowPlaying = value
            Me.NotifyPropertyChanged("ShowNowPlaying")
        End Set
    End Property

    Public Property OpenEditorMode As EditMediaTypeEnum
        Get
            Return Me._OpenEditorMode
        End Get
        Set(ByVal value As EditMediaTypeEnum)
            ' Like the other setters here, an unchanged value returns early so no PropertyChanged
            ' is raised.
            If Me._OpenEditorMode.Equals(value) Then Exit Property
            Me._OpenEditorMode = value
            Me.NotifyPropertyChanged("OpenEditorMode")
        End Set
    End Property

    Public Property AllowEditInformation As Boolean
        Get
            Return Me._AllowEditInformation
        End Get
        Set(ByVal value As Boolean)
            If Me._AllowEditInformation.Equals(value) Then Exit Property
            Me._AllowEditInformation = value
            Me.NotifyPropertyChanged("AllowEditInformation")
        End Set
    End Property

#Region "Timing Editors"

    ''' <summary>
    ''' Builds one editor per timing section around the item's own timing objects, so edits in an
    ''' editor change the item directly. With no item, the editor properties are cleared.
    ''' </summary>
    Private Sub AttachTimingEditors()
        If Me._MediaItem Is Nothing Then
            Me.MediaLengthTimingEditor = Nothing
            Me.IntroTimingEditor = Nothing
            Me.HookTimingEditor = Nothing
            Me.LoopInfoTimingEditor = Nothing
            Me.ExtroTimingEditor = Nothing
        Else
            ' The media length and hook editors are bounded by 0 to TotalLength, clamped at zero.
            ' The intro and extro editors are instead bounded by the item's MediaLength range.
            Me.MediaLengthTimingEditor = New MediaTimingEditor(Me._MediaItem.MediaLength, _
                                                               MediaItemTimingPointsEnum.MediaLength, _
                                                               New MediaTiming(TimeSpan.Zero, Max(Me._MediaItem.TotalLength, TimeSpan.Zero)))
            Me.IntroTimingEditor = New MediaTimingEditor(Me._MediaItem.Intro, _
                                                         MediaItemTimingPointsEnum.Intro, _
                                                         Me._MediaItem.MediaLength)

            Me.HookTimingEditor = New MediaTimingEditor(Me._MediaItem.Hook, _
                                                        MediaItemTimingPointsEnum.Hook, _
                                                        New MediaTiming(TimeSpan.Zero, Max(Me._MediaItem.TotalLength, TimeSpan.Zero)))
            Me.ExtroTimingEditor = New MediaTimingEditor(Me._MediaItem.Extro, _
                                                       MediaItemTimingPointsEnum.Extro, _
                                                       Me._MediaItem.MediaLength)
        End If
    End Sub

#Region "Media Length Timing Editor"

    Private WithEvents _MediaLengthTimingEditor As MediaTimingEditor

    Public Property MediaLengthTimingEditor As MediaTimingEditor
        Get
            Return Me._MediaLengthTimingEditor
        End Get
        Private Set(ByVal value As MediaTimingEditor)
            ' Equals is checked before assigning; a different editor replaces the old one, and
            ' WithEvents moves the TimingChangedEvent handler to it.
            If Me._MediaLengthTimingEditor IsNot Nothing AndAlso Me._MediaLengthTimingEditor.Equals(value) Then Exit Property
            Me._MediaLengthTimingEditor = value
            Me.NotifyPropertyChanged("MediaLengthTimingEditor")
        End Set
    End Property

    Private Sub _MediaLengthTimingEditor_TimingChangedEvent(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs) Handles _MediaLengthTimingEditor.TimingChangedEvent
        ' Any change in the media length editor refreshes only the media length marker.
        Me.UpdateMarker(MediaItemTimingPointsEnum.MediaLength)
    End Sub
#End Region '(End) Media Length Timing Editor

#Region "Intro Timing Editor"

    Private WithEvents _IntroTimingEditor As MediaTimingEditor

    Private Sub _IntroTimingEditor_TimingChangedEvent(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs) Handles _IntroTimingEditor.TimingChangedEvent
        ' The property name is lowercased so "Middle" and "middle" both select the IntroSevenTeen
        ' marker, while any other intro property refreshes the main intro marker.
        Select Case e.PropertyName.ToLower
            Case "middle"
                Me.UpdateMarker(MediaItemTimingPointsEnum.IntroSevenTeen)
            Case Else
                Me.UpdateMarker(MediaItemTimingPointsEnum.Intro)
        End Select
    End Sub

    Public Property IntroTimingEditor As MediaTimingEditor
        Get
            Return Me._IntroTimingEditor
        End Get
        Private Set(ByVal value As MediaTimingEditor)
            ' Follows the same replace-and-notify pattern as the media length editor property.
            If Me._IntroTimingEditor IsNot Nothing AndAlso Me._IntroTimingEditor.Equals(value) Then Exit Property
            Me._IntroTimingEditor = value
            Me.NotifyPropertyChanged("IntroTimingEditor")
        End Set
    End Property
#End Region '(End) Intro Timing Editor

#End Region '(End) Timing Editors

#End Region '(End) Wrap Panel Controls
End Class 'SmoothEditWindow
