' Waveform mouse and highlight events drive the media player so the user can audition audio.
' Holding the right button while moving over the waveform scrubs: each move maps the pointer to a
' time, seeks there, records it and starts playback, and releasing the button pauses and returns
' to the last recorded time. Highlight changes seek to the time of the first highlighted sample. A
' changed external audio file clears the peak data and either closes the player or cues the new
' item. Waveform scanning runs on the thread pool with a flag raised for its duration.
Option Strict Off

Imports System.Drawing
Imports System.Windows
Imports System.Windows.Input
Imports Telerik
Imports Telerik.Windows.Controls.ChartView
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6.UI
Imports GaldeLio.Multimedia6
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadPlayoutCore6.UI
Imports GaldeLio.MyriadDatabaseCore6.UI.PeakFile
Imports GaldeLio.Common6
Imports GaldeLio.Common6.UI
Imports GaldeLio.MyriadMediaEditorCore6
Imports GaldeLio.MyriadMediaEditorCore6.UI.SmoothEdit
Imports GaldeLio.MyriadMediaEngineCore6.UI
Imports System.Threading.Tasks
Imports GaldeLio.Directory6

Partial Public Class SmoothEditWindow
    Inherits System.Windows.Window

    Private Async Sub WaveFormDisplay_CurrentViewMouseMove(sender As Object, e As MouseEventArgs) Handles _
        WaveformDisplayView.CurrentViewMouseMove
        ' Only plain moves with the right button held count; button events routed here are
        ' excluded, as is a player with no loaded media.
        If e.RightButton <> MouseButtonState.Pressed OrElse _Player?.State Is Nothing OrElse _Player.State.Status =
            MediaPlayerState.StatusEnum.Unknown OrElse TypeOf e Is MouseButtonEventArgs Then
            Exit Sub
        End If
        ' Opus files are not scrubbed; any exception while reading the location or extension is
        ' swallowed and scrubbing goes ahead.
        Try
            Dim file As String = _Player?.State?.MediaItem?.MediaLocation
            If file > "" AndAlso System.IO.Path.GetExtension(file).Equals(".opus", StringComparison.InvariantCultureIgnoreCase) Then
                Exit Sub
            End If
        Catch ex As Exception
        End Try
        Dim Position As System.Windows.Point = e.GetPosition(CType(sender, IInputElement))
        Dim ViewOffset = WaveformDisplayView.CurrentViewStart
        ' Pointer X is scaled across the visible span, e.g. view start 10 s, length 20 s, width
        ' 400, X 100 gives 10 + 100/400 × 20 = 15 s.
        Dim NewPosition As TimeSpan = ViewOffset + TimeSpan.FromSeconds(Position.X / WaveformDisplayView.ActualWidth * WaveformDisplayView.CurrentViewLength.TotalSeconds)
        ' Kept so the mouse-up handler can return to where scrubbing stopped.
        _RightMouseDownPosition = NewPosition ' & record this
        Await _Player.SeekActualPositionAsync(NewPosition, MediaPlayerState.PlayerEventArgs.ActionSourceEnum.Unknown)
        If _Player.State.IsPlaying Then Exit Sub
        Await _Player.PlayAsync(MediaPlayerState.PlayerEventArgs.ActionSourceEnum.User)
    End Sub

    Private Async Sub WaveFormDisplay_CurrentViewMouseUp(sender As Object, e As MouseButtonEventArgs) Handles _
        WaveformDisplayView.CurrentViewMouseUp
        ' Acts only after a right-button scrub that left the player running.
        If e.ChangedButton <> MouseButton.Right OrElse Not _Player.State.IsPlaying OrElse Not _RightMouseDownPosition.HasValue Then Exit Sub
        Await _Player.PauseAsync(MediaPlayerState.PlayerEventArgs.ActionSourceEnum.User)
        Await _Player.SeekActualPositionAsync(_RightMouseDownPosition.Value, MediaPlayerState.PlayerEventArgs.ActionSourceEnum.User)
    End Sub

    Private Async Sub _ViewModel_ExternalAudioFileChanged(sender As SmoothEdit.SmoothEditViewModel, newInfo As MediaItem) Handles _
        _ViewModel.ExternalAudioFileChanged
        ' Tests the window's own media item, not newInfo.
        If MediaItem.ContentType = MediaContentTypesEnum.Audio Then
            PeakFile = Nothing
            If String.IsNullOrWhiteSpace(MediaItem?.MediaLocation) Then
                ' Closing is skipped when nothing is loaded.
                If _Player.State.Status <> MediaPlayerState.StatusEnum.Unknown Then
                    Await _Player.CloseAsync(MediaPlayerState.PlayerEventArgs.ActionSourceEnum.Unknown)
                End If
            Else
                Await CueMediaItemIntoPlayerAsync(True, False)
            End If
        End If
    End Sub

    Private Async Sub WaveFormDisplay_HighlightChangedEvent(sender As WaveformDisplay, sampleRangeChangedEventArgs As WaveformDisplay.SampleRangeChangedEventArgs) Handles _
        WaveformDisplayView.HighlightChangedEvent
        ' Display updates run before the player checks, so they happen even with no media.
        WaveHighlightChanged()
        UpdateZoomButtons()
        If _Player.State.Status = MediaPlayerState.StatusEnum.Unknown Then Exit Sub
        ' While the peak file is being assigned, highlight changes do not move the player.
        If Me.WaveformDisplayView.PeakFile Is Nothing OrElse _SettingPeakFile Then Exit Sub
        Dim WaveformDisplayView As WaveformDisplay = Me.WaveformDisplayView 'WaveFormDisplay
        Dim totalSamples As Integer = WaveformDisplayView.PeakFile.CurrentHeader.AudioNumberSamples
        If totalSamples = 0 Then Exit Sub
        Dim mt = _Player.State.MediaItem.TotalLength
        ' Proportional mapping, e.g. sample 441000 of 2646000 in a 60 s item gives 10 s.
        Dim sec As Double = mt.TotalSeconds * (WaveformDisplayView.HighlightFirstSample / totalSamples)
        Await _Player.SeekActualPositionAsync(TimeSpan.FromSeconds(sec), MediaPlayerState.PlayerEventArgs.ActionSourceEnum.Unknown)
        WaveformDisplayView = Nothing
    End Sub

    Private Async Sub ExecuteOpenFullEdit()
        Await OpenFullEditorAsync(DetailsFlagsEnum.None)
    End Sub

    ''' <summary>
    ''' Forces a rescan in non-silent mode.
    ''' </summary>
    Private Async Sub ScanWaveform()
        Await ScanWaveformAsync(True, False)
    End Sub

    Private Async Function ScanWaveformAsync(forceScan As Boolean, _
        silentMode As Boolean) As Task
        _ScanningWaveform = True
        ' Awaiting an empty dispatcher operation lets queued UI work run after the flag is set and
        ' before scanning starts.
        Await Dispatcher.BeginInvoke(Sub()
                                     End Sub)
        ' The Boolean overload runs on the thread pool, keeping the UI thread free.
        Dim bOK As Boolean = Await Task.Run(Function()
                                                Return Me.ScanWaveform(forceScan, silentMode)
                                            End Function)
        _ScanningWaveform = False
        Await Dispatcher.InvokeAsync(Sub()
                                     End Sub)

    End Function

End Class
