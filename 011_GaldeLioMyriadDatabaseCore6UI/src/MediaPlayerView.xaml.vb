' Wires a media player view's XAML controls into the base class, re-raises mute clicks as its own
' event, and toggles playback from a click-catching border. Position updates from the player are
' sent to the waveform, but only while a peak file is loaded and progress display is enabled.
Imports System.Windows
Imports System.Windows.Controls.Primitives
Imports System.Windows.Forms.VisualStyles
Imports System.Windows.Input
Imports GaldeLio.Common6
Imports GaldeLio.Common6.UI
Imports GaldeLio.MyriadMediaEngineCore6

Public Class MediaPlayerView
    Inherits MediaPlayerViewBase

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Runs after the XAML has been built. It hands the progress bar, overall slider and waveform
    ''' to base-class properties so the base can drive them.
    ''' </summary>
    Private Sub Me_Initialized(sender As Object, e As EventArgs) Handles Me.Initialized
        CurrentSectionControl = currentSectionProgress
        OverallProgressControl = overallProgressSlider
        WaveformControl = WaveformDisplayControl
    End Sub

    Public Event MuteButtonClicked(sender As Object, e As RoutedEventArgs)
    ''' <summary>
    ''' The event is re-raised with this view as the sender and a new RoutedEventArgs, so listeners
    ''' see the view rather than the inner button.
    ''' </summary>
    Private Sub MutedButton_Click(sender As Object, e As RoutedEventArgs) Handles MutedButton.Click
        RaiseEvent MuteButtonClicked(Me, New RoutedEventArgs)
    End Sub

    ''' <summary>
    ''' The waveform update is queued through DispatchService.InvokeAsync so the control is touched
    ''' on its dispatcher. The null-conditional check skips the update when there is no waveform
    ''' control or no peak file.
    ''' </summary>
    Protected Overrides Sub HandleMediaPlayerPositionChangedEvent(sender As MediaPlayerBase, e As MediaPlayerState)
        DispatchService.InvokeAsync(Sub()
                                        If WaveformDisplayControl?.PeakFile IsNot Nothing Then
                                            If ShowProgressOnWaveform Then
                                                WaveformDisplayControl.PlayPositionTime = e.PlayedTimeActual
                                            End If
                                        End If
                                    End Sub)
    End Sub

    ''' <summary>
    ''' Toggles play/pause only when a player exists, transport controls are not pinned visible, and
    ''' the loaded content has not reached its end. In every other case the click is left unhandled.
    ''' </summary>
    Private Async Sub ClickCatcherBorder_MouseLeftButtonDown(sender As Object, e As MouseButtonEventArgs) Handles ClickCatcherBorder.MouseLeftButtonDown
        If Me.MediaPlayerViewModel IsNot Nothing AndAlso
           Me.MediaPlayerViewModel.MediaPlayer IsNot Nothing AndAlso
           Not Me.AlwaysShowTransportControls Then
            Dim MediaPlayer As MediaPlayerBase = Me.MediaPlayerViewModel.MediaPlayer
            With MediaPlayer
                If .State.HasContent AndAlso .State.MediaEndReached = False Then
                    ' The click is marked handled before the await, so the routed event stops here
                    ' while the toggle runs asynchronously.
                    e.Handled = True
                    Await .PlayPauseAsync(MediaPlayerState.PlayerEventArgs.ActionSourceEnum.User)
                End If
            End With
        End If
    End Sub

End Class
