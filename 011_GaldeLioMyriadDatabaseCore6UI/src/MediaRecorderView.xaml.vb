' Code-behind for a control that shows an audio recorder's waveform. Setting ViewModel pulls in
' its MediaRecorder and tints the waveform from the recorder colour, and the MediaRecorder setter
' moves the ActionEvent subscription to the new recorder. Recorder events and ShowWaveform changes
' then set or clear the display control's PeakFile, always through a dispatcher, so the waveform
' follows the current recorder's peak data. The remaining flags are dependency properties with no
' change callback.
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Media
Imports GaldeLio.MyriadMediaEngineCore6

Public Class MediaRecorderView
    Implements INotifyPropertyChanged

#Region " Property Changed Notifier "

    Public Event PropertyChanged(ByVal sender As Object, ByVal e As PropertyChangedEventArgs) Implements INotifyPropertyChanged.PropertyChanged
    Private Sub NotifyPropertyChanged(ByVal propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

#End Region

#Region " Public Properties "

    Public Shared ReadOnly ViewModelProperty As DependencyProperty = DependencyProperty.Register("ViewModel", GetType(MediaRecorderViewModel), GetType(MediaRecorderView), New PropertyMetadata(AddressOf ViewModelPropertyChanged))
    Public Property ViewModel() As MediaRecorderViewModel
        Get
            Return GetValue(ViewModelProperty)
        End Get
        Set(ByVal value As MediaRecorderViewModel)
            SetValue(ViewModelProperty, value)
        End Set
    End Property

    ''' <summary>
    ''' Runs on every ViewModel change. Clearing the view model also detaches the recorder, which
    ''' removes the event handler through the MediaRecorder setter.
    ''' </summary>
    Private Shared Sub ViewModelPropertyChanged(ByVal d As DependencyObject, ByVal e As DependencyPropertyChangedEventArgs)
        Dim thisControl As MediaRecorderView = d
        If thisControl IsNot Nothing Then
            If thisControl.ViewModel Is Nothing Then
                thisControl.MediaRecorder = Nothing
            Else
                thisControl.MediaRecorder = thisControl.ViewModel.MediaRecorder
                If thisControl.WaveformDisplayControl IsNot Nothing Then
                    ' Color.Multiply scales every channel, alpha included, by 1.6 to brighten the
                    ' recorder colour, so alpha is then forced to 255 to keep the waveform opaque.
                    ' The tint is applied only if the display control exists at this moment.
                    Dim waveColor As Color = Color.Multiply(thisControl.ViewModel.RecorderColor, 1.6!)
                    waveColor.A = 255
                    thisControl.WaveformDisplayControl.Renderer.WaveformColor = waveColor
                End If
            End If
        End If
    End Sub

    Private _MediaRecorder As MediaRecorderAudio
    Public Property MediaRecorder() As MediaRecorderAudio
        Get
            Return _MediaRecorder
        End Get
        Set(ByVal value As MediaRecorderAudio)
            ' The old recorder's handler is removed before the new one is added, so events from a
            ' replaced recorder no longer reach this view. An equal value changes nothing.
            If _MediaRecorder Is Nothing OrElse Not _MediaRecorder.Equals(value) Then
                If _MediaRecorder IsNot Nothing Then
                    RemoveHandler _MediaRecorder.ActionEvent, AddressOf HandleMediaRecorderActionEvent
                End If
                _MediaRecorder = value
                If _MediaRecorder IsNot Nothing Then
                    AddHandler _MediaRecorder.ActionEvent, AddressOf HandleMediaRecorderActionEvent
                End If
                _MediaRecorder = value
                NotifyPropertyChanged("MediaRecorder")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Recorder events are marshalled onto the display control's dispatcher with InvokeAsync before
    ''' the control is touched. Created clears any waveform left from a previous recording.
    ''' SourceUpdated shows the sender's new peak data, but only while ShowWaveform is on, which is
    ''' read inside the queued delegate.
    ''' </summary>
    Private Sub HandleMediaRecorderActionEvent(ByVal sender As MediaRecorderAudio, e As MediaRecorderAudio.RecorderEventArgs)
        Select Case e.Action
            Case MediaRecorderAudio.RecorderEventArgs.ActionEnum.Created
                If WaveformDisplayControl IsNot Nothing Then
                    WaveformDisplayControl.Dispatcher.InvokeAsync(
                        Sub()
                            If WaveformDisplayControl.PeakFile IsNot Nothing Then
                                WaveformDisplayControl.PeakFile = Nothing
                                WaveformDisplayControl.UpdateDisplay(False)
                            End If
                        End Sub)
                End If
            Case MediaRecorderAudio.RecorderEventArgs.ActionEnum.SourceUpdated
                If WaveformDisplayControl IsNot Nothing Then
                    WaveformDisplayControl.Dispatcher.InvokeAsync(
                        Sub()
                            If ShowWaveform Then
                                WaveformDisplayControl.PeakFile = sender.PeakFile
                            End If
                        End Sub)
                End If
        End Select
    End Sub

    Public Shared ReadOnly ShowWaveformProperty As DependencyProperty = DependencyProperty.Register("ShowWaveform", GetType(Boolean), GetType(MediaRecorderView), New PropertyMetadata(AddressOf ShowWaveformChanged))
    Public Property ShowWaveform As Boolean
        Get
            Return GetValue(ShowWaveformProperty)
        End Get
        Set(value As Boolean)
            SetValue(ShowWaveformProperty, value)
        End Set
    End Property

    ''' <summary>
    ''' Acts only once a ViewModel is set; with none, toggling ShowWaveform leaves the display
    ''' unchanged.
    ''' </summary>
    Private Shared Sub ShowWaveformChanged(ByVal d As DependencyObject, ByVal e As DependencyPropertyChangedEventArgs)
        Dim thisControl As MediaRecorderView = d
        If thisControl IsNot Nothing Then
            If thisControl.ViewModel IsNot Nothing Then
                thisControl.UpdateWaveForm()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Queued with BeginInvoke, so the display changes after the current call returns, using the
    ''' recorder and flags as they are at that time. With no recorder, the display is left as it is.
    ''' </summary>
    Private Sub UpdateWaveForm()
        Dim runme As New Action(
            Sub()
                If MediaRecorder IsNot Nothing Then
                    With MediaRecorder
                        Dim gotWaveForm As Boolean
                        ' A waveform shows only when ShowWaveform is on and the recorder has both
                        ' a media item and a peak file. The PeakFile reference check avoids
                        ' redrawing the same data; otherwise any shown waveform is cleared and
                        ' redrawn empty.
                        If ShowWaveform And .MediaItem IsNot Nothing And .PeakFile IsNot Nothing Then
                            gotWaveForm = True
                            If WaveformDisplayControl.PeakFile IsNot .PeakFile Then
                                WaveformDisplayControl.PeakFile = .PeakFile
                                WaveformDisplayControl.UpdateDisplay(False)
                            End If
                        End If
                        If Not gotWaveForm Then
                            If WaveformDisplayControl.PeakFile IsNot Nothing Then
                                WaveformDisplayControl.PeakFile = Nothing
                                WaveformDisplayControl.UpdateDisplay(False)
                            End If
                        End If

                    End With
                End If
            End Sub)
        Application.Current.Dispatcher.BeginInvoke(runme)
    End Sub

    Public Shared ReadOnly ShowVuBarsProperty As DependencyProperty = DependencyProperty.Register("ShowVuBars", GetType(Boolean), GetType(MediaRecorderView), New PropertyMetadata(Nothing))
    Public Property ShowVuBars As Boolean
        Get
            Return GetValue(ShowVuBarsProperty)
        End Get
        Set(value As Boolean)
            SetValue(ShowVuBarsProperty, value)
        End Set
    End Property

    Public Shared ReadOnly AlwaysShowTransportControlsProperty As DependencyProperty = DependencyProperty.Register("AlwaysShowTransportControls", GetType(Boolean), GetType(MediaRecorderView), New PropertyMetadata(Nothing))
    Public Property AlwaysShowTransportControls As Boolean
        Get
            Return GetValue(AlwaysShowTransportControlsProperty)
        End Get
        Set(value As Boolean)
            SetValue(AlwaysShowTransportControlsProperty, value)
        End Set
    End Property

    ''' <summary>
    ''' Defaults to False. Like ShowVuBars and AlwaysShowTransportControls, it has no change
    ''' callback here.
    ''' </summary>
    Public Shared ReadOnly DetailedViewProperty As DependencyProperty = DependencyProperty.Register("DetailedView", GetType(Boolean), GetType(MediaRecorderView), New PropertyMetadata(False))
    Public Property DetailedView As Boolean
        Get
            Return GetValue(DetailedViewProperty)
        End Get
        Set(value As Boolean)
            SetValue(DetailedViewProperty, value)
        End Set
    End Property

#End Region

End Class
