Imports NAudio.Wave
Imports NAudio.CoreAudioApi
Imports GaldeLio.Multimedia6
Imports System.Threading

Namespace AudioMonitorCore6
Partial Public Class AudioMonitorLoopbackCapture
    Inherits AudioMonitorBase

    Private Sub New()
        ' Leave it before a real setting is initialized. Just to make sure nobody else calls it.
    End Sub

    Public Sub New(ByVal settings As AudioMonitorSettings)
        Me.Settings = settings
    End Sub

    Private WithEvents _WasapiCapture As WasapiLoopbackCapture
    Private _LoopBackSilentPlayer As WasapiOut

    Private _AudioMeter As AudioMeterInformation

    ''' <summary>
    ''' The buffer is never read. This event only sets the pace, and the levels come from the device
    ''' meter's per-channel peaks.
    ''' </summary>
    Private Sub _WasapiCapture_DataAvailable(sender As Object, e As WaveInEventArgs) Handles _WasapiCapture.DataAvailable

        'We ignore the size completely as the Loopback capture system always transmits in 32 bit floating points

        If _AudioMeter IsNot Nothing Then

            With _AudioMeter.PeakValues

                Dim LeftPeakValue As Single
                Dim RightPeakValue As Single

                If .Count >= 1 Then LeftPeakValue = Math.Abs(.Item(0))

                If .Count >= 2 Then

                    RightPeakValue = Math.Abs(.Item(1))

                Else

                    ' A one-channel device copies the left peak to the right so both sides move.
                    ' With no channels, both stay at zero.
                    RightPeakValue = LeftPeakValue

                End If

                ' Meter peaks run from 0 to 1 and are scaled to 0 to 100, so a peak of 0.42
                ' becomes 42.
                Dim NewPeak As New LevelsStructure(100 * LeftPeakValue, 100 * RightPeakValue)

                SetNewLevels(NewPeak)

            End With

        End If

    End Sub

    Protected Overrides Function DoStartupWork() As Boolean

        'First we clean up last results

        If _WasapiCapture IsNot Nothing Then

            _WasapiCapture.StopRecording()
            Thread.Sleep(250)
            _WasapiCapture.Dispose()
            _WasapiCapture = Nothing

        End If

        If _LoopBackSilentPlayer IsNot Nothing Then

            _LoopBackSilentPlayer.Stop()
            _LoopBackSilentPlayer.Dispose()
            Thread.Sleep(250)
            _LoopBackSilentPlayer = Nothing

        End If

        'Now we set a new capture up

        Try

            Dim DeviceToCapture As MMDevice = Nothing

            Try

                ' A failure here leaves no device, so without a configured ID startup returns
                ' False.
                DeviceToCapture = WasapiLoopbackCapture.GetDefaultLoopbackCaptureDevice()

            Catch ex As Exception


            End Try

            ' A configured device ID takes precedence over the default. If no active playback
            ' device matches it, ignoring case, startup fails and does not fall back to the
            ' default.
            If Not String.IsNullOrWhiteSpace(Settings.Source.LoopbackCaptureDeviceId) Then

                'Enumerate the active playback devices
                Using MMDevices As New MMDeviceEnumerator

                    Dim SearchedDevice As MMDevice = MMDevices.EnumerateAudioEndPoints(DataFlow.Render, DeviceState.Active) _
                    .FirstOrDefault(Function(d As MMDevice) d.ID.Equals(Settings.Source.LoopbackCaptureDeviceId, StringComparison.InvariantCultureIgnoreCase))

                    If SearchedDevice Is Nothing Then

                        Return False

                    Else

                        DeviceToCapture = SearchedDevice

                    End If

                End Using

            End If

            If DeviceToCapture IsNot Nothing Then


                'WASAPI loopback doesn't send any notifications if the play system is silent, so we need to push some silence to the loopbak system to make it work
                _LoopBackSilentPlayer = New WasapiOut(DeviceToCapture, AudioClientShareMode.Shared, True, 100)

                With _LoopBackSilentPlayer
                    'Infinite length silence
                    .Init(New SilenceProvider(_LoopBackSilentPlayer.OutputWaveFormat))
                    .Play()
                End With

                'Now the device is running with loopback capture recording
                _WasapiCapture = New WasapiLoopbackCapture(DeviceToCapture)
                ' The meter comes from the captured device, so the peaks describe the same
                ' endpoint that is recorded.
                _AudioMeter = DeviceToCapture.AudioMeterInformation

                With _WasapiCapture

                    Try

                        .StartRecording()

                        Return True

                    Catch ex As Exception

                        Return False

                    End Try

                End With


            Else

                'Means no Device to Capture was found
                Return False

            End If

        Catch ex As Exception

            Return False

        End Try

    End Function

    Protected Overrides Function DoShutdownWork() As Boolean

        Try

            ' The Nothing checks let shutdown run before any startup, or after a partial one.
            _WasapiCapture?.StopRecording()
            _WasapiCapture?.Dispose()
            _WasapiCapture = Nothing

        Catch ex As Exception

            Return False

        End Try

        Try
            _LoopBackSilentPlayer?.Stop()
            _LoopBackSilentPlayer?.Dispose()
            _LoopBackSilentPlayer = Nothing

        Catch ex As Exception

            Return False

        End Try

        Try

            _AudioMeter = Nothing

        Catch ex As Exception

        End Try

        Return True

    End Function

    Protected Overrides Async Function DoStartupWorkAsync() As Task(Of Boolean)

        ' Runs on the thread pool, so the 250 ms sleeps in startup do not block the caller.
        Return Await Task.Run(Of Boolean)(Function() DoStartupWork())

    End Function

    Protected Overrides Async Function DoShutdownWorkAsync() As Task(Of Boolean)

        Return Await Task.Run(Of Boolean)(Function() DoShutdownWork())

    End Function

End Class
End Namespace
