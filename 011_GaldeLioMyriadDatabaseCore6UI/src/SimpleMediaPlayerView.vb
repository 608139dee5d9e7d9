Imports System.Windows
Imports System.Windows.Controls
Imports GaldeLio.Multimedia6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadMediaEngineCore6
Imports Prism.Commands

''' <summary>
''' A small preview player for editing windows: a waveform with play/pause and stop buttons over a
''' local player of its own, set up from the media engine's settings for its preview player. The
''' owner hands it the engine, then a media item or a media list to cue.
''' </summary>
Public Class SimpleMediaPlayerView
    Inherits UserControl

    Public Event TransportStatusChanged(sender As SimpleMediaPlayerView, newStatus As MediaDeviceBase.StatusBaseEnum)

    Private ReadOnly _WaveFormControl As New WaveformDisplay With {.ShowPlayed = True}
    Private WithEvents _Player As MediaPlayerBase
    Private WithEvents _PlayerState As MediaPlayerState
    Private _MediaItem As MediaItem

    Public Sub New()
        PlayPauseCommand = New DelegateCommand(AddressOf ExecutePlayPause, Function() _MediaItem IsNot Nothing)
        StopPlaybackCommand = New DelegateCommand(AddressOf ExecuteStopPlayback, Function() TransportStatus = MediaTransportStatusEnum.Playing)
        ScanMissingPeakFilesCommand = New DelegateCommand(AddressOf ExecuteScanMissingPeakFiles, Function() _MediaItem IsNot Nothing AndAlso Not _WaveFormControl.HasPeakFile)

        Dim buttons As New StackPanel With {.Orientation = Orientation.Horizontal}
        buttons.Children.Add(New Button With {.Content = ChrW(&H25B6) & ChrW(&H2016), .Command = PlayPauseCommand, .MinWidth = 32, .Margin = New Thickness(0, 0, 4, 0)})
        buttons.Children.Add(New Button With {.Content = ChrW(&H25A0), .Command = StopPlaybackCommand, .MinWidth = 32})
        DockPanel.SetDock(buttons, Dock.Left)
        Dim host As New DockPanel With {.LastChildFill = True}
        host.Children.Add(buttons)
        host.Children.Add(_WaveFormControl)
        Content = host
    End Sub

    Public Property MediaEngine As MediaEngine

    ''' <summary>When set, the waveform of a cued item is read from its peak file.</summary>
    Public Property PeakFilesEnabled As Boolean = True

    Public ReadOnly Property WaveFormControl As WaveformDisplay
        Get
            Return _WaveFormControl
        End Get
    End Property

    Public ReadOnly Property Player As MediaPlayerBase
        Get
            Return _Player
        End Get
    End Property

    Public ReadOnly Property TransportStatus As MediaTransportStatusEnum
        Get
            If _Player IsNot Nothing AndAlso _Player.State.IsPlaying Then Return MediaTransportStatusEnum.Playing
            Return MediaTransportStatusEnum.Stopped
        End Get
    End Property

    Public ReadOnly Property PlayPauseCommand As DelegateCommand
    Public ReadOnly Property StopPlaybackCommand As DelegateCommand
    Public ReadOnly Property ScanMissingPeakFilesCommand As DelegateCommand

    ''' <summary>
    ''' The player is made on first use, on the device of the engine's preview player (the first
    ''' player when the engine has no settings for it).
    ''' </summary>
    Private Function EnsurePlayer() As MediaPlayerBase
        If _Player IsNot Nothing OrElse MediaEngine Is Nothing Then Return _Player
        Dim settings = MediaEngine.Settings
        Dim playerSettings As PlayerSettings = Nothing
        If settings IsNot Nothing Then
            Dim previewNumber As Integer = settings.PlayerOrders.GetByItemType(PlayerOrderSettings.ItemTypesEnum.PreviewItem).FirstPlayer
            If Not settings.Players.TryGetValue(previewNumber, playerSettings) Then settings.Players.TryGetValue(1, playerSettings)
        End If
        Dim localPlayer As New MediaPlayerLocal With {.ResolveMediaLocationAsync = MediaEngine.ResolveMediaLocationAsync}
        localPlayer.SetReportErrors(False)
        localPlayer.InitialisePlayer(0, If(playerSettings, New PlayerSettings), MediaContentTypesEnum.AllMediaTypes, 100.0F, settings?.SmoothStream)
        localPlayer.InitialiseListPlayer(False)
        _Player = localPlayer
        _PlayerState = localPlayer.State
        Return _Player
    End Function

    ''' <summary>Cues the item (Nothing closes the player and clears the waveform).</summary>
    Public Async Function SetMediaItemAsync(item As MediaItem) As Task
        _MediaItem = item
        If item Is Nothing Then
            If _Player IsNot Nothing AndAlso _Player.State.Status <> MediaPlayerState.StatusEnum.Closed Then
                Await _Player.CloseAsync(MediaPlayerState.PlayerEventArgs.ActionSourceEnum.User)
            End If
            _WaveFormControl.PeakFile = Nothing
        Else
            Dim player = EnsurePlayer()
            If player IsNot Nothing Then Await player.CueItemAsync(item)
            LoadPeakFile(item)
        End If
        RaiseCommandsChanged()
    End Function

    ''' <summary>Cues the list; the waveform shows its first item.</summary>
    Public Async Function SetMediaListAsync(list As MediaList) As Task
        _MediaItem = If(list?.Items.Count > 0, list.Items(0).MediaItem, Nothing)
        Dim player = EnsurePlayer()
        If player IsNot Nothing AndAlso list IsNot Nothing Then Await player.CueListAsync(list)
        LoadPeakFile(_MediaItem)
        RaiseCommandsChanged()
    End Function

    Private Sub LoadPeakFile(item As MediaItem)
        _WaveFormControl.MediaItem = item
        Dim peak As PeakFile = Nothing
        If PeakFilesEnabled AndAlso Not String.IsNullOrEmpty(item?.MediaLocation) Then
            Dim candidate As New PeakFile
            If candidate.ReadAudioPeakFile(item.MediaLocation, False) = PeakFile.PeakFileErrorEnum.Ok Then peak = candidate
        End If
        _WaveFormControl.PeakFile = peak
    End Sub

    Private Async Sub ExecutePlayPause()
        Dim player = EnsurePlayer()
        If player Is Nothing Then Exit Sub
        If Not player.State.HasContent AndAlso _MediaItem IsNot Nothing Then Await player.CueItemAsync(_MediaItem)
        Await player.PlayPauseAsync(MediaPlayerState.PlayerEventArgs.ActionSourceEnum.User)
    End Sub

    Private Async Sub ExecuteStopPlayback()
        If _Player Is Nothing Then Exit Sub
        Await _Player.PauseAsync(MediaPlayerState.PlayerEventArgs.ActionSourceEnum.User)
        Await _Player.SeekActualPositionAsync(TimeSpan.Zero, MediaPlayerState.PlayerEventArgs.ActionSourceEnum.User)
    End Sub

    ''' <summary>Scans the item's audio into a new peak file, off the UI thread, then shows it.</summary>
    Private Async Sub ExecuteScanMissingPeakFiles()
        Dim item = _MediaItem
        If String.IsNullOrEmpty(item?.MediaLocation) Then Exit Sub
        Dim peak As New PeakFile
        Dim result = Await Task.Run(Function() peak.ScanAudioFile(item.MediaLocation, forceScan:=True))
        If result = PeakFile.PeakFileErrorEnum.Ok AndAlso item Is _MediaItem Then
            _WaveFormControl.MediaItem = item
            _WaveFormControl.PeakFile = peak
        End If
        RaiseCommandsChanged()
    End Sub

    Private Sub RaiseCommandsChanged()
        PlayPauseCommand.RaiseCanExecuteChanged()
        StopPlaybackCommand.RaiseCanExecuteChanged()
        ScanMissingPeakFilesCommand.RaiseCanExecuteChanged()
    End Sub

    Private Sub _Player_PositionChangedEvent(sender As MediaPlayerBase, senderState As MediaPlayerState) Handles _Player.PositionChangedEvent
        DispatchService.InvokeAsync(Sub() _WaveFormControl.PlayPositionTime = senderState.PlayedTimeActual)
    End Sub

    Private Sub _PlayerState_StatusChangeEvent(sender As MediaPlayerState, newStatus As MediaPlayerState.StatusEnum) Handles _PlayerState.StatusChangeEvent
        ' The player's status values are those of the device base.
        DispatchService.InvokeAsync(Sub()
                                        RaiseCommandsChanged()
                                        RaiseEvent TransportStatusChanged(Me, CType(CInt(newStatus), MediaDeviceBase.StatusBaseEnum))
                                    End Sub)
    End Sub

End Class
