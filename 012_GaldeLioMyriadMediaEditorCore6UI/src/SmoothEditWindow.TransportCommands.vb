' Transport and editing commands for the smooth-edit window: each exposed DelegateCommand is
' paired with a Can… function that checks the current media item, the open editor mode and either
' the embedded audio editor's status or the media player's state. In playout-item mode the ActiveX
' editor's status (play, cue, full edit, record) decides what is allowed; in other modes the media
' player's state decides. The external-editor flow closes the player and the embedded editor,
' starts one watched process, and when it exits reopens the item in the mode saved beforehand. A
' few click handlers pass the item's title, first artist or description to a quick lookup.
#Region " Imports "

Imports GaldeLio.Common6
Imports GaldeLio.Common6.UI
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.UI
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadPlayoutCore6.UI
Imports GaldeLio.MyriadAXWrappers
Imports GaldeLio.Multimedia6

Imports Telerik.Windows.Controls.Input
Imports GaldeLio.My.Resources

Imports Telerik.Windows.Controls

Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Controls.Primitives

Imports Prism.Commands
Imports System.Runtime.CompilerServices
Imports AxLanviVia
Imports GaldeLio.Common6.UI.Controls.Theming
Imports GaldeLio.MyriadMediaEditorCore6.UI.My.Resources

#End Region

Partial Public Class SmoothEditWindow
    Inherits Window
    Implements INotifyPropertyChanged
    Implements IJogable

#Region " Fields "

    'Commands
    Private WithEvents _ExternalEditorProcess As Process

#End Region

#Region " Properties "

