' Turns the position reported by a WASAPI IAudioClock into TimeSpan values, optionally scaled by a
' playback rate and shifted by a start position and an offset. SetMFClock must run before any
' position query, since it supplies the clock and its frequency. Each position method re-reads the
' device position and converts it to 100-ns ticks through a shared helper, then applies rate and
' offsets. Close releases the COM clock.
Imports GaldeLio.Common6
Imports GaldeLio.Smx6.Wasapi

Public Class SmxClock
    Public Sub New(ByVal rate As Single)
        _rate = rate
    End Sub

    Public Sub SetMFClock(ByVal clock As IAudioClock)
        _clock = clock

        ' The frequency is the divisor that GetDevicePositionTicks uses to turn device units into
        ' seconds.
        _clock.GetFrequency(_clockFrequency)

        _offset = TimeSpan.Zero
        _startPosition = TimeSpan.Zero

        _devicePosition = 0
        _qpcPosition = 0
    End Sub

    Private Sub GetDevicePositionTicks()
        _clock.GetPosition(_devicePosition, _qpcPosition)

        ' Position divided by frequency gives seconds, and times 10,000,000 gives ticks; e.g.
        ' 96000 at 48000 Hz is 2 s, or 20,000,000 ticks.
        _devicePositionTicks = CULng(_devicePosition / _clockFrequency * 10000000.0)
    End Sub

    Public Function GetDevicePosition() As TimeSpan
        ' Note: If GetDevicePositionTicks were to be made public and not 
        ' used as part of the Position, set the rate adjust value passed to 
        ' GetOffsettedPosition to not rate adjust as GetOffsettedPosition
        ' was designed to be used in those cases

        GetDevicePositionTicks()

        Return TimeSpan.FromTicks(CLng(_devicePositionTicks))
    End Function

    Public Function GetRateAdjustedDevicePosition() As TimeSpan
        GetDevicePositionTicks()

        Dim position As TimeSpan

        If _rate = 1.0F Then
            position = TimeSpan.FromTicks(CLng(_devicePositionTicks))
        Else
            ' With rate 0.5, 20,000,000 ticks become 10,000,000 ticks, i.e. 1 s.
            position = TimeSpan.FromTicks(CLng(_devicePositionTicks * _rate))
        End If

        Return position
    End Function

    Public Function GetOffsettedPosition(ByVal rateAdjust As Boolean) As TimeSpan
        GetDevicePositionTicks()

        Dim position As ULong = _devicePositionTicks

        If rateAdjust Then
            position = CULng(position * _rate)
        End If

        ' E.g. a start of 5 s, a device position of 2 s and an offset of 1 s give 6 s.
        Return _startPosition + TimeSpan.FromTicks(CLng(position)) - _offset
    End Function

    Public Property Offset As TimeSpan
        Get
            Return _offset
        End Get
        Set(ByVal value As TimeSpan)
            _offset = value
        End Set
    End Property

    Public Sub SetOffset(ByVal offset As TimeSpan)
        _offset = offset
    End Sub

    Public Sub SetOffset(ByVal ticks As ULong)
        _offset = TimeSpan.FromTicks(CLng(ticks))
    End Sub

    Public Sub SetStartPosition(ByVal position As TimeSpan)
        _startPosition = position
    End Sub

    Public Sub SetStartPosition(ByVal ticks As ULong)
        _startPosition = TimeSpan.FromTicks(CLng(ticks))
    End Sub

    Public Sub Close()
        ___BRDebug.EnterMethod2(DebugMode.Trace, "", "Close", "D:\Developer\Repos\SmoothStream6\Smx6\SmxClock.vb", 91)
        ' After this the clock is released, so position queries need a new SetMFClock call.
        SmxMethods.FinalReleaseComObject(_clock, "_clock")
        ___BRDebug.ExitMethod2(DebugMode.Trace, "", "Close", "D:\Developer\Repos\SmoothStream6\Smx6\SmxClock.vb", 95)
    End Sub

    Private _clock As IAudioClock
    Private _clockFrequency As ULong
    Private _rate As Single = 1.0F
    Private _offset As TimeSpan
    Private _startPosition As TimeSpan
    Private _devicePosition As ULong
    Private _devicePositionTicks As ULong
    Private _qpcPosition As ULong
End Class
