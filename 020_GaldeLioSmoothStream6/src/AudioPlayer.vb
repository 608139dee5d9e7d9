' Defines the player's status and open-result enums, its event handler signatures, and a private
' async routine that fades the current engine's volume scale factor toward a target. The ramp
' reads the engine's current scale factor, changes it linearly once every 50 ms, and stops early
' when `_rampCloseCanceller` is cancelled or when `_LastOpenedFileCounter` no longer equals
' `_OpenedFileCounter`.
Imports System.Threading

Partial Public Class AudioPlayer
    Implements IPlayerCallback
    Implements ComponentModel.INotifyPropertyChanged, IDisposable

    Public Enum OpenAudioResultEnum
        Ok = 0
        GeneralFailure = 1
        NoParams = 2
        FileNotFound = 3
        EngineFailedToOpenFile = 4
        Timeout = 5
        ''' <summary>
        ''' Complete has the same value as Ok, so the two compare equal.
        ''' </summary>
        Complete = Ok
        WaveDeviceDisabled = 6
    End Enum

    Public Enum SmxVersionEnum
        Smx6 = 6
        ''' <summary>
        ''' Both aliases share the value 6 with Smx6.
        ''' </summary>
        Version6 = Smx6
        SmxVersion6 = Smx6
    End Enum

    Public Enum StatusEnum
        Closed = 0
        Open = 16
        Cued = 32
        Paused = 48
        Playing = 64
    End Enum

    Public Delegate Sub AudioEndReachedEventEventHandler(sender As AudioPlayer, e As EventArgs)
    Public Delegate Sub ConnectionStateChangedEventHandler(sender As AudioPlayer, newState As Smx6.ISmxSourceReader.ConnectionStateEnum)
    Public Delegate Sub CurrentVolumeChangedEventEventHandler(sender As AudioPlayer, e As VolumeChangedEventArgs)
    Public Delegate Sub CurrentVolumeScaleFactorChangedEventHandler(sender As AudioPlayer, e As VolumeScaleFactorChangedEventArgs)
    Public Delegate Sub EngineTypeChangedEventEventHandler()
    Public Delegate Sub LevelChangedEventEventHandler(sender As AudioPlayer, e As Multimedia6.LevelChangedEventArgs)
    Public Delegate Sub LoopActivatedEventEventHandler(sender As AudioPlayer, e As LoopEventArgs)
    Public Delegate Sub LoopCompletedEventEventHandler(sender As AudioPlayer, e As LoopEventArgs)
    Public Delegate Sub LoopDiscardedEventEventHandler(sender As AudioPlayer, e As LoopEventArgs)
    Public Delegate Sub LoopRestartEventEventHandler(sender As AudioPlayer, e As LoopEventArgs)
    Public Delegate Sub PlayerErrorEventHandler(sender As Object, e As PlayerErrorEventArgs)
    Public Delegate Sub PositionChangedEventEventHandler(sender As AudioPlayer, e As PositionChangedEventArgs)
    Public Delegate Sub PositionNotifyEventEventHandler(sender As AudioPlayer, e As PositionNotifyEventArgs)
    Public Delegate Sub StatusChangeEventEventHandler(sender As Object, newStatus As StatusEnum)
    Public Delegate Sub StreamMetadataChangedEventHandler(sender As AudioPlayer, metadata As List(Of Tuple(Of String, String)))
    Public Delegate Sub VolumeChangeNotifyEventEventHandler(sender As Object, e As VolumeNotifyEventArgs)

    Private Async Function RampCurrentVolumeScaleFactor(TargetVolumeScaleFactor As Double, RampTime As TimeSpan) As Task

        Dim StartVolume As Double = Me._CurrentEngine.VolumeScaleFactor
        ' One step per 50 ms, rounded up: 1000 ms gives 20 steps and 120 ms gives 3; a zero or
        ' negative time gives fewer than 1, so the clamp below sets the target in a single step.
        Dim nrSteps As Integer = CInt(Math.Ceiling(RampTime.TotalMilliseconds / 50))

        If nrSteps < 1 Then
            nrSteps = 1
        End If

        ' With a start of 1.0, a target of 0.0 and 20 steps, each step changes the value by -0.05.
        Dim vstep As Double = (TargetVolumeScaleFactor - StartVolume) / nrSteps
        For i As Integer = 1 To nrSteps
            ' Cancellation is checked before each write, so a cancelled ramp leaves the volume at
            ' the last value it set.
            If _rampCloseCanceller.IsCancellationRequested Then
                Exit For
            End If
            Dim newVolumeScaleFactor = StartVolume + (vstep * i)
            ' Clamping keeps floating-point rounding from going past the target in either
            ' direction.
            If vstep > 0 Then
                If newVolumeScaleFactor > TargetVolumeScaleFactor Then
                    newVolumeScaleFactor = TargetVolumeScaleFactor
                End If
            Else
                If newVolumeScaleFactor < TargetVolumeScaleFactor Then
                    newVolumeScaleFactor = TargetVolumeScaleFactor
                End If

            End If
            Me._CurrentEngine.VolumeScaleFactor = newVolumeScaleFactor
            Await Task.Delay(50)
            ' Checked after the delay, so a counter change stops the ramp before the next write
            ' but after the step already applied.
            If _LastOpenedFileCounter <> _OpenedFileCounter Then
                AppendToSsDebugFile("AudPlay", _PlayerReference, "Exit ramp operation as file has changed during ramp", DebugMode.Error, DebugIndent.Level0)
                Exit For
            End If
        Next


    End Function

End Class
