' Handles seeking and stopping for the edit window along two paths. In audio editor mode, times
' are turned into sample positions for the ActiveX editor, and focus goes back to it afterwards.
' In every other mode, commands go to the media player, and seeks happen only while the player is
' not stopped. SeekToPositionAsync holds a semaphore so that only one seek runs at a time.
' Stopping then either closes the player or returns the play head to the selection start,
' depending on the content type.
Imports GaldeLio.Common6
Imports GaldeLio.Common6.MyMath
Imports GaldeLio.MyriadAXWrappers
Imports GaldeLio.MyriadAXWrappers.PSQAudioEditorAx
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadPlayoutCore6
Imports GaldeLio.MyriadPlayoutCore6.MediaItem
Imports GaldeLio.MyriadPlayoutCore6.UI
Imports LanviVia
Imports System.Drawing.Imaging
Imports System.Windows
Imports System.Windows.Input
Imports System.Windows.Forms.Integration
Imports System.Windows.Threading

Partial Public Class SmoothEditWindow
    Inherits Window

    ''' <summary>
    ''' Seeks to a time and collapses the selection to a zero-length mark at that point. A call that
    ''' arrives while another seek is still running is dropped, not queued.
    ''' </summary>
    Private Async Function SeekToPositionAsync(position As TimeSpan) As Task
        If _MediaItem Is Nothing Then
            Return
        End If

        ' A zero timeout means a busy semaphore returns False at once and the request is
        ' abandoned. Because of this, rapid repeated seeks cannot pile up.
        If Not Await _SeekInProgressSemaphore.WaitAsync(TimeSpan.Zero) Then
            Return
        End If

        Try
            ' Clamps the time to the media bounds. For example, -2s becomes zero, and 90s on a 60s
            ' item becomes 60s.
            position = position.ToRange(TimeSpan.Zero, _MediaItem.TotalLength)

            ' The selection is set before either branch runs, so it moves even when a stopped
            ' player is not sought.
            SetSelection(position, TimeSpan.Zero)

            If _OpenEditorMode = EditMediaTypeEnum.AudioEditor Then
                _AxEditor.Editor.Position.CurrentPosition = _AxEditor.GetSamplesFromTime(position)

                UpdateButtons()
                DispatchService.InvokeAsync(Sub() AxEditor.Focus())
            Else
                ' A stopped player is left where it is, and only the selection reflects the new
                ' position.
                If _Player.State.Status <> MediaPlayerState.StatusEnum.Stopped Then
                    Await _Player.SeekActualPositionAsync(position, MediaPlayerState.PlayerEventArgs.ActionSourceEnum.Unknown)
                End If
            End If
        Catch ex As Exception
        Finally
            ' The release sits in Finally so a failed seek still frees the semaphore for the next
            ' one. It is reached only after a successful acquire, so the count stays balanced.
            _SeekInProgressSemaphore.Release()
        End Try
    End Function

    ''' <summary>
    ''' Moves to the start of the media's MediaLength. In player mode the selection follows only
    ''' when the player is not stopped.
    ''' </summary>
    Private Async Sub SeekStartAsync()
        If _OpenEditorMode = EditMediaTypeEnum.AudioEditor Then

            With _AxEditor.Editor.Position
                .CurrentPosition = _AxEditor.GetSamplesFromTime(_MediaItem.MediaLength.Start)

                ' When the new position lies before the visible range, the view scrolls back so
                ' the play head stays on screen.
                If .StartView > .CurrentPosition Then
                    .StartView = .CurrentPosition
                End If
            End With

            UpdateButtons()
            DispatchService.InvokeAsync(Sub() AxEditor.Focus())
        Else

            If _Player.State.Status <> MediaPlayerState.StatusEnum.Stopped Then
                Await _Player.SeekActualPositionAsync(_MediaItem.MediaLength.Start, MediaPlayerState.PlayerEventArgs.ActionSourceEnum.Unknown)
                SetSelection(_MediaItem.MediaLength.Start, TimeSpan.Zero)
            End If

        End If
    End Sub

    ''' <summary>
    ''' Same as SeekStartAsync but for the end, and in the editor it also clears any selection.
    ''' </summary>
    Private Async Sub SeekEndAsync()
        If _OpenEditorMode = EditMediaTypeEnum.AudioEditor Then

            With _AxEditor.Editor.Position
                .CurrentPosition = _AxEditor.GetSamplesFromTime(_MediaItem.MediaLength.End)
                .Selected = False

                If .StartView > .CurrentPosition Then
                    .StartView = .CurrentPosition
                End If
            End With

            UpdateButtons()
            ' Unlike the seek-to-start path, focus is restored synchronously here.
            DispatchService.Invoke(Sub() AxEditor.Focus())
        Else

            If _Player.State.Status <> MediaPlayerState.StatusEnum.Stopped Then
                Await _Player.SeekActualPositionAsync(_MediaItem.MediaLength.End, MediaPlayerState.PlayerEventArgs.ActionSourceEnum.Unknown)
                SetSelection(_MediaItem.MediaLength.End, TimeSpan.Zero)
            End If

        End If
    End Sub

    ''' <summary>
    ''' A fire-and-forget wrapper so user actions can trigger the awaitable stop.
    ''' </summary>
    Private Async Sub StopPlaybackByUser()

        Await StopPlaybackAsync()
    End Sub


    Private Async Function StopPlaybackAsync() As Task
        If _OpenEditorMode = EditMediaTypeEnum.AudioEditor Then

            ' The status is read before Stop, because Stop changes it and the check below needs
            ' the earlier state.
            Dim PreviousStatus = _AxEditor.Status

            _AxEditor.Stop()

            TransportStatus = SmoothEditTransportStatusEnum.Stopped
            If PreviousStatus = PSQAudioEditorStatus.Playing Then
                CheckAndUpdateTimes(IsPlaying:=True) 'Immediate status change and readback into fields - Playing will change but if we don't start paused waveform stop because the times haven't been checked
            End If
            UpdateButtons()
            DispatchService.Invoke(Sub() AxEditor.Focus())
        Else

            ' Nothing needs to be done when the player is already stopped.
            If _Player.State.Status = MediaPlayerState.StatusEnum.Stopped Then
                Return
            End If

            ' Pauses first, so that the seek or close below acts on a player that is not moving.
            Await _Player.PauseAsync(MediaPlayerState.PlayerEventArgs.ActionSourceEnum.Unknown)

            'Once we've stopped playback put the play head at current selection start time
            Select Case _MediaItem.ContentType
                Case MediaContentTypesEnum.Audio_Vbr
                    Await _Player.CloseAsync(MediaPlayerState.PlayerEventArgs.ActionSourceEnum.Unknown) 'Close BASS on Stop to free up devices
                Case Else
                    Await _Player.SeekActualPositionAsync(SelectedStartTime, MediaPlayerState.PlayerEventArgs.ActionSourceEnum.Unknown)
            End Select

        End If
    End Function
    ''' <summary>
    ''' Stopped or Paused starts playback through PlayPauseToggleAsync without awaiting it. Playing
    ''' stops it, and any other state is ignored.
    ''' </summary>
    Private Async Sub PlayStopToggle()

        Select Case _TransportStatus

            Case SmoothEditTransportStatusEnum.Paused, SmoothEditTransportStatusEnum.Stopped
                PlayPauseToggleAsync()

            Case SmoothEditTransportStatusEnum.Playing
                Await StopPlaybackAsync()

            Case Else
                Exit Sub

        End Select
    End Sub
    ''' <summary>
    ''' The default step is 1s, Shift gives 5s and Ctrl gives 0.25s. Ctrl is checked second, so
    ''' holding Shift and Ctrl together yields 0.25s.
    ''' </summary>
    Public Async Sub SeekForward()
        Dim Delta = TimeSpan.FromSeconds(1)
        If (Keyboard.IsKeyDown(Key.LeftShift) Or Keyboard.IsKeyDown(Key.RightShift)) Then
            Delta = TimeSpan.FromSeconds(5)
        End If
        If (Keyboard.IsKeyDown(Key.LeftCtrl) Or Keyboard.IsKeyDown(Key.RightCtrl)) Then
            Delta = TimeSpan.FromSeconds(0.25)
        End If

        Await SeekForwardAsync(Delta)
    End Sub

End Class
