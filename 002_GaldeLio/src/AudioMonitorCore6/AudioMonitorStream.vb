' Plays the stream at Settings.Source.StreamUrl through the default render device with every
' channel muted, so the stream is only metered and its peak levels reach the base class. Startup
' tears down any earlier pipeline, sets the running flag and connects. A failed connect or stopped
' playback zeroes the levels and starts a two-second timer that reconnects while the flag stays
' set. Shutdown clears the flag first, then releases the reader and output.
Imports System.Threading
Imports System.Windows.Threading
Imports GaldeLio.Common6
Imports GaldeLio.Multimedia6
Imports NAudio.CoreAudioApi
Imports NAudio.Wave
Imports NAudio.Wave.Asio
Imports NAudio.Wave.SampleProviders


Namespace AudioMonitorCore6

	Public Class AudioMonitorStream

		Inherits AudioMonitorBase

		Private _MediaFoundationReader As MediaFoundationReader
		Private _MeterProvider As MeteringSampleProvider
		Private WithEvents _WasApiOut As WasapiOut

		Private _IsRunning As Boolean

		''' <summary>
		''' Used as a one-shot retry delay: the tick handler stops it before reconnecting.
		''' </summary>
		Private WithEvents _AutoReconnectTimer As New DispatcherTimer With {.IsEnabled = False, .Interval = TimeSpan.FromSeconds(2)}

#Region " Constructors "

		Private Sub New()
			' Disallow this mode 
		End Sub


		Public Sub New(settings As AudioMonitorSettings)
			Me.Settings = settings
		End Sub

#End Region

#Region " METER PROVIDER LEVEL UPDATES "

		''' <summary>
		''' Peaks are multiplied by 100, so peaks of 0.42 and 0.37 give levels 42 and 37. A
		''' single-channel stream copies its value to both sides, and a missing or empty array
		''' leaves the levels unchanged.
		''' </summary>
		Private Sub MeterProvider_StreamVolume(sender As Object, e As StreamVolumeEventArgs)

			Dim left As Single = 0
			Dim right As Single = 0

			Dim maxSampleValues() As Single = e.MaxSampleValues

			If maxSampleValues Is Nothing Then Return
			If maxSampleValues.Count = 0 Then Return

			left = maxSampleValues(0)
			If maxSampleValues.Count > 1 Then
				right = maxSampleValues(1)
			Else
				right = left
			End If

			SetNewLevels(New Multimedia6.LevelsStructure(left * 100, right * 100))

		End Sub

#End Region


		Protected Overrides Function DoStartupWork() As Boolean
			' Shutdown work also clears _IsRunning, so the flag must be set again after it.
			DoShutdownWork()

			_IsRunning = True

			ConnectToStream()

			Return True

		End Function

		Private Sub _AutoReconnectTimer_Tick(sender As Object, e As System.EventArgs) Handles _AutoReconnectTimer.Tick
			_AutoReconnectTimer.Stop()
			If _IsRunning Then
				ConnectToStream()
			End If
		End Sub

		Private Sub ConnectToStream()

			' Once shutdown has cleared the flag, late timer ticks do nothing.
			If _IsRunning = False Then Return

			Try

				' Output is detached from its events before disposal so stopping it does not schedule another reconnect.
				Dim previousOut As WasapiOut = _WasApiOut
				_WasApiOut = Nothing
				previousOut?.Dispose()
				_MediaFoundationReader?.Dispose()
				_MediaFoundationReader = Nothing

				' Opening the URL happens here, so an unreachable stream throws into the retry
				' path below.
				_MediaFoundationReader = New MediaFoundationReader(Me.Settings.Source.StreamUrl)

				_MeterProvider = New MeteringSampleProvider(_MediaFoundationReader.ToSampleProvider())

				AddHandler _MeterProvider.StreamVolume, AddressOf MeterProvider_StreamVolume

				Dim desiredLatencyMilliseconds As Integer = 100

				Dim device As MMDevice = Nothing

				device = New MMDeviceEnumerator().GetDefaultAudioEndpoint(DataFlow.Render, Role.Multimedia)

				_WasApiOut = New WasapiOut(device, AudioClientShareMode.Shared, True, desiredLatencyMilliseconds)

				_WasApiOut.Init(_MeterProvider)

				' The channel index is zero-based while the loop counts from 1.
				For i As Integer = 1 To _WasApiOut.OutputWaveFormat.Channels
					_WasApiOut.AudioStreamVolume.SetChannelVolume(i - 1, 0.0F)
				Next

				_WasApiOut.Play()

			Catch ex As Exception
				SetNewLevels(New LevelsStructure(0, 0))
				If _IsRunning Then
					_AutoReconnectTimer.Start()
				End If
			End Try

		End Sub

		Protected Overrides Function DoShutdownWork() As Boolean


			' The flag is cleared before anything is stopped, so the PlaybackStopped raised by
			' Stop does not schedule a reconnect.
			_IsRunning = False

			Dim result As Boolean = True

			Try
				If _MediaFoundationReader IsNot Nothing Then
					_MediaFoundationReader?.Close()
					Thread.Sleep(250)
					_MediaFoundationReader?.Dispose()
					_MediaFoundationReader = Nothing
				End If
			Catch ex As Exception
				' Only failures while releasing the reader affect the result; errors from the
				' later steps are swallowed.
				result = False
			End Try

			Try
				If _WasApiOut IsNot Nothing Then
					_WasApiOut?.Stop()
					_WasApiOut?.Dispose()
					_WasApiOut = Nothing
				End If
			Catch ex As Exception

			End Try

			Try
				If _MeterProvider IsNot Nothing Then
					_MeterProvider = Nothing
				End If
			Catch ex As Exception

			End Try

			Return result

		End Function

		''' <summary>
		''' Raised whenever output playback ends, including when the stream drops.
		''' </summary>
		Private Sub _WasApiOut_PlaybackStopped(sender As Object, e As StoppedEventArgs) Handles _WasApiOut.PlaybackStopped
			SetNewLevels(New LevelsStructure(0, 0))

			If _IsRunning Then
				_AutoReconnectTimer.Start()
			End If
		End Sub


#Region " ASYNC VERSIONS "

		Protected Overrides Async Function DoStartupWorkAsync() As Threading.Tasks.Task(Of Boolean)
			' Runs the synchronous startup on a thread-pool thread.
			Return Await Task.Run(Function() DoStartupWork())
		End Function

		Protected Overrides Async Function DoShutdownWorkAsync() As Threading.Tasks.Task(Of Boolean)
			Return Await Task.Run(Function() DoShutdownWork())
		End Function

#End Region

	End Class

End Namespace
