Imports NAudio.Wave

Namespace Multimedia6
    ''' <summary>
    ''' Audio the tests make themselves: interleaved float samples read out as an ISampleProvider.
    ''' </summary>
    Friend Class FloatArraySampleProvider
        Implements ISampleProvider

        Private ReadOnly _samples As Single()
        Private _position As Integer

        Public Sub New(sampleRate As Integer, channels As Integer, samples As Single())
            WaveFormat = WaveFormat.CreateIeeeFloatWaveFormat(sampleRate, channels)
            _samples = samples
        End Sub

        Public ReadOnly Property WaveFormat As WaveFormat Implements ISampleProvider.WaveFormat

        Public Function Read(buffer() As Single, offset As Integer, count As Integer) As Integer Implements ISampleProvider.Read
            Dim n = Math.Min(count, _samples.Length - _position)
            Array.Copy(_samples, _position, buffer, offset, n)
            _position += n
            Return n
        End Function

        ''' <summary>
        ''' Stereo frames: silentFrames of zero, then loudFrames of the given level on both channels.
        ''' </summary>
        Public Shared Function QuietThenLoud(silentFrames As Integer, loudFrames As Integer, level As Single) As Single()
            Dim samples((silentFrames + loudFrames) * 2 - 1) As Single
            For i = silentFrames * 2 To samples.Length - 1
                samples(i) = level
            Next
            Return samples
        End Function

        ''' <summary>
        ''' A stereo sine on both channels.
        ''' </summary>
        Public Shared Function Sine(sampleRate As Integer, frames As Integer, frequency As Double, amplitude As Single, Optional silentFrames As Integer = 0) As Single()
            Dim samples((silentFrames + frames) * 2 - 1) As Single
            For f = 0 To frames - 1
                Dim v = CSng(amplitude * Math.Sin(2 * Math.PI * frequency * f / sampleRate))
                samples((silentFrames + f) * 2) = v
                samples((silentFrames + f) * 2 + 1) = v
            Next
            Return samples
        End Function
    End Class
End Namespace
