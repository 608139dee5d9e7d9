Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports System.Windows.Input
Imports GaldeLio.Multimedia6
Imports GaldeLio.MyriadMediaEngineCore6

''' <summary>
''' What the player views share: the view model of the player they show, its progress bars and
''' waveform, which follow the player's position and item, and seeking by a right-button drag
''' across the current section bar. A view hands over its own controls once its XAML exists, and
''' may override how the waveform follows the position.
''' </summary>
Public Class MediaPlayerViewBase
    Inherits UserControl

    Public Shared ReadOnly MediaPlayerViewModelProperty As DependencyProperty = DependencyProperty.Register(NameOf(MediaPlayerViewModel), GetType(MediaPlayerViewModel), GetType(MediaPlayerViewBase), New PropertyMetadata(Nothing, AddressOf OnMediaPlayerViewModelChanged))
    Public Shared ReadOnly ShowProgressOnWaveformProperty As DependencyProperty = DependencyProperty.Register(NameOf(ShowProgressOnWaveform), GetType(Boolean), GetType(MediaPlayerViewBase), New PropertyMetadata(True))
    Public Shared ReadOnly AlwaysShowTransportControlsProperty As DependencyProperty = DependencyProperty.Register(NameOf(AlwaysShowTransportControls), GetType(Boolean), GetType(MediaPlayerViewBase), New PropertyMetadata(False))

    Private WithEvents _MediaPlayer As MediaPlayerBase
    Private _Seeking As Boolean

    Public Property MediaPlayerViewModel As MediaPlayerViewModel
        Get
            Return CType(GetValue(MediaPlayerViewModelProperty), MediaPlayerViewModel)
        End Get
        Set(value As MediaPlayerViewModel)
            SetValue(MediaPlayerViewModelProperty, value)
        End Set
    End Property

    Public ReadOnly Property MediaPlayer As MediaPlayerBase
        Get
            Return MediaPlayerViewModel?.MediaPlayer
        End Get
    End Property

    Public Property ShowProgressOnWaveform As Boolean
        Get
            Return CBool(GetValue(ShowProgressOnWaveformProperty))
        End Get
        Set(value As Boolean)
            SetValue(ShowProgressOnWaveformProperty, value)
        End Set
    End Property

    Public Property AlwaysShowTransportControls As Boolean
        Get
            Return CBool(GetValue(AlwaysShowTransportControlsProperty))
        End Get
        Set(value As Boolean)
            SetValue(AlwaysShowTransportControlsProperty, value)
        End Set
    End Property

    ''' <summary>Shows the percentage played of the current section.</summary>
    Protected Property CurrentSectionControl As RangeBase
    ''' <summary>Shows the percentage played of the whole item.</summary>
    Protected Property OverallProgressControl As RangeBase
    Protected Property WaveformControl As WaveformDisplay

    Private Shared Sub OnMediaPlayerViewModelChanged(d As DependencyObject, e As DependencyPropertyChangedEventArgs)
        Dim view = CType(d, MediaPlayerViewBase)
        view.DataContext = e.NewValue
        view._MediaPlayer = view.MediaPlayer
        view.ShowMediaItem(view._MediaPlayer?.State?.MediaItem)
    End Sub

    Private Sub ShowMediaItem(item As MediaItem)
        Dim waveform = WaveformControl
        If waveform Is Nothing Then Exit Sub
        Dim peak As PeakFile = Nothing
        If Not String.IsNullOrEmpty(item?.MediaLocation) Then
            Dim candidate As New PeakFile
            If candidate.ReadAudioPeakFile(item.MediaLocation, False) = PeakFile.PeakFileErrorEnum.Ok Then peak = candidate
        End If
        waveform.MediaItem = item
        waveform.PeakFile = peak
        waveform.PlayPositionTime = TimeSpan.Zero
    End Sub

    Private Sub _MediaPlayer_MediaItemChangedEvent(sender As MediaPlayerBase, newMediaItem As MediaItem) Handles _MediaPlayer.MediaItemChangedEvent
        DispatchService.InvokeAsync(Sub() ShowMediaItem(newMediaItem))
    End Sub

    Private Sub _MediaPlayer_PositionChangedEvent(sender As MediaPlayerBase, senderState As MediaPlayerState) Handles _MediaPlayer.PositionChangedEvent
        DispatchService.InvokeAsync(Sub()
                                        If CurrentSectionControl IsNot Nothing Then CurrentSectionControl.Value = senderState.SectionPercentPlayed
                                        If OverallProgressControl IsNot Nothing AndAlso Not OverallProgressControl.IsMouseCaptureWithin Then
                                            OverallProgressControl.Value = senderState.OverallPercentPlayedActual
                                        End If
                                    End Sub)
        HandleMediaPlayerPositionChangedEvent(sender, senderState)
    End Sub

    ''' <summary>Moves the waveform's play position; views override it to show it their way.</summary>
    Protected Overridable Sub HandleMediaPlayerPositionChangedEvent(sender As MediaPlayerBase, e As MediaPlayerState)
        DispatchService.InvokeAsync(Sub()
                                        If WaveformControl?.PeakFile IsNot Nothing AndAlso ShowProgressOnWaveform Then
                                            WaveformControl.PlayPositionTime = e.PlayedTimeActual
                                        End If
                                    End Sub)
    End Sub

#Region "Seeking across the section bar"

    Protected Sub CurrentSectionControl_MouseDown(sender As Object, e As MouseButtonEventArgs)
        If e.ChangedButton <> MouseButton.Right OrElse MediaPlayer?.State?.HasContent <> True Then Exit Sub
        _Seeking = True
        SeekTo(e)
    End Sub

    Protected Sub CurrentSectionControl_MouseMove(sender As Object, e As MouseEventArgs)
        If _Seeking Then SeekTo(e)
    End Sub

    Protected Sub CurrentSectionControl_MouseUp(sender As Object, e As MouseButtonEventArgs)
        If e.ChangedButton = MouseButton.Right Then _Seeking = False
    End Sub

    ''' <summary>Seeks to the part of the item under the pointer, across the view's width.</summary>
    Private Async Sub SeekTo(e As MouseEventArgs)
        Dim player = MediaPlayer
        If player Is Nothing OrElse ActualWidth <= 0 Then Exit Sub
        Dim percent = e.GetPosition(Me).X / ActualWidth * 100
        Await player.SeekActualPercentAsync(Math.Max(0, Math.Min(100, percent)), MediaPlayerState.PlayerEventArgs.ActionSourceEnum.User)
    End Sub

#End Region

End Class
