' Decodes an Ogg Vorbis file with NVorbis into interleaved 32-bit IEEE float samples for NAudio.
' Length and Position are byte counts worked out from the reader's per-channel sample counts at 4
' bytes per value. CurrentTime and TotalTime pass straight through to the reader's time
' properties.
Imports System.Buffers
Imports System.Buffers.Binary
Imports System.Runtime.InteropServices
Imports NAudio.Wave
Imports NVorbis

Public Class OggWaveReader
    Inherits WaveStream

    Private _reader As VorbisReader

    Public Sub New(filename As String)
        _reader = New VorbisReader(filename)
        ' With ClipSamples on, decoded values are kept within the -1 to 1 float range.
        _reader.ClipSamples = True
        Dim format = WaveFormat.CreateIeeeFloatWaveFormat(_reader.SampleRate, _reader.Channels)
        _WaveFormat = format
    End Sub


    Private _WaveFormat As WaveFormat
    Public Overrides ReadOnly Property WaveFormat As WaveFormat
        Get
            Return _WaveFormat
        End Get
    End Property

    Public Overrides ReadOnly Property Length As Long
        Get
            Return _reader.TotalSamples * 4 * _reader.Channels
        End Get
    End Property

    Public Overrides Property Position As Long
        Get
            Return _reader.SamplePosition * 4 * _reader.Channels
        End Get
        Set(value As Long)
            ' Integer division turns a byte offset into a frame index. In stereo a frame is 8
            ' bytes, so 1000 bytes seeks to sample 125.
            _reader.SamplePosition = value \ (4 * _reader.Channels)
        End Set
    End Property

    Public Overrides Property CurrentTime As TimeSpan
        Get
            Return _reader.TimePosition
        End Get
        Set(value As TimeSpan)
            _reader.TimePosition = value
        End Set
    End Property

    Public Overrides ReadOnly Property TotalTime As TimeSpan
        Get
            Return _reader.TotalTime
        End Get
    End Property

    Public Overrides Function Read(buffer() As Byte, offset As Integer, count As Integer) As Integer
        ' Views the caller's bytes as floats without copying, so the decoder writes straight into
        ' buffer. ReadSamples reports how many float values it wrote, and multiplying by 4 gives
        ' bytes.
        Dim floatBuffer = MemoryMarshal.Cast(Of Byte, Single)(buffer.AsSpan(offset, count))
        Dim samplesRead = _reader.ReadSamples(floatBuffer)
        Return samplesRead * 4
    End Function


    ' To detect redundant calls
    Private disposedValue As Boolean

    ' IDisposable
    Protected Overrides Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                _reader?.Dispose()
            End If
        End If
        Me.disposedValue = True
        MyBase.Dispose(disposing)
    End Sub
End Class
