' Searches an audio file backwards, from its end or from an optional earlier time, for the last
' sample whose magnitude reaches a threshold, optionally after scaling by a gain factor, and
' reports that sample's time. Scan opens a reader, steps back one block at a time, reads each
' block as floats through NAudio's SampleChannel and checks it from its end toward its start. Each
' block raises ScanAudioProgressEvent with a shared args object whose Cancel flag ends the scan.
' The reader stays open until Dispose, and ThresholdPosition keeps the last result.
Imports System.Buffers
Imports System.IO
Imports NAudio.Wave
Imports NAudio.Wave.SampleProviders

Public Class AutoExtroCalculator
    Implements IDisposable

    Public Event ScanAudioProgressEvent(sender As Object, e As CopyAudioFileBase.ProgressCancelEventArgs)
    Protected _Filename As String
    Protected _Threshold As Double
    Protected _CustomGainScaleFactor As Double?
    Protected _FindBackwardsFrom As TimeSpan?
    Protected Sub New()
    End Sub

    Public Sub New(filename As String, threshold As Double, customGainScaleFactor As Double?, findBackwardsFrom As TimeSpan?)
        MyBase.New()
        _Filename = filename
        _Threshold = threshold
        _CustomGainScaleFactor = customGainScaleFactor
        _FindBackwardsFrom = findBackwardsFrom
    End Sub
    ''' <summary>
    ''' One args instance is reused for every progress event; handlers cancel by setting its Cancel,
    ''' which Scan checks after each block.
    ''' </summary>
    Protected ReadOnly _Args As New CopyAudioFileBase.ProgressCancelEventArgs(0)
    Private _Buffer() As Single
    Private _Reader As WaveStream
    Private disposedValue As Boolean
    Private _ThresholdPosition As TimeSpan?

    Public ReadOnly Property ThresholdPosition As TimeSpan?
        Get
            Return _ThresholdPosition
        End Get
    End Property

    ''' <summary>
    ''' Scans the file to find the threshold position
    ''' </summary>
    ''' <returns>Threshold position if found, otherwise null to indicate no position is found that exceeds the threshold volume</returns>
    Public Function Scan() As TimeSpan?
        _Args.ProgressPercentage = 0
        _Args.Cancel = False
        RaiseEvent ScanAudioProgressEvent(Me, _Args)
        Dim Advance As TimeSpan = TimeSpan.FromSeconds(1)
        _ThresholdPosition = Nothing
        Dim Length As Integer
        Dim Duration As TimeSpan
        Dim BlockTotal As Double
        Dim SampleChannel As SampleChannel
        Dim BytesPerSecond As Integer
        ' Releases the reader from any earlier Scan before opening a new one.
        _Reader?.Dispose()
        ' Opus input gets its duration from Length at 48000 per second per channel; other files go
        ' through Media Foundation. In both branches BytesPerSecond is also the number of floats
        ' read per block.
        If _Filename.ToLower.EndsWith(".opus") Then
            _Reader = New OpusWaveReader(_Filename)
            Duration = TimeSpan.FromSeconds(_Reader.Length / 48000 / _Reader.WaveFormat.Channels)
            BytesPerSecond = _Reader.WaveFormat.SampleRate
        Else
            _Reader = New MediaFoundationReader(_Filename, New MediaFoundationReader.MediaFoundationReaderSettings With {
                .RequestFloatOutput = False
            })
            Duration = TimeSpan.FromSeconds(_Reader.Length / _Reader.WaveFormat.AverageBytesPerSecond)
            BytesPerSecond = _Reader.WaveFormat.SampleRate * _Reader.WaveFormat.Channels
        End If
        SampleChannel = New SampleChannel(_Reader)
        ' A start time that is null, not positive, or at or past the total time makes the search
        ' start at the end of the file.
        If If(_FindBackwardsFrom?.Ticks > 0, False) Then
            If _FindBackwardsFrom < _Reader.TotalTime Then
                _Reader.CurrentTime = _FindBackwardsFrom.Value
            Else
                _Reader.Seek(0, SeekOrigin.End)
            End If
        Else
            _Reader.Seek(0, SeekOrigin.End)
        End If
        _Buffer = ArrayPool(Of Single).Shared.Rent(BytesPerSecond)
        ' The step size is fixed before the loop. For a 44100 Hz stereo Media Foundation file,
        ' BytesPerSecond is 88200, so each step moves back 176400 positions. A position below zero
        ' ends the search with no result.
        BlockTotal = Advance.TotalSeconds * BytesPerSecond * 2
        Dim LoopAdvance As TimeSpan = Advance
        Dim Position As Long = If(TypeOf _Reader Is OpusWaveReader, _Reader.Length, _Reader.Position)
DoNext:
        Position -= BlockTotal
        If Position < 0 Then GoTo ThresholdNotFound

        ' The Opus reader moves back one second from where it is, and Position serves only as the
        ' stop test; other readers seek to the absolute Position.
        If TypeOf _Reader Is OpusWaveReader Then
            _Reader.Seek(-LoopAdvance.Ticks, SeekOrigin.Current)
        Else
            _Reader.Seek(Position, SeekOrigin.Begin)
        End If
        Length = SampleChannel.Read(_Buffer, 0, BytesPerSecond)
        If Length = 0 Then GoTo ThresholdNotFound
        ' Walking each block from its end finds the latest loud sample first, which matches the
        ' backwards direction of the search.
        For I As Integer = Length - 1 To 0 Step -1
            Dim Current As Single = Math.Abs(_Buffer(I))
            If _CustomGainScaleFactor IsNot Nothing Then
                Current *= _CustomGainScaleFactor.Value
            End If
            If Current >= _Threshold Then
                _ThresholdPosition = _Reader.CurrentTime - MultimediaNAudioApi.TimeFrom(SampleChannel.WaveFormat, (Length - I) * 4) ' Length is in floats & number of floats x 4 give us bytes
                GoTo Finished
            End If
        Next
        Advance += TimeSpan.FromSeconds(1)
        ' The percentage is the seconds stepped back divided by the total duration, and Advance
        ' grows by one second per block.
        _Args.ProgressPercentage = ((Advance.TotalSeconds / Duration.TotalSeconds) * 100)
        RaiseEvent ScanAudioProgressEvent(Me, _Args)
        If _Args.Cancel Then
            GoTo Finished
        End If
        GoTo DoNext

ThresholdNotFound:

Finished:
        ' The rented buffer is returned whether the sample was found, not found or the scan was
        ' cancelled.
        ArrayPool(Of Single).Shared.Return(_Buffer)
        Return ThresholdPosition
    End Function

    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not disposedValue Then
            If disposing Then
                _Reader?.Dispose()
            End If

            disposedValue = True
        End If
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code. Put cleanup code in 'Dispose(disposing As Boolean)' method
        Dispose(disposing:=True)
        GC.SuppressFinalize(Me)
    End Sub
End Class
