' Wraps a sample provider and drops leading audio until a frame reaches a threshold, then passes
' everything through unchanged. Read keeps pulling from the source and discards whole reads that
' stay below the threshold. It trims the first read that crosses it so the loud frame starts at
' the caller's offset, and after that returns source reads as they are. AutoTopTimeDiscarded adds
' up the skipped time.
Imports NAudio.Wave

Public Class AutoTopSampleProvider
    Implements ISampleProvider

    Private _aboveThreshold As Boolean
    Private _thresholdIndex As Integer, _floatsRead As Integer
    Private _sourceProvider As ISampleProvider
    Private _AutoTopTimeDiscarded As TimeSpan
    Private _Threshold As Single
    ''' <summary>
    ''' Time discarded to find the threshold. (Once the fade in threshold is found and the remainder written to the file.
    ''' </summary>
    ''' <returns></returns>
    Public ReadOnly Property AutoTopTimeDiscarded As TimeSpan
        Get
            Return _AutoTopTimeDiscarded
        End Get
    End Property

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Read uses SourceProvider, which the parameterless constructor leaves unset.
    ''' </summary>
    Public Sub New(sourceProvider As ISampleProvider, threshold As Single)
        MyBase.New()
        Me.SourceProvider = sourceProvider
        Me.Threshold = threshold
        _WaveFormat = sourceProvider.WaveFormat
    End Sub
    Public Property Threshold As Single
        Get
            Return _Threshold
        End Get
        Set(value As Single)
            _Threshold = value
        End Set
    End Property
    Public Property SourceProvider As ISampleProvider
        Get
            Return _sourceProvider
        End Get
        Set(value As ISampleProvider)
            _sourceProvider = value
            _WaveFormat = _sourceProvider.WaveFormat
        End Set
    End Property

    Private _WaveFormat As WaveFormat
    Public ReadOnly Property WaveFormat As WaveFormat Implements ISampleProvider.WaveFormat
        Get
            Return _WaveFormat
        End Get
    End Property

    Public Function Read(buffer() As Single, offset As Integer, count As Integer) As Integer Implements ISampleProvider.Read
        Dim Channels = _sourceProvider.WaveFormat.Channels
REDO:   _floatsRead = _sourceProvider.Read(buffer, offset, count)
        ' A zero-length source read is returned as 0 even if no threshold was found yet, which
        ' ends the stream.
        If _floatsRead = 0 OrElse _aboveThreshold Then GoTo FINISHED
        ' Each frame is tested on its first two floats; if either magnitude reaches the threshold,
        ' the float index of that frame is remembered.
        For I = 0 To _floatsRead - 2 Step Channels
            Dim IL = buffer(offset + I), IR = buffer(offset + I + 1)

            If Math.Abs(IL) >= _Threshold OrElse Math.Abs(IR) >= _Threshold Then
                _thresholdIndex = I : _aboveThreshold = True
                GoTo IAFT
            End If
        Next
        ' The time is floats × 4 bytes divided by the source's bytes per second: 8820 floats at
        ' 352800 bytes per second add 0.1 s.
        _AutoTopTimeDiscarded += TimeSpan.FromSeconds((_floatsRead * 4) / _sourceProvider.WaveFormat.AverageBytesPerSecond)
        GoTo REDO
IAFT:   ' Above Fade In Threshold
        _floatsRead -= _thresholdIndex
        _AutoTopTimeDiscarded += TimeSpan.FromSeconds((_thresholdIndex * 4) / _sourceProvider.WaveFormat.AverageBytesPerSecond)
        ' Moves the remaining floats down to offset; BlockCopy counts bytes, hence the ×4. With
        ' 100 floats read and the hit at index 6, 94 floats are returned, starting with the hit
        ' frame.
        System.Buffer.BlockCopy(buffer, (offset + _thresholdIndex) * 4, buffer, offset * 4, _floatsRead * 4)
FINISHED:
        Return _floatsRead
    End Function
End Class
