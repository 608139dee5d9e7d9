' Part of the smooth edit window that links the timing editors, the waveform display and jog input
' to the player. Nudges from a timing editor move matching intro points and, during playback,
' reseek to the nudged point. Changing the waveform highlight moves the play position while the
' player is not playing. Waveform analysis runs on a background task, with a flag and dispatcher
' notifications before and after it. Jog requests are serialised by a semaphore taken without
' waiting, so a jog that arrives while another is running is dropped.
Imports GaldeLio.Common6
Imports System.Windows.Threading
Imports System.Windows.Media.Animation
Imports GaldeLio.MyriadPlayoutCore6.UI

Imports System.Threading
Imports GaldeLio.Common6.UI
Imports System.Windows.Interop
Imports System.Windows.Forms

Imports GaldeLio.MyriadAXWrappers
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadMediaEngineCore6
Imports DirectoryItemData = GaldeLio.Common6.ItemData

Partial Public Class SmoothEditWindow
    Inherits System.Windows.Window
    Implements System.ComponentModel.INotifyPropertyChanged, IJogable

    ''' <summary>
    ''' Event handler when nudging the play start/end in the M/m/E timing editors
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Async Sub MediaTimingEditorControl_NudgePlayTimingEvent(ByVal sender As Global.GaldeLio.MyriadPlayoutCore6.UI.MediaTimingEditorControl, ByVal e As MediaTimingEditorControl.NudgePlayTimingEventArgs)
        If sender IsNot Nothing Then
            If e IsNot Nothing Then

                ' Only intro-zero editors touch the intro. Each intro point that still holds the
                ' old value moves to the new one. A matching end also sets start to the same value
                ' through SetStartAndEnd.
                If sender.MediaTiming.TimingType = MediaItemTimingPointsEnum.IntroZero Then
                    If MediaItem.Intro.End.Equals(e.OldValue) Then
                        MediaItem.Intro.SetStartAndEnd(e.NewValue, e.NewValue)
                    End If
                    If MediaItem.Intro.Start.Equals(e.OldValue) Then
                        MediaItem.Intro.Start = e.NewValue
                    End If
                    If MediaItem.Intro.Middle.Equals(e.OldValue) Then
                        MediaItem.Intro.Middle = e.NewValue
                    End If
                    MediaItem.CheckTimings()
                End If
            End If
            ' This reseek sits outside the check on e, so it runs whenever a sender exists and
            ' playback is on. Case Else covers Start and any other parameter.
            If TransportStatus = SmoothEditTransportStatusEnum.Playing Then
                PlayMode = QUARERAAudioEditorAx.PlayModeEnum.PlayMode_OnPauseCounter
                Select Case sender.TimingParam
                    Case TimingParamEnum.End
                        Await SeekToPositionAsync(sender.MediaTiming.Timing.End)
                    Case TimingParamEnum.Middle
                        Await SeekToPositionAsync(sender.MediaTiming.Timing.Middle)
                    Case Else
                        Await SeekToPositionAsync(sender.MediaTiming.Timing.Start)
                End Select
                ' The seek can leave the transport out of Playing, so the toggle resumes playback.
                If TransportStatus <> SmoothEditTransportStatusEnum.Playing Then
                    PlayPauseToggleAsync()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Opens the full editor window
    ''' </summary>
    ''' <param name="flags">Tab node to open initially</param>
    ''' <returns></returns>
    Public Async Function OpenFullEditorAsync(flags As DetailsFlagsEnum) As Task(Of Boolean)
        ___BRDebug.EnterMethod()
        If MediaItem Is Nothing Then
            ___BRDebug.ExitMethod("no media item")
            Return False
        End If
        ' Dispatcher.Invoke runs the internal function on the UI thread and hands back its task.
        ' That task is awaited here, so the result arrives only when the editor work finishes.
        Dim result As Boolean = Await Dispatcher.Invoke(Of Task(Of Boolean))(Function() OpenFullEditorAsyncInternal())
        ___BRDebug.ExitMethod()
        Return result
    End Function


    ''' <summary>
    ''' Audio waveform highlight range has been changed, update the play cursor
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="sampleRangeChangedEventArgs"></param>
    Private Async Sub WaveFormDisplay_HighlightChangedEvent(ByVal sender As Global.GaldeLio.MyriadDatabaseCore6.UI.WaveformDisplay, ByVal sampleRangeChangedEventArgs As Global.GaldeLio.MyriadDatabaseCore6.UI.WaveformDisplay.SampleRangeChangedEventArgs) Handles WaveFormDisplay.HighlightChangedEvent
        WaveHighlightChanged()
        UpdateZoomButtons()

        ' A highlight change only moves the cursor while the player is not playing and a peak file
        ' is loaded.
        If (_Player.State.Status = MediaPlayerState.StatusEnum.Playing) OrElse (WaveFormDisplay.PeakFile Is Nothing) Then Return
        With WaveFormDisplay
            Dim SamplesPerSecond = .PeakFile.CurrentHeader.AudioNumberSamples
            ' A zero sample count would make the fraction below undefined, so the seek is skipped.
            If SamplesPerSecond = 0 Then Return
            ' The first highlighted sample, as a fraction of AudioNumberSamples, scales the total
            ' length. For example, sample 250 of 1000 in a 200 s item seeks to 50 s.
            Dim Seconds As Double = _Player.State.MediaItem.TotalLength.TotalSeconds * (.HighlightFirstSample / SamplesPerSecond)
            Await _Player.SeekActualPositionAsync(TimeSpan.FromSeconds(Seconds), Nothing)
        End With
    End Sub

    Private Async Sub ExecuteOpenFullEdit()
        Await OpenFullEditorAsync(DetailsFlagsEnum.None)
    End Sub

    ''' <summary>
    ''' Analyses the waveform in a background thread for silences (or does a scheduler check)
    ''' </summary>
    ''' <remarks></remarks>
    Private Async Sub ScanWaveform()
        Await ScanWaveformAsync()
    End Sub

    ''' <summary>
    ''' Analyses the waveform in the background for silences or does a scheduler check
    ''' </summary>
    ''' <remarks></remarks>
    Private Async Function ScanWaveformAsync(Optional silentMode As Boolean = False) As Task
        ' The flag is set before the UI is notified and stays set for the whole background
        ' analysis.
        _ScanningWaveform = True
        Await Dispatcher.BeginInvoke(Sub() InitiateWaveformChanged())
        ' Task.Run moves the analysis off the UI thread, and silentMode is passed straight
        ' through.
        Dim aitask = Task.Run(Function() AnalyseWaveform(silentMode))
        Dim ai = Await aitask
        _ScanningWaveform = False
        ' WaveformChanged runs on the dispatcher only after the flag is cleared.
        Await Dispatcher.InvokeAsync(AddressOf WaveformChanged)

    End Function

    Public Async Sub DoJog(jog As IJogable.JogDirection) Implements IJogable.DoJog
        ' Wait(0) returns at once. If another jog holds the semaphore, this request is ignored
        ' rather than queued.
        If _DoingJogShuffleSemaphore.Wait(0) Then
            Try
                Try
                    ' Returning here still passes through the Finally, so the semaphore is
                    ' released.
                    If TransportStatus = SmoothEditTransportStatusEnum.Recording Then Return
                    If HasMediaSelection Then
                        ' Any selection collapses to a zero-length one at the cursor.
                        SetSelection(CurrentPosition, TimeSpan.Zero)
                    End If
                    ' At or before zero the jog direction is ignored, and only a stopped or paused
                    ' transport starts playing.
                    If CurrentPosition <= TimeSpan.Zero Then
                        Select Case TransportStatus
                            Case SmoothEditTransportStatusEnum.Stopped, SmoothEditTransportStatusEnum.Paused
                                Play()
                        End Select
                    Else
                        ' Each jog moves one second in its direction and then plays.
                        Select Case jog
                            Case IJogable.JogDirection.Back
                                Await SeekBackwardAsync(TimeSpan.FromSeconds(1))
                            Case IJogable.JogDirection.Forward
                                Await SeekForwardAsync(TimeSpan.FromSeconds(1))
                        End Select
                        Play()
                    End If
                Catch ex As Exception
                End Try
            Finally
                ' The release sits in the Finally, so the semaphore is freed on every exit path.
                ' Exceptions are swallowed by the empty Catch above.
                _DoingJogShuffleSemaphore.Release()
            End Try
        End If

    End Sub

End Class
