' Sends right-button presses, releases and drags anywhere over the mini player to the
' CurrentSectionControl_MouseDown, MouseUp and MouseMove handlers, after linking the section and
' waveform controls at initialization.
#If BW = 0 Then
Imports System.Windows.Controls.Primitives
#End If

Partial Public Class MiniMediaPlayerView
    Inherits MediaPlayerViewBase

    Private Sub Me_Initialized(sender As Object, e As EventArgs) Handles MyBase.Initialized
        ' These are set once the XAML elements exist, before any forwarded mouse event can reach
        ' them.
        CurrentSectionControl = currentSectionProgress
        WaveformControl = WaveformDisplayControl
    End Sub

    Private Sub ThisMiniPlayerView_PreviewMouseRightButtonDown(ByVal sender As Object, ByVal e As System.Windows.Input.MouseButtonEventArgs) Handles ThisMiniPlayerView.PreviewMouseRightButtonDown
        ' Marking the preview event handled keeps child elements from acting on the right press.
        e.Handled = True
        CurrentSectionControl_MouseDown(sender, e)
    End Sub

    Private Sub ThisMiniPlayerView_PreviewMouseRightButtonUp(ByVal sender As Object, ByVal e As System.Windows.Input.MouseButtonEventArgs) Handles ThisMiniPlayerView.PreviewMouseRightButtonUp
        e.Handled = True
        CurrentSectionControl_MouseUp(sender, e)
    End Sub

    Private Sub ThisMiniPlayerView_PreviewMouseMove(ByVal sender As Object, ByVal e As System.Windows.Input.MouseEventArgs) Handles ThisMiniPlayerView.PreviewMouseMove
        ' Only right-button drags are taken over; other moves still reach child elements.
        If e.RightButton = System.Windows.Input.MouseButtonState.Pressed Then
            e.Handled = True
            CurrentSectionControl_MouseMove(sender, e)
        End If
    End Sub

End Class
