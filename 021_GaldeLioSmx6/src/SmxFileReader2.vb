' Reads a local audio file through NAudio and hands it out as 16-bit PCM at the engine sample
' rate, in chunks of up to one second. OpenSource picks a reader by extension and bit depth, then
' builds a chain of providers in _providers; the last link is what GetSample reads. Seek moves the
' underlying reader, and the resampler is repositioned lazily on the next GetSample. Buffering,
' timeout and queue properties return fixed values, and Start and Stop only record ReadState.
Imports System.Buffers
Imports System.IO
Imports System.Runtime.CompilerServices
Imports GaldeLio.Common
Imports GaldeLio.Multimedia
Imports GaldeLio.Multimedia6
Imports GaldeLio.Smx6.MediaFoundation
Imports NAudio.Wave
Imports NAudio.Wave.SampleProviders

Public Class SmxFileReader2 : Implements ISmxSourceReader : Implements IDisposable

	Dim _format As SmxTypes.WAVEFORMATEX

	Public Property Format As SmxTypes.WAVEFORMATEX Implements ISmxSourceReader.Format
		Get
			Return _format
		End Get
		Set(value As SmxTypes.WAVEFORMATEX)
			_format = value
		End Set
	End Property

	Dim _duration As TimeSpan

	Public Property Duration As TimeSpan Implements ISmxSourceReader.Duration
		Get
			Return _duration
		End Get
		Set(value As TimeSpan)
			_duration = value
		End Set
	End Property

	Public ReadOnly Property CanSeek As Boolean Implements ISmxSourceReader.CanSeek
		Get
			Return True
		End Get
	End Property

	Public ReadOnly Property CanPause As Boolean Implements ISmxSourceReader.CanPause
		Get
			Return True
		End Get
	End Property

	''' <summary>
	''' Always zero; assigned values are discarded.
	''' </summary>
	Public Property ReadTimeout As TimeSpan Implements ISmxSourceReader.ReadTimeout
		Get
			Return TimeSpan.Zero
		End Get
		Set(value As TimeSpan)
		End Set
	End Property

	''' <summary>
	''' Reports the shared Smx setting; the setter ignores its value.
	''' </summary>
	Public Property MaxQueueDuration As TimeSpan
		Get
			Return Smx.MaxQueueDuration
		End Get
		Set(value As TimeSpan)
		End Set
	End Property

	Public ReadOnly Property BufferedDuration As TimeSpan Implements ISmxSourceReader.BufferedDuration
		Get
			Return TimeSpan.Zero
		End Get
	End Property

	Public ReadOnly Property TimeBuffering As TimeSpan Implements ISmxSourceReader.TimeBuffering
		Get
			Return TimeSpan.Zero
		End Get
	End Property

	Public Property TotalTimeBuffering As TimeSpan
		Get
			Return TimeSpan.Zero
		End Get
		Set(value As TimeSpan)

		End Set
	End Property

	Public Property BufferingState As ISmxSourceReader.BufferingStateEnum
		Get
			Return ISmxSourceReader.BufferingStateEnum.Idle
		End Get
		Set(value As ISmxSourceReader.BufferingStateEnum)

		End Set
	End Property

	Dim _connectionState As ISmxSourceReader.ConnectionStateEnum

	Public Property ConnectionState As ISmxSourceReader.ConnectionStateEnum Implements ISmxSourceReader.ConnectionState
		Get
			Return _connectionState
		End Get
		Set(value As ISmxSourceReader.ConnectionStateEnum)
			_connectionState = value
		End Set
	End Property

	Dim _readState As ISmxSourceReader.ReadStateEnum

	Public Property ReadState As ISmxSourceReader.ReadStateEnum
		Get
			Return _readState
		End Get
		Set(value As ISmxSourceReader.ReadStateEnum)
			_readState = value
		End Set
	End Property

	Public Property IsEof As Boolean Implements ISmxSourceReader.IsEof

	Dim _mfResampler As MediaFoundationResampler
	''' <summary>
	''' Set by Seek and cleared by GetSample, so Reposition runs just before the first read after a
	''' seek.
	''' </summary>
	Dim _mfResamplerRepositionNeeded As Boolean
	Dim _fileReader As WaveStream
	Dim _mfReader As MediaFoundationReader
	''' <summary>
	''' Ordered conversion chain: reader output, then float samples, then 16-bit PCM. Dispose walks
	''' it and disposes every link that is IDisposable.
	''' </summary>
	Dim _providers As New List(Of Object)
	Dim _waveProvider As IWaveProvider


	Dim disposedValue As Boolean

	Public Sub Init() Implements ISmxSourceReader.Init
	End Sub

	Public Sub OpenSource(params As SmxOpenSourceParams) Implements ISmxSourceReader.OpenSource
		' The comparison ignores case, so ".MP3" also takes the Media Foundation path.
		If params.AudioSource.EndsWith(".mp3", StringComparison.InvariantCultureIgnoreCase) Then
			OpenSourceMp3File(params.AudioSource, params.OpenTimeout)
		Else
			Dim sourceHasBps24 As Boolean
			' Only WAV headers are inspected; any other extension keeps the flag False and opens
			' with AudioFileReader.
			If params.AudioSource.EndsWith(".wav", StringComparison.InvariantCultureIgnoreCase) Then
				sourceHasBps24 = MultimediaMethods.ReadAudioFormatFromAudioFile(params.AudioSource).BitsPerSample > 16
			End If
			ConnectionState = ISmxSourceReader.ConnectionStateEnum.Connecting
			Try
				If sourceHasBps24 Then
					' More than 16 bits per sample goes through Media Foundation with float
					' output, so the chain below receives float samples.
					_fileReader = New MediaFoundationReader(params.AudioSource,
															New MediaFoundationReader.MediaFoundationReaderSettings With {
																.RequestFloatOutput = True})
				Else
					_fileReader = New AudioFileReader(params.AudioSource)
				End If

				Dim waveFormat = _fileReader.WaveFormat
				' On a rate mismatch the resampler outputs 16-bit stereo at the engine rate; it is
				' then widened to float and narrowed back to 16-bit so both branches end in the
				' same kind of provider.
				If waveFormat.SampleRate <> Smx.EngineSampleRate Then
					Dim desiredOutFormat As New WaveFormat(Smx.EngineSampleRate, 2)
					Dim mfResampler As New MediaFoundationResampler(_fileReader, desiredOutFormat)
					_providers.Add(mfResampler)
					_mfResampler = mfResampler
					Dim sampleProvider = mfResampler.ToSampleProvider
					_providers.Add(sampleProvider)
					_providers.Add(sampleProvider.ToWaveProvider16)
				Else
					' forceStereo is True, so a mono file becomes two channels, matching the
					' stereo output of the resampling branch.
					Dim channel As New SampleChannel(_fileReader, True)
					waveFormat = channel.WaveFormat
					_providers.Add(channel)
					_providers.Add(channel.ToWaveProvider16)
				End If
				' In both branches the last link is the 16-bit provider. For example, stereo at
				' 48000 Hz gives a BlockAlign of 4 and 192000 average bytes per second.
				waveFormat = _providers.Last.WaveFormat
				_waveProvider = _providers.Last

				' Taken from the source reader, so it is the file's own length and does not change
				' with resampling.
				_duration = _fileReader.TotalTime

				_format.wBitsPerSample = waveFormat.BitsPerSample
				_format.wFormatTag = SmxTypes.WAVE_FORMAT_PCM
				_format.nBlockAlign = waveFormat.BlockAlign
				_format.nChannels = waveFormat.Channels
				_format.nAvgBytesPerSec = waveFormat.AverageBytesPerSecond
				_format.nSamplesPerSec = waveFormat.SampleRate

				ConnectionState = ISmxSourceReader.ConnectionStateEnum.Connected

			Catch ex As Exception
				' Links added before the failure stay in _providers until Dispose; the exception
				' is rethrown after the state change.
				ConnectionState = ISmxSourceReader.ConnectionStateEnum.Disconnected
				Throw
			End Try
		End If
	End Sub

	Private Sub OpenSourceMp3File(path As String, openTimeout As TimeSpan)
		ConnectionState = ISmxSourceReader.ConnectionStateEnum.Connecting
		openTimeout = openTimeout
		Try
			' Integer output is requested here, unlike the high-bit-depth WAV path.
			Dim settings As New MediaFoundationReader.MediaFoundationReaderSettings With {.RequestFloatOutput = False}
			_mfReader = New MediaFoundationReader(path, settings)

			Dim waveFormat = _mfReader.WaveFormat

			If waveFormat.SampleRate <> Smx.EngineSampleRate Then
				Dim desiredOutFormat As New WaveFormat(Smx.EngineSampleRate, 2)
				Dim mfResampler As New MediaFoundationResampler(_mfReader, desiredOutFormat)
				_providers.Add(mfResampler)
				_mfResampler = mfResampler
				Dim sampleProvider = mfResampler.ToSampleProvider
				_providers.Add(sampleProvider)
				_providers.Add(sampleProvider.ToWaveProvider16)
			Else
				Dim sampleProvider = New SampleChannel(_mfReader, True)
				_providers.Add(sampleProvider)
				_providers.Add(sampleProvider.ToWaveProvider16)
			End If
			waveFormat = _providers.Last.WaveFormat
			_waveProvider = _providers.Last

			_duration = _mfReader.TotalTime

			_format.wBitsPerSample = waveFormat.BitsPerSample
			_format.wFormatTag = SmxTypes.WAVE_FORMAT_PCM
			_format.nBlockAlign = waveFormat.BlockAlign
			_format.nChannels = waveFormat.Channels
			_format.nAvgBytesPerSec = waveFormat.AverageBytesPerSecond
			_format.nSamplesPerSec = waveFormat.SampleRate

			ConnectionState = ISmxSourceReader.ConnectionStateEnum.Connected

		Catch ex As Exception
			ConnectionState = ISmxSourceReader.ConnectionStateEnum.Disconnected
			Throw
		End Try
	End Sub

	Public Sub Start() Implements ISmxSourceReader.Start
		ReadState = ISmxSourceReader.ReadStateEnum.Started
	End Sub

	Public Sub [Stop]() Implements ISmxSourceReader.Stop
		ReadState = ISmxSourceReader.ReadStateEnum.Stopped
	End Sub

	Public Sub Flush() Implements ISmxSourceReader.Flush
		_fileReader?.Flush()
		_mfReader?.Flush()
	End Sub

	''' <summary>
	''' Resets the running timestamp and marks the source Closed; the readers stay referenced until
	''' Dispose.
	''' </summary>
	Public Sub Close() Implements ISmxSourceReader.Close
		_fileReader?.Close()
		_mfReader?.Close()
		_currentTime = TimeSpan.Zero
		ConnectionState = ISmxSourceReader.ConnectionStateEnum.Closed
	End Sub

	Public Sub ClearSamples() Implements ISmxSourceReader.ClearSamples
		_fileReader?.Flush()
		_mfReader?.Flush()
	End Sub

	Private _currentTime As TimeSpan

	''' <summary>
	''' Returns True in every case. With no reader open, only the reposition flag is set.
	''' _currentTime takes the position the reader reports back, which may differ from the one
	''' requested.
	''' </summary>
	Public Function Seek(position As TimeSpan) As Boolean Implements ISmxSourceReader.Seek
		If _fileReader IsNot Nothing Then
			_fileReader.CurrentTime = position
			_currentTime = _fileReader.CurrentTime
		End If
		If _mfReader IsNot Nothing Then
			_mfReader.CurrentTime = position
			_currentTime = _mfReader.CurrentTime
		End If
		' The resampler may still hold data from the old position; that data is discarded on the
		' next GetSample.
		_mfResamplerRepositionNeeded = True
		Return True
	End Function

	Public Function GetSample() As SmxSampleInfo Implements ISmxSourceReader.GetSample
		Dim bytesPerSecond = _waveProvider.WaveFormat.AverageBytesPerSecond
		' Pool arrays can be longer than requested, so the read below is capped at bytesPerSecond,
		' which is one second of output.
		Dim samplesBuf = ArrayPool(Of Byte).Shared.Rent(bytesPerSecond)
		If _mfResamplerRepositionNeeded Then
			_mfResampler?.Reposition()
			_mfResamplerRepositionNeeded = False
		End If
		Dim bytesRead = _waveProvider.Read(samplesBuf, 0, bytesPerSecond)

		' A zero-byte read marks the end: IsEof is set and an EndOfStream sample with no data is
		' returned, stamped at the current position.
		If bytesRead = 0 Then
			IsEof = True
			Return New SmxSampleInfo(0, SmxSampleFlags.EndOfStream,
									 Nothing, _currentTime, TimeSpan.Zero
			)
		Else
			' Duration is bytesRead divided by bytes per second, in ticks. Reading 96000 bytes at
			' 192000 bytes per second gives 0.5 × 10,000,000 = 5,000,000 ticks. The buffer is
			' marked rented, so the consumer is responsible for returning it to the pool.
			Dim sample As New SmxSampleInfo With {
				.Duration = TimeSpan.FromTicks(10000000 * (bytesRead / _waveProvider.WaveFormat.AverageBytesPerSecond)),
				.Timestamp = _currentTime,
				.ByteCount = CUInt(bytesRead),
				.ByteArray = samplesBuf,
				.ByteArrayIsRented = True
			}
			' Each timestamp follows on from the one before, counted from the last Seek or Close.
			_currentTime += sample.Duration
			Return sample
		End If
	End Function

	''' <summary>
	''' No look-ahead is supported; callers always get Nothing.
	''' </summary>
	Public Function PeekSample() As SmxSampleInfo Implements ISmxSourceReader.PeekSample
		Return Nothing
	End Function

	''' <summary>
	''' disposedValue makes repeated calls harmless. The readers and resampler are disposed before
	''' the provider list; _waveProvider is also the last list entry, so it is reached twice.
	''' </summary>
	Protected Overridable Sub Dispose(disposing As Boolean)
		If Not disposedValue Then
			If disposing Then
				_fileReader?.Dispose()
				_mfReader?.Dispose()
				_mfResampler?.Dispose()
				For Each p In _providers
					TryCast(p, IDisposable)?.Dispose()
				Next
				_providers.Clear()
				TryCast(_waveProvider, IDisposable)?.Dispose()

				_mfResampler = Nothing
				_mfReader = Nothing
				_fileReader = Nothing
				_waveProvider = Nothing
			End If
			disposedValue = True
		End If
	End Sub

	Public Sub Dispose() Implements IDisposable.Dispose
		Dispose(True)
		GC.SuppressFinalize(Me)
	End Sub
End Class
