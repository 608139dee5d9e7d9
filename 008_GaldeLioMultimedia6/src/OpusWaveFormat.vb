Imports System.Reflection
Imports NAudio.Wave

''' <summary>
''' BlockAlign assumes 16-bit samples, so stereo gives 4. bitRate is in kbps: 128 gives
''' AverageBytesPerSecond 16000.
''' </summary>
Public Class OpusWaveFormat
    Inherits WaveFormat

    Public Sub New(ByVal sampleRate As Integer, ByVal channels As Integer, ByVal bitRate As Integer)
        MyBase.New(sampleRate, channels)
        Me.BitRate = bitRate
        ' VB division yields a Double that is converted back to Integer, so 96 kbps gives 12000.
        Me.AverageBytesPerSecond = bitRate * 1000 / 8
        Me.BlockAlign = 2 * channels
        ' Sets the base class's protected tag, so callers holding a WaveFormat reference see the
        ' Opus value.
        waveFormatTag = CType(OpusFormatEncodingEnum.Opus, WaveFormatEncoding)
        ' These properties hide the base ones rather than override them, so reflection copies the
        ' value into the base private field to keep the base property in step.
        GetType(WaveFormat).GetField("averageBytesPerSecond", BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(Me, Me.AverageBytesPerSecond)
    End Sub
    Public ReadOnly Property BlockAlign As Integer
    Public ReadOnly Property AverageBytesPerSecond As Integer

    Public ReadOnly Property Encoding As OpusFormatEncodingEnum = OpusFormatEncodingEnum.Opus

    Public ReadOnly Property ExtraSize As Integer = 0

    Public ReadOnly Property BitsPerSample As Integer = 16

    ''' <summary>
    ''' Changing this after construction leaves AverageBytesPerSecond unchanged.
    ''' </summary>
    Public Property BitRate As Integer

    Public Enum OpusFormatEncodingEnum As Integer
        Opus = 32323
    End Enum
End Class
