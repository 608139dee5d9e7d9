Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Media
Imports System.Windows.Media.Imaging
Imports System.Windows.Shapes
Imports GaldeLio.Multimedia6
Imports GaldeLio.Multimedia6.UI
Imports GaldeLio.MyriadMediaEngineCore6

''' <summary>
''' Shows the waveform of a peak file, drawn by a WaveformRenderer, over the part of the audio in
''' the current view. A left drag selects a highlight; the mouse wheel zooms the view around the
''' pointer. The play position is drawn as a line and, with ShowPlayed, the played part is shaded.
''' Mouse actions on the waveform are handed on through the CurrentView events.
''' </summary>
Public Class WaveformDisplay
    Inherits UserControl

    Public Class SampleRangeChangedEventArgs
        Inherits EventArgs

        Public Sub New(firstSample As Long, numberSamples As Long)
            Me.FirstSample = firstSample
            Me.NumberSamples = numberSamples
        End Sub

        Public ReadOnly Property FirstSample As Long
        Public ReadOnly Property NumberSamples As Long
    End Class

    Public Event HighlightChangedEvent(sender As WaveformDisplay, e As SampleRangeChangedEventArgs)
    Public Event CurrentViewChangedEvent(sender As WaveformDisplay, e As SampleRangeChangedEventArgs)
    Public Event CurrentViewMouseDown(sender As Object, e As MouseButtonEventArgs)
    Public Event CurrentViewMouseUp(sender As Object, e As MouseButtonEventArgs)
    Public Event CurrentViewMouseMove(sender As Object, e As MouseEventArgs)

    Public Shared ReadOnly PeakFileProperty As DependencyProperty = DependencyProperty.Register(NameOf(PeakFile), GetType(PeakFile), GetType(WaveformDisplay), New PropertyMetadata(Nothing, AddressOf OnPeakFileChanged))
    Public Shared ReadOnly PlayPositionTimeProperty As DependencyProperty = DependencyProperty.Register(NameOf(PlayPositionTime), GetType(TimeSpan), GetType(WaveformDisplay), New PropertyMetadata(TimeSpan.Zero, AddressOf OnMarkersChanged))
    Public Shared ReadOnly ShowPlayedProperty As DependencyProperty = DependencyProperty.Register(NameOf(ShowPlayed), GetType(Boolean), GetType(WaveformDisplay), New PropertyMetadata(True, AddressOf OnMarkersChanged))
    Public Shared ReadOnly TimeScaleProperty As DependencyProperty = DependencyProperty.Register(NameOf(TimeScale), GetType(Double), GetType(WaveformDisplay), New FrameworkPropertyMetadata(1.0R, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault, AddressOf OnTimeScaleChanged))

    Private ReadOnly _Renderer As New WaveformRenderer
    Private ReadOnly _RenderObjects As New WaveformRenderer.RenderObjects
    Private ReadOnly _WaveImage As New Image With {.Stretch = Stretch.Fill}
    Private ReadOnly _Overlay As New Canvas With {.Background = Brushes.Transparent, .ClipToBounds = True}
    Private ReadOnly _PlayedRectangle As New Rectangle With {.Fill = New SolidColorBrush(Color.FromArgb(80, 0, 0, 0)), .IsHitTestVisible = False}
    Private ReadOnly _HighlightRectangle As New Rectangle With {.Fill = New SolidColorBrush(Color.FromArgb(90, 255, 255, 255)), .IsHitTestVisible = False}
    Private ReadOnly _PositionLine As New Rectangle With {.Fill = Brushes.Red, .Width = 1, .IsHitTestVisible = False}

    Private _ViewFirstSample As Long
    Private _ViewNumberSamples As Long
    Private _HighlightFirstSample As Long
    Private _HighlightNumberSamples As Long
    Private _DragStartSample As Long = -1

    Public Sub New()
        Dim host As New Grid
        host.Children.Add(_WaveImage)
        _Overlay.Children.Add(_PlayedRectangle)
        _Overlay.Children.Add(_HighlightRectangle)
        _Overlay.Children.Add(_PositionLine)
        host.Children.Add(_Overlay)
        Content = host
        Focusable = True
        _Renderer.AutoScale = True
        AddHandler SizeChanged, Sub() UpdateDisplay(True)
        AddHandler _Overlay.MouseDown, AddressOf Overlay_MouseDown
        AddHandler _Overlay.MouseUp, AddressOf Overlay_MouseUp
        AddHandler _Overlay.MouseMove, AddressOf Overlay_MouseMove
        AddHandler _Overlay.MouseWheel, AddressOf Overlay_MouseWheel
    End Sub

