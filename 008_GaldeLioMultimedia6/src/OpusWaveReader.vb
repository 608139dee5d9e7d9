' Decodes an Opus file to 16-bit PCM at 48 kHz for NAudio through the handle-based
' OpusAudio.OpusApi wrapper. The constructor creates a handle, opens the file, then reads the
' header, sample count and bit rate; at the first failure it releases the handle and throws
' IOException. Each later call passes the handle in _opusApi. Close, which Dispose also calls,
' closes the file and destroys the handle. Length is in bytes, while SampleCount and the seek
' calls work in samples.
Imports System.IO
Imports NAudio.Wave

Public Class OpusWaveReader
    Inherits WaveStream
    Implements IDisposable

    ''' <summary>
    ''' Positive while a handle is live, and set to 0 once released so Close runs its cleanup only
    ''' once.
    ''' </summary>
    Private _opusApi As Integer

    Private _filename As String
    Private _duration As TimeSpan

    ''' <summary>
    ''' Throws <see cref="IOException"/> if libopusfile could not be initialised or 
    ''' if the file could not be opened or reading the header failed.
    ''' </summary>
    ''' <param name="filename"></param>
    Public Sub New(filename As String)
        _opusApi = OpusAudio.OpusApi.CreateApi()
        If _opusApi <= 0 Then
            Throw New IOException("Could not initialise Opus audio: " & OpusAudio.OpusApi.GetErrorDescription(_opusApi))
        End If

        Dim r As OpusAudio.OpusApi.OpusErrorCodeEnum = OpusAudio.OpusApi.OpenFile(_opusApi, filename)
        If r <> OpusAudio.OpusApi.OpusErrorCodeEnum.OK Then
            ' The file never opened, so only DestroyApi is needed here. After this point Close
            ' does both steps.
            OpusAudio.OpusApi.DestroyApi(_opusApi)
            _opusApi = 0
            Throw New IOException($"Could not open file '{filename}': {r}")
        End If

        Dim header As New OpusAudio.OpusApiHeader
        r = OpusAudio.OpusApi.GetHeader(_opusApi, header)

        If r <> OpusAudio.OpusApi.OpusErrorCodeEnum.OK Then
            Me.Close()
            Throw New IOException($"Could not read header of file '{filename}': {r}")
        End If

        Dim sc As Int64
        r = OpusAudio.OpusApi.GetSampleCount(_opusApi, sc)
        If r <> OpusAudio.OpusApi.OpusErrorCodeEnum.OK Then
            Me.Close()
            Throw New IOException($"Could not read length of file '{filename}': {r}")
        End If
        _SampleCount = sc
        ' Two bytes per sample per channel, so 480000 samples in stereo give 1920000 bytes.
        _Length = sc * 2 * header.ChannelCount

        r = OpusAudio.OpusApi.GetBitRate(_opusApi, _ActualBitRate)
        If r <> OpusAudio.OpusApi.OpusErrorCodeEnum.OK Then
            Me.Close()
            Throw New IOException($"Could not get bit rate of file '{filename}': {r}")
        End If
        ' Divides by 1024, not 1000, so 131072 gives 128.
        _BitRateKbps = _ActualBitRate / 1024

        _WaveFormat = New WaveFormat(48000, header.ChannelCount)

        ' Seconds at 48 kHz times 10 million ticks per second, so 480000 samples give 10 s, or
        ' 100000000 ticks.
        _duration = New TimeSpan(_SampleCount / 48000 * 1E+07)
        _filename = filename
    End Sub

    Private _ActualBitRate As Integer
    Private _BitRateKbps As Integer

    Private _WaveFormat As WaveFormat
    Public Overrides ReadOnly Property WaveFormat As WaveFormat
        Get
            Return _WaveFormat
        End Get
    End Property

    Private _Length As Long
    Public Overrides ReadOnly Property Length As Long
        Get
            Return _Length
        End Get
    End Property

    Private _SampleCount As UInt64
    Public ReadOnly Property SampleCount As UInt64
        Get
            Return _SampleCount
        End Get
    End Property

    Public ReadOnly Property ActualBitRate As Integer
        Get
            Return _ActualBitRate
        End Get
    End Property

    Public ReadOnly Property BitRateKbps As Integer
        Get
            Return _BitRateKbps
        End Get
    End Property

    Public Overrides Property Position As Long
        Get
            Dim filePosition As Int64
            Dim r = OpusAudio.OpusApi.GetFilePosition(_opusApi, filePosition)
            If r <> OpusAudio.OpusApi.OpusErrorCodeEnum.OK Then Throw New IOException($"Could not get position of file '{_filename}': {r}")

            Return filePosition
        End Get
        Set(value As Long)
            ' Halves the value before SeekFile, treating it as a byte offset of 16-bit samples.
            ' The getter, by contrast, returns GetFilePosition's value unscaled.
            Dim pos As Double = value / 2
            Dim r = OpusAudio.OpusApi.SeekFile(_opusApi, pos)

            If r <> OpusAudio.OpusApi.OpusErrorCodeEnum.OK Then
                Throw New IOException($"Could not seek to {value} samples in file '{_filename}': {r}")
            End If
        End Set
    End Property

    Public Overrides Property CurrentTime As TimeSpan
        Get
            Return TimeSpan.FromSeconds(Me.Position / Me.SampleCount * _duration.TotalSeconds)
        End Get

        Set(value As TimeSpan)
            value = ToRange(value, TimeSpan.Zero, _duration)
            ' After ToRange with zero and the duration as bounds, the time is scaled to samples
            ' and doubled, and the Position setter halves it again. For example, 5 s of a 10 s,
            ' 480000-sample file gives 480000, then a seek to sample 240000.
            Me.Position = value.TotalSeconds / _duration.TotalSeconds * Me.SampleCount * 2
        End Set
    End Property

    Public Overrides ReadOnly Property TotalTime As TimeSpan
        Get
            Return _duration
        End Get
    End Property

    ''' <summary>
    ''' Marked Obsolete with error True, so any use fails to compile; the getter only returns
    ''' Nothing.
    ''' </summary>
    <Obsolete("Causes GPF faults - Use MultimediaMethods.WriteMetadataWithTagLib instead", True)>
    Public ReadOnly Property Metadata As Dictionary(Of String, String)
        Get
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Treats offset as TimeSpan ticks, not bytes, and converts a fraction of the duration to a
    ''' sample index. With a 10 s, 480000-sample file, Begin with 25000000 ticks seeks to sample
    ''' 120000. An offset past the duration returns -1 without seeking.
    ''' </summary>
    Public Overrides Function [Seek](offset As Long, origin As SeekOrigin) As Long
        Dim r As OpusAudio.OpusApi.OpusErrorCodeEnum
        Select Case origin
            Case SeekOrigin.Begin
                If offset > _duration.Ticks Then
                    Return -1
                End If
                Dim samples As Int64 = (offset / _duration.Ticks) * Me.SampleCount

                r = OpusAudio.OpusApi.SeekFile(_opusApi, samples)
            Case SeekOrigin.Current
                ' Current adds the offset in ticks to the present time before converting to
                ' samples.
                Dim samples As Int64 = ((Me.CurrentTime.Ticks + offset) / _duration.Ticks) * Me.SampleCount

                r = OpusAudio.OpusApi.SeekFile(_opusApi, samples)
            Case SeekOrigin.End
                Dim temp = offset / _duration.Ticks * Me.SampleCount
                Dim samples As Int64 = Me.SampleCount - temp
                ' End counts back from the last sample. A negative offset would land past the end,
                ' so the position is returned unchanged; an offset of 0 is moved to the final
                ' sample.
                If samples > Me.SampleCount Then
                    Return Me.Position
                End If

                If samples = Me.SampleCount Then
                    samples = Me.SampleCount - 1
                End If

                r = OpusAudio.OpusApi.SeekFile(_opusApi, samples)
        End Select

        If r <> OpusAudio.OpusApi.OpusErrorCodeEnum.OK Then Throw New InvalidOperationException(r.ToString)

        Return Me.Position
    End Function

    ''' <summary>
    ''' Returns bytes read. Divide by two to get number of samples. 
    ''' </summary>
    Public Overrides Function Read(buffer() As Byte, offset As Integer, count As Integer) As Integer
        ' Decodes into a temporary Int16 array of count/2 entries, so 4096 bytes give 2048.
        ' ReadFileEx's length is counted in Int16 values and is doubled to copy and return bytes;
        ' a non-positive length skips the copy.
        Dim shorts(0 To (count / 2) - 1) As Int16
        Dim readCount As Integer
        Dim len = OpusAudio.OpusApi.ReadFileEx(_opusApi, shorts, shorts.Length, readCount)

        If len > 0 Then
            System.Buffer.BlockCopy(shorts, 0, buffer, offset, len * 2)
        End If

        Return len * 2
    End Function

    ''' <summary>
    ''' Fills the caller's Int16 array directly and returns ReadFileEx's length without converting
    ''' it to bytes.
    ''' </summary>
    Public Function ReadShorts(buffer() As Int16, count As Int32) As Integer
        Dim read As Integer
        Dim len = OpusAudio.OpusApi.ReadFileEx(_opusApi, buffer, count, read)

        Return len
    End Function

    Public Overrides Sub Close()
        If _opusApi > 0 Then
            OpusAudio.OpusApi.CloseFile(_opusApi)
            OpusAudio.OpusApi.DestroyApi(_opusApi)
            _opusApi = 0
        End If
        MyBase.Close()
    End Sub

    ' To detect redundant calls
    Private disposedValue As Boolean

    ' IDisposable
    Protected Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                Me.Close()
            End If
        End If
        Me.disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code. Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
    End Sub
End Class