#Region " Computed Properties "

    ''' <summary>
    ''' Returns False straight away for a missing action, an action already running through
    ''' _EditorDoingAction, or no media item. After that, the answer depends on the editor mode and,
    ''' in playout-item mode, on the embedded editor's status.
    ''' </summary>
    Private Function CanExecuteAudioEditorAction(ByVal action As SmoothEditAudioEditorActionEnum?) As Boolean

        'No point if no action
        If action Is Nothing Then
            Return False
        End If

        'Allow only one at a time
        If _EditorDoingAction = True Then
            Return False
        End If

        'Safety check
        If _MediaItem Is Nothing Then
            Return False
        End If

        Dim returnedValue As Boolean = False

        ' In playout-item mode, only the Play status enables anything. Under any other editor
        ' status no inner case runs, so returnedValue stays False and every action is disabled.
        Select Case _OpenEditorMode

            Case EditMediaTypeEnum.PlayoutMediaItem

                'With PSQAE mode, puts limitation on which action can happen at which editor mode!
                If _AxEditor.Status = PSQAudioEditorAx.PSQAudioEditorStatus.Play Then

                    Select Case CInt(action)

                        Case SmoothEditAudioEditorActionEnum.AudioCueToZero
                            Return _MediaItem.HasLength

                        Case SmoothEditAudioEditorActionEnum.AudioCueToEnd
                            ' Cueing to the end needs a known position length, so a position of
                            ' zero total samples disables it.
                            Return _AxEditor.Editor.Position.TotalSamples > 0

                        Case SmoothEditAudioEditorActionEnum.UndoAudioEditorAction
                            Return If(_AxEditor.Editor.UndoEnabled = True, True, False)

                        Case SmoothEditAudioEditorActionEnum.RedoAudioEditorAction
                            Return If(_AxEditor.Editor.RedoEnabled = True, True, False)

                        Case SmoothEditAudioEditorActionEnum.CreateCuePoints, SmoothEditAudioEditorActionEnum.FindNextPeak
                            Return True

                        Case SmoothEditAudioEditorActionEnum.SearchNextSilence, SmoothEditAudioEditorActionEnum.SearchNextCuePoint
                            Return True

                        Case SmoothEditAudioEditorActionEnum.SearchPrevSilence, SmoothEditAudioEditorActionEnum.SearchPrevCuePoint, SmoothEditAudioEditorActionEnum.FindPrevPeak
                            Return True

                        Case SmoothEditAudioEditorActionEnum.SetDataFromClipboard, SmoothEditAudioEditorActionEnum.InsertDataFromClipboard
                            ' Pasting from the clipboard needs a pad player that holds a media
                            ' list with some length. For example, a pad list whose TotalLength is
                            ' zero returns False.
                            If _PadMediaListPlayer Is Nothing OrElse _PadMediaListPlayer.MediaList Is Nothing Then Return False
                            If _PadMediaListPlayer.MediaList.TotalLength <= TimeSpan.Zero Then Return False
                            Return True

                        ' CreateCuePoints is already matched by the earlier case, so only the two
                        ' smart cue-point searches reach this branch.
                        Case SmoothEditAudioEditorActionEnum.CreateCuePoints, SmoothEditAudioEditorActionEnum.SearchPrevSmartCuePoint, SmoothEditAudioEditorActionEnum.SearchNextSmartCuePoint
                            Return True

                        ' Any action not listed above is enabled only while part of the audio is
                        ' selected.
                        Case Else
                            'Basic
                            returnedValue = _HasMediaSelection

                    End Select

                End If
            ' Outside playout-item mode, only four actions can be enabled: the two cue moves need
            ' a positive total length, and unselect and copy need a selection. Every other action
            ' falls through to the False in returnedValue.
            Case Else
                'Basic
                Select Case CInt(action)

                    Case SmoothEditAudioEditorActionEnum.AudioCueToEnd, SmoothEditAudioEditorActionEnum.AudioCueToZero
                        Return _MediaItem.TotalLength > TimeSpan.Zero

                    Case SmoothEditAudioEditorActionEnum.UnselectAudio, SmoothEditAudioEditorActionEnum.CopySelectionToClipboard
                        Return _HasMediaSelection

                End Select
        End Select

        Return returnedValue

    End Function

    ''' <summary>
    ''' Refuses selections longer than 1 h 15 min and tells the user why. The test is strictly
    ''' greater, so a selection of exactly 1:15:00 passes and 1:15:01 is rejected.
    ''' </summary>
    Private Function CheckFullEditorLimits() As Boolean

        If SelectedLength > New TimeSpan(1, 15, 0) Then
            MessageBox.Show(PlayoutStringResources.MaximumLengthAudioSelectionCanBeProcessedInOneGo1Hour15MinsText, GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Information)
            Return False
        Else
            Return True
        End If

    End Function

    ''' <summary>
    ''' Audio, video with audio, and playlists count as playable; any other content type, or no
    ''' item, does not.
    ''' </summary>
    Public ReadOnly Property IsPlayableContentType As Boolean
        Get
            If _MediaItem Is Nothing Then Return False

            Select Case _MediaItem.ContentType
                Case MediaContentTypesEnum.Audio, MediaContentTypesEnum.VideoAndAudio
                    Return True
                Case MediaContentTypesEnum.Playlist
                    Return True
                Case Else
                    Return False
            End Select
        End Get
    End Property

#End Region

    Public Property PlayMode As PSQAudioEditorAx.PlayModeEnum
        Get
            Return _PlayMode
        End Get
        Set(ByVal value As PSQAudioEditorAx.PlayModeEnum)
            ' Setting the same mode again does nothing. A real change made while playing first
            ' stops playback through StopPlaybackByUser, then stores the new mode and raises the
            ' change notification.
            If _PlayMode.Equals(value) = False Then
                If TransportStatus = SmoothEditTransportStatusEnum.Playing Then StopPlaybackByUser()

                _PlayMode = value
                NotifyPropertyChanged("PlayMode")
            End If
        End Set
    End Property

    Public Property TransportStatus As SmoothEditTransportStatusEnum
        Get
            Return _TransportStatus
        End Get
        Private Set(ByVal value As SmoothEditTransportStatusEnum)
            If _TransportStatus.Equals(value) = False Then
                _TransportStatus = value
                NotifyPropertyChanged("TransportStatus")
            End If
        End Set
    End Property

    '--------------------------------------------------------------------------------------
    '***** Commands

    'Play/Pause
    Public Property PlayPauseCommand As DelegateCommand
        Get
            Return _PlayPauseCommand
        End Get
        Set(ByVal value As DelegateCommand)
            _PlayPauseCommand = value
        End Set
    End Property

    ''' <summary>
    ''' Play/pause needs an item with length whose content is not known to be missing. In
    ''' playout-item mode it is also blocked while the embedded editor is recording.
    ''' </summary>
    Private Function CanPlayPause() As Boolean
        If _MediaItem Is Nothing Then Return False
        If _MediaItem.HasLength = False Then Return False
        If _MediaItem.ContentExists = ContentExistsEnum.DoesNotExist Then Return False

        If _OpenEditorMode = EditMediaTypeEnum.PlayoutMediaItem AndAlso
                _AxEditor.Status = PSQAudioEditorAx.PSQAudioEditorStatus.Record Then
            Return False

        Else
            Return True
        End If
    End Function

    'Play Hook
    Public Property PlayHookCommand As DelegateCommand
        Get
            Return _PlayHookCommand
        End Get
        Set(ByVal value As DelegateCommand)
            _PlayHookCommand = value
        End Set
    End Property

    ''' <summary>
    ''' IsSeekableAudio has already excluded a missing item, so Hook is read only when an item is
    ''' present. The hook section itself must have length.
    ''' </summary>
    Private Function CanPlayHook() As Boolean
        If Not IsSeekableAudio() Then Return False
        Return _MediaItem.Hook.HasLength
    End Function

    'Play Intro
    Public Property PlayIntroCommand As DelegateCommand
        Get
            Return _PlayIntroCommand
        End Get
        Set(ByVal value As DelegateCommand)
            _PlayIntroCommand = value
        End Set
    End Property

    ''' <summary>
    ''' Uses the same guard as CanPlayHook, applied to the intro section.
    ''' </summary>
    Private Function CanPlayIntro() As Boolean
        If Not IsSeekableAudio() Then Return False
        Return _MediaItem.Intro.HasLength
    End Function

    'Play Ending
    Public Property PlayEndingCommand As DelegateCommand
        Get
            Return _PlayEndingCommand
        End Get
        Set(ByVal value As DelegateCommand)
            _PlayEndingCommand = value
        End Set
    End Property

    'Seek Start
    Public Property SeekStartCommand As DelegateCommand
        Get
            Return _SeekStartCommand
        End Get
        Set(ByVal value As DelegateCommand)
            _SeekStartCommand = value
        End Set
    End Property

    'Seek End
    Public Property SeekEndCommand As DelegateCommand
        Get
            Return _SeekEndCommand
        End Get
        Set(ByVal value As DelegateCommand)
            _SeekEndCommand = value
        End Set
    End Property

    'StopPlayback
    Public Property StopPlaybackCommand As DelegateCommand
        Get
            Return _StopPlaybackCommand
        End Get
        Set(ByVal value As DelegateCommand)
            _StopPlaybackCommand = value
        End Set
    End Property

    ''' <summary>
    ''' In playout-item mode, stop is enabled in cue or full-edit status when the item has length,
    ''' and always while recording. In the other modes, the player must be playing or paused and the
    ''' item must have length.
    ''' </summary>
    Private Function CanStopPlayback() As Boolean
        If _MediaItem Is Nothing Then Return False

        If _OpenEditorMode = EditMediaTypeEnum.PlayoutMediaItem Then
            With _AxEditor.Editor
                Select Case _AxEditor.Status
                    Case PSQAudioEditorAx.PSQAudioEditorStatus.PSQAE_MODE_CUE, PSQAudioEditorAx.PSQAudioEditorStatus.PSQAE_MODE_FULLEDIT
                        If _MediaItem.HasLength = False Then Return False

                        Return True

                    Case PSQAudioEditorAx.PSQAudioEditorStatus.Record
                        Return True
                    Case Else
                        Return False
                End Select
            End With

        Else
            ' For example, a paused player with a zero-length item returns False. A stopped player
            ' returns False whatever the item holds.
            Select Case _Player.State.Status
                Case MediaPlayerState.StatusEnum.Play, MediaPlayerState.StatusEnum.Pause
                    If Not _MediaItem.HasLength Then Return False

                Case Else
                    Return False
            End Select

        End If

        Return True

    End Function

    Public Property PlayBySpaceBarCommand As DelegateCommand
        Get
            Return _PlayBySpaceBarCommand
        End Get
        Set(value As DelegateCommand)
            _PlayBySpaceBarCommand = Value
        End Set
    End Property

    ''' <summary>
    ''' The null-conditional chain gives Nothing when the user, preferences or smooth-edit settings
    ''' are missing. VB treats Nothing as False in this If, so the space bar then falls back to
    ''' play/stop.
    ''' </summary>
    Private Sub PlayBySpaceBar()

        If CurrentUser?.Preferences?.SmoothEdit?.SpaceBarTogglesPlayPause Then
            PlayPauseCommand.Execute()
        Else
            PlayStopCommand.Execute()
        End If
    End Sub

    'Play/Stop
    Public Property PlayStopCommand As DelegateCommand
        Get
            Return _PlayStopCommand
        End Get
        Set(ByVal value As DelegateCommand)
            _PlayStopCommand = value
        End Set
    End Property

    ' Seek Forward
    Public Property SeekForwardCommand As DelegateCommand
        Get
            Return _SeekForwardCommand
        End Get
        Set(ByVal value As DelegateCommand)
            _SeekForwardCommand = value
        End Set
    End Property

    ''' <summary>
    ''' Unlike IsPlayableContentType, this excludes playlists, because seeking and section playback
    ''' need one continuous audio item. It also excludes items with no length, content known to be
    ''' missing, and recording in playout-item mode.
    ''' </summary>
    Private Function IsSeekableAudio() As Boolean
        If _MediaItem Is Nothing Then Return False
        If _MediaItem.HasLength = False Then Return False
        If _MediaItem.ContentExists = ContentExistsEnum.DoesNotExist Then Return False

        Select Case _MediaItem.ContentType
            Case MediaContentTypesEnum.Playlist
                Return False
        End Select

        'Not for PSQAE RECORD
        If _OpenEditorMode = EditMediaTypeEnum.PlayoutMediaItem AndAlso
            _AxEditor.Status = PSQAudioEditorAx.PSQAudioEditorStatus.Record Then
            Return False

        End If

        Return True
    End Function

    'Seek Backward
    Public Property SeekBackwardCommand As DelegateCommand
        Get
            Return _SeekBackwardCommand
        End Get
        Set(ByVal value As DelegateCommand)
            _SeekBackwardCommand = value
        End Set
    End Property

    Public Property RecordActionCommand As DelegateCommand
        Get
            Return _RecordActionCommand
        End Get
        Set(ByVal value As DelegateCommand)
            _RecordActionCommand = value
        End Set
    End Property

    ''' <summary>
    ''' Nothing can be recorded while the window is loading. In playout-item mode, cue and full-edit
    ''' statuses block recording, the Record status keeps the command enabled, and any other status
    ''' follows the rule used in the other modes.
    ''' </summary>
    Private Function CanRecord() As Boolean
        If _MediaItem Is Nothing Then Return False
        If _IsLoading Then Return False

        Select Case OpenEditorMode
            Case EditMediaTypeEnum.PlayoutMediaItem
                Select Case _AxEditor.Status
                    Case PSQAudioEditorAx.PSQAudioEditorStatus.PSQAE_MODE_CUE, PSQAudioEditorAx.PSQAudioEditorStatus.PSQAE_MODE_FULLEDIT
                        Return False
                    Case PSQAudioEditorAx.PSQAudioEditorStatus.Record
                        Return True
                    Case Else
                        ' Recording needs an item with a positive MediaId, so an item with id 0
                        ' cannot be recorded into.
                        Return _MediaItem.MediaId > 0
                End Select

            Case Else
                Return _MediaItem.MediaId > 0

        End Select
    End Function

    'Find Extro
    Public Property FindExtroCommand As DelegateCommand
        Get
            Return _FindExtroCommand
        End Get
        Set(ByVal value As DelegateCommand)
            _FindExtroCommand = value
        End Set
    End Property
    ''' <summary>
    ''' Finding the extro needs an item with length whose content is audio or video with audio.
    ''' Unlike the play checks, this does not test whether the content exists.
    ''' </summary>
    Private Function CanFindExtro() As Boolean
        If _MediaItem Is Nothing OrElse _MediaItem.HasLength = False Then Return False
        If _MediaItem.ContentType <> MediaContentTypesEnum.Audio AndAlso _MediaItem.ContentType <> MediaContentTypesEnum.VideoAndAudio Then Return False
        Return True
    End Function

    'ExternalAudioEditor
    Public Property ExternalEditorActive As Boolean
        Get
            Return _ExternalEditorActive
        End Get
        Set(ByVal value As Boolean)
            ' Notifies only on a real change. CanExecuteExternalEditor reads this flag to refuse a
            ' second launch.
            If _ExternalEditorActive.Equals(value) = False Then
                _ExternalEditorActive = value

                NotifyPropertyChanged("ExternalEditorActive")
            End If
        End Set
    End Property

    Public Property ExternalEditorCommand As DelegateCommand
        Get
            Return _ExternalEditorCommand
        End Get
        Set(ByVal value As DelegateCommand)
            _ExternalEditorCommand = value
        End Set
    End Property
    ''' <summary>
    ''' The external editor runs when the playout settings enable it and name its program, and the
    ''' item has a file; one at a time, as the window watches one editor process.
    ''' </summary>
    Private Function CanExecuteExternalEditor() As Boolean
        If ExternalEditorActive Then Return False
        ' Both the enable switch and a program file name in the playout audio-editor settings are
        ' required before the item's location is even checked.
        If Not _PlayoutSettings.AudioEditor.IsEnabled OrElse Not _PlayoutSettings.AudioEditor.EditorFilename > "" Then Return False
        Return _MediaItem IsNot Nothing AndAlso _MediaItem.MediaLocation > ""
    End Function
    ''' <summary>
    ''' Opens the item's audio file in the external editor, at the priority the settings give it.
    ''' The player and the editor let go of the file first; when the editor closes, the audio is
    ''' read again in the mode the window had.
    ''' </summary>
    Private Async Sub ExecuteExternalEditor()
        ' The current mode is saved here because closing the player and the editor below changes
        ' what is open. ReadAudioAfterExternalEdit later reopens the item in this saved mode.
        _WasOpenBeforeExternalEdit = OpenEditorMode
        If _Player IsNot Nothing AndAlso _Player.State.Status <> MediaPlayerState.StatusEnum.ValueNone Then
            Await _Player.CloseAsync(MediaPlayerState.PlayerEventArgs.ActionSourceEnum.FromEditor)
        End If
        _AxEditor.Editor.Close()

        ' The process is watched before it starts, so an editor that closes at once is still seen.
        ExternalEditorActive = True
        ' The location is wrapped in quotes so that a path containing spaces reaches the editor as
        ' a single argument. EnableRaisingEvents is needed for the Exited handler below to fire.
        _ExternalEditorProcess = New Process With {.StartInfo = New ProcessStartInfo(_PlayoutSettings.AudioEditor.EditorFilename, """" & _MediaItem.MediaLocation & """"),
                                                   .EnableRaisingEvents = True}
        Try
            _ExternalEditorProcess.Start()
        Catch ex As Exception
            ' If the launch fails, the field and flag are reset and the command is re-evaluated,
            ' so the user can try again. The error is then reported and the method ends before any
            ' progress bar is shown.
            _ExternalEditorProcess = Nothing
            ExternalEditorActive = False
            ExternalEditorCommand.RaiseCanExecuteChanged()
            ReportError("starting the external editor", ex, False, False)
            Exit Sub
        End Try
        ' The priority codes are Windows' own; an editor that has already closed takes none.
        Try : _ExternalEditorProcess.PriorityClass = CType(_PlayoutSettings.AudioEditor.PriorityClass, ProcessPriorityClass) : Catch ex As Exception : End Try
        ' The progress bar stays up for the whole edit, until ReadAudioAfterExternalEdit hides it.
        DisplayProgressBar(PlayoutStringResources.ExternalEditorRunningText)
        ExternalEditorCommand.RaiseCanExecuteChanged()
    End Sub

    ''' <summary>
    ''' BeginInvoke queues the reload on the window's dispatcher without making the exiting
    ''' process's thread wait for it.
    ''' </summary>
    Private Sub _ExternalEditorProcess_Exited(sender As Object, e As EventArgs) Handles _ExternalEditorProcess.Exited
        ' Raised on a worker thread.
        Dispatcher.BeginInvoke(New Action(AddressOf ReadAudioAfterExternalEdit))
    End Sub

    ''' <summary>
    ''' The external editor has closed: the item is opened again in the mode it had, so its audio,
    ''' length and waveform are read from the edited file.
    ''' </summary>
    Private Async Sub ReadAudioAfterExternalEdit()
        ' The finished process is disposed and cleared, and the active flag is reset, before
        ' anything else runs. This re-enables the external editor command when it is re-evaluated.
        _ExternalEditorProcess?.Dispose()
        _ExternalEditorProcess = Nothing
        ExternalEditorActive = False
        HideProgressBar()
        ExternalEditorCommand.RaiseCanExecuteChanged()
        ' When peak files are enabled, the waveform is scanned again before reopening, so the
        ' display matches the edited file rather than the old peaks.
        If _MyriadDatabase.DatabaseSettings.Media.PeakFilesEnabled Then
            Await ScanWaveformAsync(True, True)
        End If
        ' Reopens the same MediaId, within the same id list, in the mode saved by
        ' ExecuteExternalEditor.
        Await OpenMediaAsync(_MediaItem.MediaId, MediaItemIdsList, _WasOpenBeforeExternalEdit, False)
    End Sub

    Private Sub InternetSearchTitleButton_Click(ByVal sender As Object, ByVal e As RoutedEventArgs) Handles InternetSearchTitleButton.Click
        ' The lookup runs only when the item has a non-empty title.
        If _MediaItem IsNot Nothing AndAlso _MediaItem.ItemTitle > "" Then
            DbCoreUiMethods.QuickTitleLookup(_MyriadDatabase, _MediaItem.ItemTitle)
        End If
    End Sub

    Private Sub InternetSearchArtistButton_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles InternetSearchArtistButton.Click
        ' Passes FirstArtist as it stands, without the emptiness check the title and description
        ' handlers make.
        DbCoreUiMethods.QuickTitleLookup(_MyriadDatabase, FirstArtist)
    End Sub

    Private Sub InternetSearchDescriptionButton_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles InternetSearchDescriptionButton.Click

        ' A blank or whitespace-only description is not looked up.
        If _MediaItem Is Nothing OrElse String.IsNullOrWhiteSpace(_MediaItem.ItemDescription) Then Exit Sub

        DbCoreUiMethods.QuickTitleLookup(_MyriadDatabase, _MediaItem.ItemDescription)
    End Sub

    Public Property CopyTitleToDisplayAsCommand As DelegateCommand
        Get
            Return _CopyTitleToDisplayAsCommand
        End Get
        Set(value As DelegateCommand)
            _CopyTitleToDisplayAsCommand = value
        End Set
    End Property

    ''' <summary>
    ''' Overwrites DisplayAs with the current title. With no item loaded, it does nothing.
    ''' </summary>
    Private Sub CopyTitleToDisplayAs()

        'DisplayAs
        If _MediaItem IsNot Nothing Then _MediaItem.DisplayAs = _MediaItem.ItemTitle

    End Sub

#End Region

End Class