#Region "Properties"

    Public Property PeakFile As PeakFile
        Get
            Return CType(GetValue(PeakFileProperty), PeakFile)
        End Get
        Set(value As PeakFile)
            SetValue(PeakFileProperty, value)
        End Set
    End Property

    Public Property PlayPositionTime As TimeSpan
        Get
            Return CType(GetValue(PlayPositionTimeProperty), TimeSpan)
        End Get
        Set(value As TimeSpan)
            SetValue(PlayPositionTimeProperty, value)
        End Set
    End Property

    Public Property ShowPlayed As Boolean
        Get
            Return CBool(GetValue(ShowPlayedProperty))
        End Get
        Set(value As Boolean)
            SetValue(ShowPlayedProperty, value)
        End Set
    End Property

    ''' <summary>The zoom: the whole audio divided by the length in view (1 shows it all).</summary>
    Public Property TimeScale As Double
        Get
            Return CDbl(GetValue(TimeScaleProperty))
        End Get
        Set(value As Double)
            SetValue(TimeScaleProperty, value)
        End Set
    End Property

    ''' <summary>The media item the peak file belongs to; its length times the view when the peak file gives no sample rate.</summary>
    Public Property MediaItem As MediaItem

    Public ReadOnly Property Renderer As WaveformRenderer
        Get
            Return _Renderer
        End Get
    End Property

    Public ReadOnly Property HasPeakFile As Boolean
        Get
            Return PeakFile IsNot Nothing AndAlso TotalSamples > 1
        End Get
    End Property

    Public ReadOnly Property HighlightFirstSample As Long
        Get
            Return _HighlightFirstSample
        End Get
    End Property

    Public ReadOnly Property HighlightNumberSamples As Long
        Get
            Return _HighlightNumberSamples
        End Get
    End Property

    Public ReadOnly Property HighlightStartTime As TimeSpan
        Get
            Return SamplesToTime(_HighlightFirstSample)
        End Get
    End Property

    Public ReadOnly Property HighlightLength As TimeSpan
        Get
            Return SamplesToTime(_HighlightNumberSamples)
        End Get
    End Property

    Public ReadOnly Property CurrentViewStart As TimeSpan
        Get
            Return SamplesToTime(_ViewFirstSample)
        End Get
    End Property

    Public ReadOnly Property CurrentViewLength As TimeSpan
        Get
            Return SamplesToTime(ViewNumberSamples)
        End Get
    End Property

#End Region

#Region "Samples and times"

    Private ReadOnly Property TotalSamples As Long
        Get
            Dim peak = PeakFile
            If peak Is Nothing Then Return 0
            Return CLng(peak.CurrentHeader.AudioNumberSamples)
        End Get
    End Property

    Private ReadOnly Property ViewNumberSamples As Long
        Get
            If _ViewNumberSamples <= 0 Then Return TotalSamples
            Return _ViewNumberSamples
        End Get
    End Property

    Private Function SamplesToTime(samples As Long) As TimeSpan
        Dim peak = PeakFile
        If peak Is Nothing Then Return TimeSpan.Zero
        If peak.CurrentHeader.AudioSampleRate > 0 Then Return TimeSpan.FromSeconds(samples / peak.CurrentHeader.AudioSampleRate)
        If MediaItem IsNot Nothing AndAlso TotalSamples > 0 Then Return TimeSpan.FromSeconds(MediaItem.TotalLength.TotalSeconds * samples / TotalSamples)
        Return TimeSpan.Zero
    End Function

    Private Function TimeToSamples(time As TimeSpan) As Long
        Dim peak = PeakFile
        If peak Is Nothing Then Return 0
        If peak.CurrentHeader.AudioSampleRate > 0 Then Return CLng(time.TotalSeconds * peak.CurrentHeader.AudioSampleRate)
        If MediaItem IsNot Nothing AndAlso MediaItem.TotalLength > TimeSpan.Zero Then Return CLng(TotalSamples * time.TotalSeconds / MediaItem.TotalLength.TotalSeconds)
        Return 0
    End Function

    Private Function XToSample(x As Double) As Long
        If ActualWidth <= 0 Then Return _ViewFirstSample
        Dim sample = _ViewFirstSample + CLng(Math.Max(0, Math.Min(x, ActualWidth)) / ActualWidth * ViewNumberSamples)
        Return Math.Max(0, Math.Min(sample, TotalSamples))
    End Function

    Private Function SampleToX(sample As Long) As Double
        If ViewNumberSamples <= 0 Then Return 0
        Return (sample - _ViewFirstSample) / CDbl(ViewNumberSamples) * ActualWidth
    End Function

