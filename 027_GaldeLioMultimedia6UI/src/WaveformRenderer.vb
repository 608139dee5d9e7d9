Imports System
Imports System.Linq
Imports System.Windows
Imports System.Windows.Media
Imports System.Windows.Media.Imaging
Imports System.Diagnostics
Imports System.Threading
Imports GaldeLio.Common6
Imports GaldeLio.Multimedia6

''' <summary>
''' Performs drawing tasks to create waveform bitmaps. Can be used to draw waveforms
''' in a user control, or in another component with the use of a RenderObjects
''' structure
''' </summary>
Public Class WaveformRenderer
    Implements ComponentModel.INotifyPropertyChanged

    ''' <summary>
    ''' Read by every new renderer's constructor, so changing it affects only renderers created
    ''' afterwards.
    ''' </summary>
    Public Shared DefaultColor As Color = Color.FromRgb(163, 155, 255)

    ''' <summary>
    ''' Holds the peak file currently being rendered
    ''' </summary>
    ''' <remarks>This is stored in a single 
    ''' object reference, so to avoid having a thread having a reference to the old
    ''' peak file whilst changing to the next, the application must ensure that the
    ''' calling thread is blocked while there is any chance of another thread trying
    ''' to get samples from the peak file or change the value of this property. If the
    ''' calling thread is blocked, no other thread can be activated, so there will never
    ''' be an instance when there is a reference to the old or new peak object when
    ''' the property is set, therefore rendering (this is important especially with rapidly
    ''' changing displayed data). If the value in the Peak File object is changed after
    ''' the peak file is assigned with this property, the calling thread must block
    ''' until the render function has completed before making the change.</remarks>
    Public Property PeakFile() As PeakFile
        Get
            Return _PeakFile
        End Get
        Set(ByVal value As PeakFile)                 
            ' While no file is held, any value, Nothing included, is stored and raises
            ' PropertyChanged. Otherwise Equals decides.
            If _PeakFile Is Nothing OrElse Not _PeakFile.Equals(value) Then
                _PeakFile = value
                NotifyPropertyChanged("PeakFile")
            End If
        End Set
    End Property
    Private _PeakFile As PeakFile

    Public Property AutoScale() As Boolean
        Get
            Return _AutoScale
        End Get
        Set(ByVal value As Boolean)
            If Not _AutoScale.Equals(value) Then
                _AutoScale = value
                NotifyPropertyChanged("AutoScale")
            End If
        End Set
    End Property
    Private _AutoScale As Boolean

    Public Property DisplayScaleFactor() As Double
        Get
            Return _DisplayScaleFactor
        End Get
        Set(ByVal value As Double)
            If Not _DisplayScaleFactor.Equals(value) Then
                _DisplayScaleFactor = value
                NotifyPropertyChanged("DisplayScaleFactor")
            End If
        End Set
    End Property
    Private _DisplayScaleFactor As Double = 1.0!

    ''' <summary>
    ''' Gets or sets the use of the WPF renderer for the waveform
    ''' </summary>
    ''' <remarks>The WPF renderer fills the waveform geometry with the waveform brush.</remarks>
    Public Property UseWpfRenderer() As Boolean
        Get
            Return _UseWpfRenderer
        End Get
        Set(ByVal value As Boolean)
            If Not _UseWpfRenderer.Equals(value) Then
                _UseWpfRenderer = value
                NotifyPropertyChanged("UseWpfRenderer")
            End If
        End Set
    End Property
    Private _UseWpfRenderer As Boolean

    ''' <summary>
    ''' The waveform brush used in rendering by the WPF renderer.
    ''' </summary>
    Private _WaveformBrush As Brush
    ''' <summary>
    ''' Gets or Sets the WaveformColor. When the waveform Color is set, the 
    ''' waveform brush is updated to represent this.
    ''' </summary>
    Public Property WaveformColor() As Color
        Get
            Return _WaveformColor
        End Get
        Set(ByVal value As Color)
            If Not _WaveformColor.Equals(value) Then
                _WaveformColor = value
                ' The brush is rebuilt on every colour change so the WPF renderer always fills
                ' with the current colour.
                _WaveformBrush = New SolidColorBrush(_WaveformColor)
                NotifyPropertyChanged("WaveformColor")
            End If
        End Set
    End Property
    Private _WaveformColor As Color

    ''' <summary>
    ''' Renders the waveform into the specified bitmap, drawing the result into the specified WriteableBitmap's
    ''' BackBuffer pixel data memory. The <c>RenderObjects</c> structure is used to store and
    ''' manage internal objects required for the drawing process so it is not necessary to
    ''' recreate large objects each time a bitmap needs to be rendered. See the <c>PeakFile</c>
    ''' property remarks for important information regarding multi-thread use of this function.
    ''' </summary>
    ''' <param name="renderObjs">Holds the target bitmap, and also contains
    ''' memory objects shared between subsequent calls to avoid repetitive re-creation of
    ''' similar large memory objects.</param>
    ''' <param name="drawType">The method/type of drawing</param>
    ''' <returns>True on success, false on failure, e.g. if the current header of the PeakFile
    ''' holds no more than one audio sample.</returns>
    Public Function RenderIntoLockedBitmap(ByVal renderObjs As RenderObjects, _
                                           ByVal drawType As DrawWaveTypeEnum) As Boolean
        ' A count of 0 draws the whole file from sample 0.
        Return RenderIntoLockedBitmap(renderObjs, drawType, 0, 0)
    End Function
    ''' <summary>
    ''' The caller must hold the target bitmap's lock, because pixels are written straight into its
    ''' BackBuffer. A count of zero or less means the whole file.
    ''' </summary>
    Public Function RenderIntoLockedBitmap(ByVal renderObjs As RenderObjects, _
                                           ByVal drawType As DrawWaveTypeEnum, _
                                           ByVal startAudioSample As Long, _
                                           ByVal numberAudioSamples As Long) As Boolean

        ' Fails at once with no file, no target bitmap, or a bitmap of zero width or height.
        If _PeakFile Is Nothing Then Return False
        If renderObjs Is Nothing OrElse renderObjs.Bitmap Is Nothing Then Return False

        Dim bounds As New Rect(0, 0, renderObjs.Bitmap.PixelWidth, renderObjs.Bitmap.PixelHeight)
        If bounds.Width <= 0 OrElse bounds.Height <= 0 Then Return False

        If renderObjs.WaveVisualContainer Is Nothing Then
            renderObjs.WaveVisualContainer = New DrawingVisual
        End If

        'Get the necessary data points (org)
        Dim points As New PointCollection
        Dim scaleFactor As Double = 1
        Dim blockPadded As Boolean = False
        ' Starts empty. GetSamples fills it with one value per channel per sample, read below
        ' channel after channel.
        Dim leftSamples(-1) As Short
        Dim verticalCentrePx As Double
        Dim leftOffset As Double = 0
        ' The field is copied once, so a PeakFile change during the render cannot switch files
        ' midway. See the PeakFile remarks.
        Dim peak As PeakFile = _PeakFile

        'Get the header
        Dim hdr = peak.CurrentHeader
        If hdr.AudioNumberSamples <= 1 Then Return False

        'Apply the scalefactor to the bitmap.
        If _AutoScale = True Then
            'We need to work out the autoscale value
            If hdr.MaxLeftLevel > 0 And hdr.MaxLeftLevel >= hdr.MaxRightLevel Then
                scaleFactor = Short.MaxValue / hdr.MaxLeftLevel
            ElseIf hdr.MaxRightLevel > 0 And hdr.MaxRightLevel > hdr.MaxLeftLevel Then
                scaleFactor = Short.MaxValue / hdr.MaxRightLevel
            End If
        Else
            'Not autoscale
            If _DisplayScaleFactor > 0 AndAlso _DisplayScaleFactor <> 1 Then
                'Nothing needs to be done for default scale factor of 1. Otherwise,
                scaleFactor = _DisplayScaleFactor
            End If
        End If

        If numberAudioSamples <= 0 Then numberAudioSamples = hdr.AudioNumberSamples
        Dim channels = hdr.AudioChannels

        ' Caps the gain at 65000.
        If scaleFactor > 65000 Then scaleFactor = 65000
        Dim numberPeakSamples As Long = peak.ConvertAudioSampleIndexToPeakSampleIndex(numberAudioSamples)

        'Number of samples in each block, rounded DOWN, assuming at least 1
        Dim sampleOffset As Long = Math.Max(1, Int(numberPeakSamples / Math.Max(1, bounds.Width - leftOffset)))
        Dim currStartAudioSample As Long = startAudioSample
        Dim currNumberAudioSamples As Long = numberAudioSamples

        ' Snaps the start back to a multiple of sampleOffset, so the same block boundaries are
        ' used whatever start is requested.
        If sampleOffset > 1 Then
            'Each block is padded to be at the start of a peak block boundary.
            Dim currStartPeakSample As Long = peak.ConvertAudioSampleIndexToPeakSampleIndex(currStartAudioSample)
            currStartPeakSample -= (currStartPeakSample Mod sampleOffset)
            currStartAudioSample = peak.ConvertPeakSampleIndexToAudioSampleIndex(currStartPeakSample)
        End If

        ' A start before sample 0 is clipped to 0, and the count is shortened by the same amount.
        ' blockPadded then shifts the drawing right.
        If currStartAudioSample < 0 Then
            blockPadded = True
            currNumberAudioSamples += currStartAudioSample
            currStartAudioSample = 0
        End If

        If Not peak.GetSamples(currStartAudioSample, currNumberAudioSamples, leftSamples) Then Return False

        ' / is floating division, so assigning to Long rounds rather than truncates.
        Dim numSamplesPerChannel As Long = leftSamples.Count / channels


        ' Blank width for the span before sample 0, in peak units. E.g. 250 of 1000 peak samples
        ' on an 800 px bitmap gives 200 px.
        If blockPadded Then
            Dim numSamplesAt1SampleRate = peak.ConvertAudioSampleIndexToPeakSampleIndex(numberAudioSamples)
            leftOffset = bounds.Width * peak.ConvertAudioSampleIndexToPeakSampleIndex(-startAudioSample) _
                            / numSamplesAt1SampleRate
        End If

        'I have the data, so can start drawing.
        Dim pt As New Point
        pt.X = leftOffset


        ' Normal draws from a baseline at mid height; Single draws from the bottom edge.
        If drawType = DrawWaveTypeEnum.Normal Then
            verticalCentrePx = bounds.Height / 2
            pt.Y = bounds.Top + verticalCentrePx
        Else
            pt.Y = bounds.Top + bounds.Height
        End If
        points.Add(pt)

        'Render pixels in the max display for each waveform
        Dim numBlocks As Long = numSamplesPerChannel / sampleOffset

        'Upper representative samples for [non-padded] left and right channels
        Dim sam As Long = 0
        For iBlock As Long = 1 To numBlocks
            Dim r As Integer = 0
            For sampleCount As Long = 0 To sampleOffset - 1
                For channelCount = 1 To channels
                    ' Exit For leaves only the channel loop. Later sample passes also exit at
                    ' once, so no index past the end is read.
                    If sam >= leftSamples.Count Then Exit For
                    ' Widened before Abs because -32768 has no positive Short value; it becomes
                    ' 32768 here.
                    Dim val As Long = Math.Abs(CInt(leftSamples(sam)))
                    If val > r Then r = CInt(ToRange(val, 0, Int32.MaxValue))
                    sam += 1
                Next
            Next
            pt = New Point()
            ' Blocks spread evenly over the width after leftOffset, with block 1 at leftOffset.
            pt.X = leftOffset + CDbl(iBlock - 1) / numBlocks * (bounds.Width - leftOffset)
            ' 32767 is full scale. In Normal mode, r = 16384 at scale 1 lands a quarter of the
            ' height from the top.
            r = CInt(r * scaleFactor)
            If drawType = DrawWaveTypeEnum.Normal Then
                pt.Y = bounds.Top + verticalCentrePx * (1 - (r / 32767))
            Else
                pt.Y = bounds.Top + bounds.Height * (1 - (r / 32767))
            End If
            points.Add(pt)
        Next

        'Done heavy lifting so can free up the original object
        peak = Nothing

        'Close the polygon
        pt = New Point()
        pt.X = bounds.Width
        If drawType = DrawWaveTypeEnum.Normal Then
            pt.Y = bounds.Top + verticalCentrePx
        Else
            pt.Y = bounds.Top + bounds.Height
        End If
        points.Add(pt)

        With renderObjs

            'Draw the image
            Dim renderTarget As RenderTargetBitmap = Nothing

            If _UseWpfRenderer Then
                Dim geom = New StreamGeometry

                Using ctx = geom.Open()
                    ' The figure is filled and closed, so the edge back to points(0) is implied.
                    ctx.BeginFigure(points(0), True, True)
                    For pointItem As Integer = 1 To points.Count - 1
                        ctx.LineTo(points.Item(pointItem), True, True)
                    Next
                End Using

                geom.Freeze()

                'Draw the geometry into the visual
                Using drawingContext = .WaveVisualContainer.RenderOpen()
                    drawingContext.DrawGeometry(_WaveformBrush, Nothing, geom)
                End Using

                ' At 96 DPI one device-independent unit is one pixel, so the render matches bounds
                ' pixel for pixel.
                renderTarget = New RenderTargetBitmap( _
                            CInt(bounds.Width), _
                            CInt(bounds.Height), _
                            96, 96, PixelFormats.Pbgra32)


                renderTarget.Render(.WaveVisualContainer)
                renderTarget.Freeze()
            End If

            'Now draw the bitmap locked data
            With .Bitmap
                If drawType = DrawWaveTypeEnum.Normal Then
                    If _UseWpfRenderer Then
                        ' Only the top half is copied. The lower half is produced by the crop and
                        ' flip below.
                        Dim r = New Int32Rect(0, 0, renderTarget.PixelWidth, CInt(renderTarget.PixelHeight / 2))
                        renderTarget.CopyPixels(r, .BackBuffer, .BackBufferStride * .PixelHeight, .BackBufferStride)
                    Else
                        'Reserve the memory for the array of points
                        Dim ptArr(points.Count * 2 - 1) As Integer
                        For pointItem As Integer = 0 To points.Count - 1
                            Dim ptItem = points(pointItem)
                            ptArr(pointItem * 2) = CInt(ptItem.X)
                            ptArr(pointItem * 2 + 1) = CInt(ptItem.Y)
                        Next
                        Dim fillColor = _WaveformColor
                        ' WriteableBitmapEx takes the polygon as a flat x, y Integer array.
                        .FillPolygon(ptArr, fillColor)
                        ' Joins the first and last points, both on the centre line, so the
                        ' baseline is drawn even where the signal is silent.
                        .DrawLine(ptArr(0), ptArr(1), ptArr(ptArr.Count - 2), ptArr(ptArr.Count - 1), fillColor)
                    End If

                    ' The top half is cropped, flipped with FlipMode.Horizontal and blitted into
                    ' the lower half.
                    Dim sourceRect As New Rect(0, 0, .PixelWidth, .PixelHeight / 2)
                    Dim flipped = .Crop(sourceRect).Flip(WriteableBitmapExtensions.FlipMode.Horizontal)
                    Dim destRect As New Rect(bounds.Left, bounds.Top + sourceRect.Height, sourceRect.Width, sourceRect.Height)
                    .Blit(destRect, flipped, sourceRect)

                Else
                    If _UseWpfRenderer Then
                        Dim r = New Int32Rect(0, 0, renderTarget.PixelWidth, renderTarget.PixelHeight)
                        renderTarget.CopyPixels(r, .BackBuffer, .BackBufferStride * .PixelHeight, .BackBufferStride)
                    Else
                        'Reserve the memory for the array of points
                        Dim ptArr(points.Count * 2 - 1) As Integer
                        For pointItem As Integer = 0 To points.Count - 1
                            Dim ptItem = points(pointItem)
                            ptArr(pointItem * 2) = CInt(ptItem.X)
                            ptArr(pointItem * 2 + 1) = CInt(ptItem.Y)
                        Next
                        Dim fillColor = _WaveformColor
                        .FillPolygon(ptArr, fillColor)
                    End If
                End If
            End With

            Return True
        End With
    End Function

    ''' <summary>
    ''' Set through the property so the brush is built too. If DefaultColor equalled the field's
    ''' all-zero default, Equals would skip the setter and _WaveformBrush would stay Nothing.
    ''' </summary>
    Public Sub New()
        Me.WaveformColor = DefaultColor
    End Sub

    ''' <summary>
    ''' Maintains the required objects in memory for a single rendering thread to render
    ''' wave forms so that the object does not have to be recreated for each drawing and
    ''' run the risk of memory fragmentation due to repetitive garbage collection on large
    ''' objects.
    ''' </summary>
    Public Class RenderObjects

        ''' <summary>
        ''' The render method also recreates this container if it is set to Nothing later.
        ''' </summary>
        Public Sub New()
            Me.WaveVisualContainer = New DrawingVisual
        End Sub

        ''' <summary>
        ''' Defines the DrawingVisual that is used to contain the geometry when the
        ''' WPF renderer is used as opposed to the present bitmap function run.
        ''' </summary>
        ''' <remarks>A DrawingVisual is best used to blit into a bitmap. It
        ''' is recommended to do several blits to a WriteableBitmap 
        ''' rather than several BitmapSources.</remarks>
        Public Property WaveVisualContainer As DrawingVisual

        ''' <summary>
        ''' Gets or Sets the drawing target bitmap. This is accessed by the pointer
        ''' and pixel values are painted into it.
        ''' </summary>
        ''' <remarks>Pixel values are set and accessed directly through manipulating
        ''' the bitmap's backbuffer, which contains a pointer to the pixel memory block
        ''' The pointer property of the bitmap can be used for interop calls, e.g. as GDI
        ''' structures.
        ''' The use of a WriteableBitmap is a substitute for use of a WritePixels
        ''' call for a InteropBitmap</remarks>
        Public Property Bitmap As WriteableBitmap
    End Class

    ''' <summary>
    ''' Defines the draw type
    ''' </summary>
    Public Enum DrawWaveTypeEnum
        ''' <summary>
        ''' Draws the waveform centred vertically in the bitmap
        ''' </summary>
        Normal = 0
        ''' <summary>
        ''' Only draws the positive peak values for both channels from the
        ''' base of the bitmap, using the top ruler line as the 100% line
        ''' </summary>
        [Single] = 1
    End Enum

    ''' <summary>
    ''' Raised on whatever thread set the property.
    ''' </summary>
    Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
        RaiseEvent PropertyChanged(Me, New ComponentModel.PropertyChangedEventArgs(propName))
    End Sub

    Public Event PropertyChanged(sender As Object, e As ComponentModel.PropertyChangedEventArgs) Implements ComponentModel.INotifyPropertyChanged.PropertyChanged

End Class
