' Moves and stops playback in the edit window, working in one of two modes. In Recording mode it
' sets the audio editor control's position in samples and then refreshes the window. In the other
' mode it goes through the media player's async seek, pause and close calls. SeekToPositionAsync
' uses a semaphore so only one seek runs at a time, while the start and end seeks jump to the
' media item's MediaLength bounds. PlayStopToggle and SeekForward turn the transport state and the
' held modifier keys into calls on these methods.
#Region " Imports "

Imports GaldeLio
Imports GaldeLio.Common6
Imports GaldeLio.Directory6
Imports GaldeLio.MyriadAXWrappers
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadPlayoutCore6.UI

Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Input

Imports System.Windows.Media.Animation
Imports System.Windows.Threading

#End Region

Partial Public Class SmoothEditWindow
    Inherits Window
    Implements INotifyPropertyChanged, IJogable


#Region " Methods - Main Workers "


    ''' <summary>
    ''' Seeks to the specified position in the current media, possibly while playing.
    ''' </summary>
    ''' <param name="position">The desired position.</param>
    Private Async Function SeekToPositionAsync(position As TimeSpan) As Task
        ' Returns before the semaphore is taken, so the Finally block below never releases a
        ' semaphore that was never acquired.
        If _MediaItem Is Nothing Then
            Exit Function
        End If
        ' With a zero timeout, a request that arrives while another seek holds the semaphore is
        ' dropped, not queued, so rapid repeated seeks collapse into the one already running.
        If Not Await _SeekInProgressSemaphore.WaitAsync(TimeSpan.Zero) Then
            Exit Function
        End If
        Try
            ' The position is passed through ToRange with the bounds zero and the item's
            ' TotalLength before either mode uses it.
            position = position.ToRange(TimeSpan.Zero, _MediaItem.TotalLength)

            ' The selection shrinks to zero length at the target before the seek is issued, in
            ' both modes.
            SetSelection(position, TimeSpan.Zero)
            If (_OpenEditorMode = EditMediaTypeEnum.Recording) Then
                ' The editor control works in samples, so the time is converted with
                ' GetSamplesFromTime.
                _AxEditor.Editor.Position.CurrentPosition = _AxEditor.GetSamplesFromTime(position)
                UpdateButtons()

                ' The refresh is queued on the dispatcher and not awaited, so this method can
                ' return first.
                DispatchService.InvokeAsync(Sub()
                                                Refresh(Me)
                                            End Sub)
            Else
                If _Player.State.Status = MediaPlayerState.StatusEnum.Empty Then
                    ' This exit is inside the Try, so the Finally block still runs and the
                    ' semaphore is still released.
                    Exit Function
                End If

                Await _Player.SeekActualPositionAsync(position, MediaPlayerState.PlayerEventArgs.ActionSourceEnum.Unknown)
            End If
        Catch ex As Exception

        Finally
            ' Pairs with the successful WaitAsync above and runs on every path after it.
            _SeekInProgressSemaphore.Release()
        End Try
    End Function

    ''' <summary>
    ''' Seeks playback position to the start of the selected range or beginning of the media on completion of a Seek operation.
    ''' </summary>
    Private Async Sub SeekStartAsync()

        If _OpenEditorMode = EditMediaTypeEnum.Recording Then

            With _AxEditor.Editor.Position
                'Set Mark Time At X Position
                .CurrentPosition = _AxEditor.GetSamplesFromTime(Me._MediaItem.MediaLength.Start)
                ' If the editor's view begins after the new cursor, the view is moved back so the
                ' cursor stays visible.
                If .StartView > .CurrentPosition Then
                    .StartView = .CurrentPosition
                End If
            End With

            UpdateButtons()

            DispatchService.InvokeAsync(Sub()
                                            Refresh(Me)
                                        End Sub)

            Exit Sub

        Else

            If _Player.State.Status = MediaPlayerState.StatusEnum.Empty Then
                Exit Sub
            End If

            ' Here the player seeks first and the selection is set afterwards, the reverse of the
            ' order in SeekToPositionAsync.
            Await _Player.SeekActualPositionAsync(Me._MediaItem.MediaLength.Start, MediaPlayerState.PlayerEventArgs.ActionSourceEnum.Unknown)
            Me.SetSelection(Me._MediaItem.MediaLength.Start, TimeSpan.Zero)

        End If

    End Sub

    ''' <summary>
    ''' Seeks playback position to the end of the selected range or last sample of the media on completion of a Seek operation.
    ''' </summary>
    Private Async Sub SeekEndAsync()

        If _OpenEditorMode = EditMediaTypeEnum.Recording Then

            With _AxEditor.Editor.Position
                ' The end of MediaLength is converted to samples in the same way the start is in
                ' SeekStartAsync.
                .CurrentPosition = _AxEditor.GetSamplesFromTime(Me._MediaItem.MediaLength.End)

                'Make sure that last Audio sample is showing in the Editor by adjusting StartView If necessary.
                .Selected = False
                If .StartView > .CurrentPosition Then
                    .StartView = .CurrentPosition
                End If
            End With

            UpdateButtons()

            ' This path uses Invoke rather than the InvokeAsync used by the other seek paths.
            DispatchService.Invoke(Sub()
                                       Refresh(Me)
                                   End Sub)

            Exit Sub
        Else
            If _Player.State.Status = MediaPlayerState.StatusEnum.Empty Then
                Exit Sub
            End If

            Await _Player.SeekActualPositionAsync(Me._MediaItem.MediaLength.End, MediaPlayerState.PlayerEventArgs.ActionSourceEnum.Unknown)
            SetSelection(Me._MediaItem.MediaLength.End, TimeSpan.Zero)
        End If

    End Sub

    ''' <summary>
    ''' An Async Sub wrapper, so that user actions can start a stop without awaiting it.
    ''' </summary>
    Private Async Sub StopPlaybackByUser()

        Await Me.StopPlaybackAsync()

    End Sub

    Private Async Function StopPlaybackAsync() As Task

        If _OpenEditorMode = EditMediaTypeEnum.Recording Then
            ' The status is read before Stop so that the check below sees the state the editor was
            ' in when it was stopped.
            Dim eStatus = Me._AxEditor.Status

            Me._AxEditor.Stop()
            Me.TransportStatus = SmoothEditTransportStatusEnum.Stopped

            ' The times are updated only when the editor was playing, not when it was idle or in
            ' some other status.
            If eStatus = PSQAudioEditorAx.PSQAudioEditorStatus.PSQAudioEditorStatusPlay Then
                CheckAndUpdateTimes(True)
            End If

            UpdateButtons()

            DispatchService.Invoke(Sub()
                                       Refresh(Me)
                                   End Sub)
        Else
            If _Player.State.Status = MediaPlayerState.StatusEnum.Empty Then
                Exit Function
            End If

            Await _Player.PauseAsync(MediaPlayerState.PlayerEventArgs.ActionSourceEnum.Unknown)

            ' After the pause, an Ingest item is closed, while any other content type is seeked
            ' back to SelectedStartTime.
            Select Case Me._MediaItem.ContentType

                Case MediaContentTypesEnum.Ingest

                    ' Close Item
                    Await _Player.CloseAsync(MediaPlayerState.PlayerEventArgs.ActionSourceEnum.Unknown)

                Case Else
                    ' Go Back To SelectionStart or the Beginning of the MediaItem?
                    Await _Player.SeekActualPositionAsync(SelectedStartTime, MediaPlayerState.PlayerEventArgs.ActionSourceEnum.Unknown)

            End Select
        End If

    End Function

    Private Async Sub PlayStopToggle()
        ' Playing and Stopped both go to the play/pause toggle, Paused stops playback, and
        ' Recording is ignored.
        Select Case Me._TransportStatus

            Case SmoothEditTransportStatusEnum.Playing
                ' This call is not awaited, so PlayStopToggle finishes without waiting for the
                ' toggle.
                Me.PlayPauseToggleAsync()

            Case SmoothEditTransportStatusEnum.Recording
                ' Do Nothing

            Case SmoothEditTransportStatusEnum.Stopped
                ' Play/Pause
                Me.PlayPauseToggleAsync()

            Case SmoothEditTransportStatusEnum.Paused
                ' Play/ Stop
                Await Me.StopPlaybackAsync()

        End Select
    End Sub

    ' Seek
    Public Async Sub SeekForward()
        ' The step is 1 second by default, 5 seconds with Shift held and 0.25 seconds with Ctrl
        ' held. Ctrl is checked last, so holding Shift and Ctrl together gives 0.25 seconds.
        Dim duration As TimeSpan

        duration = TimeSpan.FromSeconds(1)

        If Keyboard.IsKeyDown(Key.LeftShift) Or Keyboard.IsKeyDown(Key.RightShift) Then
            duration = TimeSpan.FromSeconds(5)
        End If

        If Keyboard.IsKeyDown(Key.LeftCtrl) Or Keyboard.IsKeyDown(Key.RightCtrl) Then
            duration = TimeSpan.FromSeconds(0.25)
        End If

        Await Me.SeekForwardAsync(duration)

    End Sub

#End Region

End Class