#End Region

#Region "View and highlight"

    ''' <summary>Shows the given stretch of the audio, kept within the file.</summary>
    Public Sub SetCurrentView(start As TimeSpan, length As TimeSpan)
        SetCurrentViewSamples(TimeToSamples(start), TimeToSamples(length))
    End Sub

    Private Sub SetCurrentViewSamples(firstSample As Long, numberSamples As Long)
        Dim total = TotalSamples
        If total <= 0 Then Exit Sub
        numberSamples = Math.Max(1, Math.Min(If(numberSamples <= 0, total, numberSamples), total))
        firstSample = Math.Max(0, Math.Min(firstSample, total - numberSamples))
        _ViewFirstSample = firstSample
        _ViewNumberSamples = numberSamples
        SetCurrentValue(TimeScaleProperty, total / CDbl(numberSamples))
        UpdateDisplay(True)
        RaiseEvent CurrentViewChangedEvent(Me, New SampleRangeChangedEventArgs(_ViewFirstSample, _ViewNumberSamples))
    End Sub

    ''' <summary>Highlights the given stretch of the audio (a zero duration marks a point).</summary>
    Public Sub SetSelectedItem(startTime As TimeSpan, duration As TimeSpan)
        SetHighlightSamples(TimeToSamples(startTime), TimeToSamples(duration))
    End Sub

    Private Sub SetHighlightSamples(firstSample As Long, numberSamples As Long)
        Dim total = TotalSamples
        firstSample = Math.Max(0, Math.Min(firstSample, total))
        numberSamples = Math.Max(0, Math.Min(numberSamples, total - firstSample))
        If firstSample = _HighlightFirstSample AndAlso numberSamples = _HighlightNumberSamples Then Exit Sub
        _HighlightFirstSample = firstSample
        _HighlightNumberSamples = numberSamples
        UpdateMarkers()
        RaiseEvent HighlightChangedEvent(Me, New SampleRangeChangedEventArgs(_HighlightFirstSample, _HighlightNumberSamples))
    End Sub

#End Region

