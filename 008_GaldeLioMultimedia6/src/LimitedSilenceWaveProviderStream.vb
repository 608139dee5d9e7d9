' Supplies a fixed number of bytes of silence as an NAudio wave stream in the given format, then
' reports end of stream. Position counts the bytes already handed out and is clamped between 0 and
' Length. Reset sets it back to 0 so the same silence can be read again.
Imports NAudio.Wave

Public Class LimitedSilenceWaveProviderStream
    Inherits WaveStream
    Implements IWaveProvider

    Private _format As WaveFormat
    Public Sub New(outFormat As WaveFormat, requiredBytes As UInt32)
        _format = outFormat
        _requiredBytes = requiredBytes
    End Sub

    Public Overrides ReadOnly Property WaveFormat As WaveFormat
        Get
            Return _format
        End Get
    End Property

    Private _requiredBytes As UInt32
    Public Overrides ReadOnly Property Length As Long
        Get
            Return _requiredBytes
        End Get
    End Property

    Private _readBytes As UInt32

    Public Overrides Property Position As Long
        Get
            Return _readBytes
        End Get
        Set(value As Long)
            _readBytes = Math.Max(Math.Min(value, _requiredBytes), 0)
        End Set
    End Property

    Public Sub Reset()
        _readBytes = 0
    End Sub
    ''' <summary>
    ''' Zeroes at most the bytes still left and returns how many it cleared. For example, with 1000
    ''' required and 900 already read, a request for 200 clears 100 bytes, returns 100 and leaves
    ''' Position at 1000, after which Read returns 0.
    ''' </summary>
    Public Overrides Function Read(buffer() As Byte, offset As Integer, count As Integer) As Integer
        Dim result As Integer
        If _readBytes = _requiredBytes Then
            'End of Stream
            result = 0
        ElseIf count <= 0 Then
            'We can't write anything; do nothing
            result = 0
        ElseIf count > _requiredBytes Then
            'Exceeded our allocated bytes
            result = _requiredBytes - _readBytes
            Array.Clear(buffer, offset, result)
            _readBytes = _requiredBytes
        ElseIf _readBytes + count > _requiredBytes Then
            'Read count would exceed allocated bytes
            Dim remaining As UInt32 = _requiredBytes - _readBytes
            Array.Clear(buffer, offset, remaining)
            _readBytes = _requiredBytes
            result = remaining
        Else
            'Read count bytes
            Array.Clear(buffer, offset, count)
            _readBytes += count
            result = count
        End If
        Return result
    End Function
End Class
