Option Explicit On
Option Strict On
Option Infer Off

Imports NAudio.Wave

'==============================================================================================================================================================================================================================================================================================
''' <summary>
''' Provides extensions and utility functions related to the NAudio library.
''' </summary>
''' <remarks>
''' This module contains functions to work with NAudio.
''' The functions are intended to extend the capabilities of NAudio by providing specific functionality as required by the project.
''' </remarks>
'==============================================================================================================================================================================================================================================================================================
Public Module MultimediaNAudioApi

    ''' <summary>
    ''' Converts a given TimeSpan to byte length based on the provided WaveFormat.
    ''' </summary>
    ''' <param name="format">The WaveFormat used for conversion.</param>
    ''' <param name="time">The TimeSpan to convert.</param>
    ''' <returns>Returns the length in bytes as an integer.</returns>
    ''' <remarks>
    ''' It takes into account the average bytes per second and block align BlockAlign of the given format.
    ''' </remarks>
    <System.Runtime.CompilerServices.Extension()>
    Public Function ToBytes(ByVal format As WaveFormat, ByVal time As TimeSpan) As Integer

        ' Seconds times AverageBytesPerSecond, then cut back to a whole BlockAlign so the count
        ' never ends inside a sample frame. Example: 0.123 s at 176400 B/s with BlockAlign 4 gives
        ' 21697.2, minus 1.2, which is 21696.
        Dim nTemp As Double
        nTemp = (time.TotalSeconds * format.AverageBytesPerSecond)
        ' CInt throws OverflowException above Integer.MaxValue bytes, which is about 12174 s at
        ' 176400 B/s. A negative time keeps its sign through Mod, so it rounds toward zero.
        Return CInt(nTemp - (nTemp Mod format.BlockAlign))

    End Function

    ''' <summary>
    ''' Converts byte length to TimeSpan based on the provided WaveFormat.
    ''' </summary>
    ''' <param name="format">The WaveFormat used for conversion.</param>
    ''' <param name="bytes">The length in bytes to convert.</param>
    ''' <returns>Returns the time in TimeSpan format.</returns>
    ''' <remarks>
    ''' It takes into account the average bytes per second and block align BlockAlign of the given format.
    ''' </remarks>
    <System.Runtime.CompilerServices.Extension()>
    Public Function TimeFrom(ByVal format As WaveFormat, ByVal bytes As Long) As TimeSpan

        ' Plain division at 10,000,000 ticks per second, with no block rounding. Example: 88200
        ' bytes at 176400 B/s is 0.5 s, or 5,000,000 ticks.
        Return TimeSpan.FromTicks(CLng((bytes / format.AverageBytesPerSecond) * 10000000))

    End Function

    ''' <summary>
    ''' Rounds off the given TimeSpan to the nearest alignment block using the specified WaveFormat.
    ''' </summary>
    ''' <param name="ts">The TimeSpan to adjust.</param>
    ''' <param name="format">The WaveFormat used for adjusting the TimeSpan.</param>
    ''' <returns>Returns the adjusted TimeSpan.</returns>
    ''' <remarks>
    ''' It considers the average bytes per second and block align BlockAlign of the given format to ensure the TimeSpan aligns to full data blocks in the audio stream.
    ''' </remarks>
    <Runtime.CompilerServices.Extension()> _
    Public Function ToBlockAlign(ts As TimeSpan, format As NAudio.Wave.WaveFormat) As TimeSpan

        ' Int floors the byte count first, so for positive spans the result never exceeds the
        ' input. Example: 0.123 s at 176400 B/s, BlockAlign 4, gives 21697, then 21696 bytes, then
        ' 1,229,932 ticks.
        Dim nTemp As Double = Int(ts.TotalSeconds * format.AverageBytesPerSecond)
        Return TimeSpan.FromTicks(CLng((nTemp - nTemp Mod format.BlockAlign) / format.AverageBytesPerSecond * 10000000))

    End Function

End Module
