Imports System.Windows
Imports System.Windows.Input
Imports System.Windows.Media.Animation
Imports GaldeLio.Common6
Imports GaldeLio.MyriadMediaEngineCore6

Public Class MiniMediaPlayerView
	Inherits MediaPlayerViewBase

	Public Sub New()
		Me.InitializeComponent()

	End Sub

	''' <summary>
	''' Runs after InitializeComponent, so the named XAML elements exist when the base class
	''' receives its section progress bar and waveform.
	''' </summary>
	Private Sub Me_Initialized(sender As Object, e As EventArgs) Handles Me.Initialized
		MyBase.CurrentSectionControl = currentSectionProgress
		WaveformControl = WaveformDisplayControl
	End Sub

	' ----- MOUSE UP / DOWN handlers

	''' <summary>All Sections on the waveform control should respond to a RighButtonDown action</summary>
	''' <param name="sender">The SectionBorder which received the event</param>
	''' <param name="e">The MouseEventArgs</param>
	Private Sub ThisMiniPlayerView_PreviewMouseRightButtonDown(sender As Object, e As MouseButtonEventArgs) Handles ThisMiniPlayerView.PreviewMouseRightButtonDown
		' Handling the preview stops the right-button press reaching child elements and
		' suppresses the bubbling event, so only the section logic reacts.
		e.Handled = True
		CurrentSectionControl_MouseDown(sender, e)
	End Sub

	''' <summary>All Sections on the waveform control should respond to a RighButtonUp action</summary>
	''' <param name="sender">The SectionBorder which received the event</param>
	''' <param name="e">The MouseEventArgs</param>
	Private Sub ThisMiniPlayerView_PreviewMouseRightButtonUp(sender As Object, e As MouseButtonEventArgs) Handles ThisMiniPlayerView.PreviewMouseRightButtonUp
		e.Handled = True
		CurrentSectionControl_MouseUp(sender, e)
	End Sub

	''' <summary>All Sections on the waveform control should respond to a mouse move while the right button is pressed</summary>
	''' <param name="sender">The SectionBorder control which received the event</param>
	''' <param name="e">The MouseEventArgs</param>
	Private Sub ThisMiniPlayerView_PreviewMouseMove(sender As Object, e As MouseEventArgs) Handles ThisMiniPlayerView.PreviewMouseMove
		' Moves without the right button pass through unhandled, leaving left-button and hover
		' behaviour to the child controls.
		If Not e.RightButton = MouseButtonState.Pressed Then Exit Sub
		e.Handled = True
		CurrentSectionControl_MouseMove(sender, e)
	End Sub


	Public Event MuteButtonClicked(sender As Object, e As RoutedEventArgs)

	Private Sub MutedButton_Click(sender As Object, e As RoutedEventArgs) Handles MutedButton.Click
		' Sender is this view rather than the button, and the original event args are not
		' forwarded.
		RaiseEvent MuteButtonClicked(Me, New RoutedEventArgs)
	End Sub

	Protected Overrides Sub HandleMediaPlayerPositionChangedEvent(ByVal sender As MediaPlayerBase, e As MediaPlayerState)
		' The waveform is updated inside the dispatched delegate, so its conditions are
		' checked when it runs, not when the event fired.
		DispatchService.InvokeAsync(
			Sub()
				' Skipped while no peak file is loaded or progress display is off.
				If WaveformDisplayControl?.PeakFile IsNot Nothing AndAlso ShowProgressOnWaveform Then
					WaveformDisplayControl.PlayPositionTime = e.PlayedTimeActual
				End If
			End Sub)
	End Sub

End Class