#Region "Drawing"

    ''' <summary>
    ''' Draws the waveform of the current view again. Without force, the bitmap is kept when its
    ''' size still fits the control.
    ''' </summary>
    Public Sub UpdateDisplay(force As Boolean)
        Dim width = CInt(Math.Floor(ActualWidth))
        Dim height = CInt(Math.Floor(ActualHeight))
        If Not HasPeakFile OrElse width <= 0 OrElse height <= 0 Then
            _WaveImage.Source = Nothing
            UpdateMarkers()
            Exit Sub
        End If
        Dim bitmap = _RenderObjects.Bitmap
        If force OrElse bitmap Is Nothing OrElse bitmap.PixelWidth <> width OrElse bitmap.PixelHeight <> height Then
            ' A new bitmap starts transparent, so nothing of the last drawing stays.
            bitmap = New WriteableBitmap(width, height, 96, 96, PixelFormats.Pbgra32, Nothing)
            _RenderObjects.Bitmap = bitmap
            _Renderer.PeakFile = PeakFile
            bitmap.Lock()
            Try
                _Renderer.RenderIntoLockedBitmap(_RenderObjects, WaveformRenderer.DrawWaveTypeEnum.Normal, _ViewFirstSample, ViewNumberSamples)
                bitmap.AddDirtyRect(New Int32Rect(0, 0, width, height))
            Finally
                bitmap.Unlock()
            End Try
            _WaveImage.Source = bitmap
        End If
        UpdateMarkers()
    End Sub

    Private Sub UpdateMarkers()
        Dim visible = HasPeakFile
        Dim height = ActualHeight
        Dim positionX = SampleToX(TimeToSamples(PlayPositionTime))
        _PositionLine.Visibility = If(visible AndAlso positionX >= 0 AndAlso positionX <= ActualWidth, Visibility.Visible, Visibility.Collapsed)
        _PositionLine.Height = height
        Canvas.SetLeft(_PositionLine, positionX)

        _PlayedRectangle.Visibility = If(visible AndAlso ShowPlayed AndAlso positionX > 0, Visibility.Visible, Visibility.Collapsed)
        _PlayedRectangle.Width = Math.Max(0, Math.Min(positionX, ActualWidth))
        _PlayedRectangle.Height = height

        Dim startX = Math.Max(0, SampleToX(_HighlightFirstSample))
        Dim endX = Math.Min(ActualWidth, SampleToX(_HighlightFirstSample + _HighlightNumberSamples))
        _HighlightRectangle.Visibility = If(visible AndAlso _HighlightNumberSamples > 0 AndAlso endX > startX, Visibility.Visible, Visibility.Collapsed)
        _HighlightRectangle.Width = Math.Max(0, endX - startX)
        _HighlightRectangle.Height = height
        Canvas.SetLeft(_HighlightRectangle, startX)
    End Sub

    Private Shared Sub OnPeakFileChanged(d As DependencyObject, e As DependencyPropertyChangedEventArgs)
        Dim display = CType(d, WaveformDisplay)
        display._ViewFirstSample = 0
        display._ViewNumberSamples = 0
        display._HighlightFirstSample = 0
        display._HighlightNumberSamples = 0
        display.UpdateDisplay(True)
    End Sub

    Private Shared Sub OnMarkersChanged(d As DependencyObject, e As DependencyPropertyChangedEventArgs)
        CType(d, WaveformDisplay).UpdateMarkers()
    End Sub

    Private Shared Sub OnTimeScaleChanged(d As DependencyObject, e As DependencyPropertyChangedEventArgs)
        Dim display = CType(d, WaveformDisplay)
        Dim scale = CDbl(e.NewValue)
        Dim total = display.TotalSamples
        If total <= 0 OrElse scale < 1 Then Exit Sub
        Dim wanted = CLng(total / scale)
        If wanted <> display.ViewNumberSamples Then
            Dim centre = display._ViewFirstSample + display.ViewNumberSamples \ 2
            display.SetCurrentViewSamples(centre - wanted \ 2, wanted)
        End If
    End Sub

#End Region

#Region "Mouse"

    Private Sub Overlay_MouseDown(sender As Object, e As MouseButtonEventArgs)
        If HasPeakFile AndAlso e.ChangedButton = MouseButton.Left AndAlso e.ClickCount = 1 Then
            _DragStartSample = XToSample(e.GetPosition(_Overlay).X)
            _Overlay.CaptureMouse()
            SetHighlightSamples(_DragStartSample, 0)
        End If
        RaiseEvent CurrentViewMouseDown(sender, e)
    End Sub

    Private Sub Overlay_MouseMove(sender As Object, e As MouseEventArgs)
        If _DragStartSample >= 0 AndAlso e.LeftButton = MouseButtonState.Pressed Then
            Dim sample = XToSample(e.GetPosition(_Overlay).X)
            SetHighlightSamples(Math.Min(sample, _DragStartSample), Math.Abs(sample - _DragStartSample))
        End If
        RaiseEvent CurrentViewMouseMove(sender, e)
    End Sub

    Private Sub Overlay_MouseUp(sender As Object, e As MouseButtonEventArgs)
        If e.ChangedButton = MouseButton.Left AndAlso _DragStartSample >= 0 Then
            _DragStartSample = -1
            _Overlay.ReleaseMouseCapture()
        End If
        RaiseEvent CurrentViewMouseUp(sender, e)
    End Sub

    Private Sub Overlay_MouseWheel(sender As Object, e As MouseWheelEventArgs)
        If Not HasPeakFile Then Exit Sub
        Dim pointer = XToSample(e.GetPosition(_Overlay).X)
        Dim length = If(e.Delta > 0, ViewNumberSamples \ 2, ViewNumberSamples * 2)
        Dim fraction = If(ActualWidth > 0, e.GetPosition(_Overlay).X / ActualWidth, 0.5)
        SetCurrentViewSamples(pointer - CLng(length * fraction), length)
        e.Handled = True
    End Sub

#End Region

End Class
