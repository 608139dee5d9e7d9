' Plays one audio source (a file, a network stream or a line-in capture device) through a
' shared-mode WASAPI render client, with loops, seeking, time stretching, peak metering and
' routing onto one stereo pair of a multichannel device. OpenAsync runs OpenInternal on a worker
' thread, which starts ReaderThread to create the source reader and then opens the render device
' and starts PlayerThread. ReaderThread owns reading: it pulls samples through ReadBufferInternal
' and EnqueueSample into the SmxBufferQueue, and it services the cue, seek and close requests that
' Cue, Seek and Close post through flags and wait for on reset events. PlayerThread drains that
' queue into the device buffer, tracks loops against the clock position and raises AudioEndReached
' at most once per run. State lives in _state, written only through SetState and checked against
' the _validStateChange table, while _FileChangeInProgressSemaphore keeps open and close
' operations from overlapping.
Imports System.ComponentModel
Imports System.IO
Imports System.Runtime.CompilerServices
Imports System.Runtime.InteropServices
Imports System.Threading
Imports GaldeLio.Common6

<DebuggerDisplay("{Position} ({State}) ({Source})")>
Public NotInheritable Class SmxPlayer
  Implements IDisposable, Wasapi.IAudioSessionEvents, MediaFoundation.IMMNotificationClient

  ''' <summary>
  ''' Spacing of peak values in PostProcessBuffer and the reader thread's sleep between passes for
  ''' non-stream sources; a 100 ms buffer yields 100 / 20 = 5 peak values.
  ''' </summary>
  Private Const PEAK_FREQ_MS As Integer = 20
  Private Const PEAK_NEARNESS_MS As Integer = 25

#Region " Events "

  ''' <summary>
  ''' Most events are raised through the Raise helpers further down, which use Task.Run, so handlers
  ''' run on thread-pool threads and events raised close together may arrive in either order; Opened
  ''' and Paused are raised directly on the worker thread of the operation.
  ''' </summary>
  Public Shadows Event BufferingStarted As Smx.OnBufferingStartedEventHandler
  Public Shadows Event BufferingEnded As Smx.OnBufferingEndedEventHandler
  Public Shadows Event ConnectStarted As Smx.OnConnectStartedEventHandler
  Public Shadows Event Connected As Smx.OnConnectEndedEventHandler
  Public Shadows Event ConnectFailed As Smx.OnConnectFailedEventHandler
  Public Shadows Event ReconnectStarted As Smx.OnConnectStartedEventHandler
  Public Shadows Event LoopStarted As Smx.OnLoopStartedEventHandler
  Public Shadows Event LoopEnded As Smx.OnLoopEndedEventHandler
  Public Shadows Event Opened As Smx.OnPlayerOpenedEventHandler
  Public Shadows Event Cued As Smx.OnPlayerCuedEventHandler
  Public Shadows Event Started As Smx.OnPlayerStartedEventHandler
  Public Shadows Event AudioEndReached As Smx.OnPlayerAudioEndReachedEventHandler
  Public Shadows Event Paused As Smx.OnPlayerPausedEventHandler
  Public Shadows Event Seeked As Smx.OnPlayerSeekedEventHandler
  Public Shadows Event Stopped As Smx.OnPlayerStoppedEventHandler
  Public Shadows Event Closed As Smx.OnPlayerClosedEventHandler
  Public Shadows Event MetadataChanged As Smx.OnMetadataChangedEventHandler

#End Region

#Region " Test Attributes "

  ''' <summary>
  ''' Only acts on network streams: for other source types, or when the reader is not a
  ''' SmxNetworkLineInReader, the call does nothing.
  ''' </summary>
  Public Sub StartFakeNoAudioBeingRead()
    Dim lNetworkSourceReader As SmxNetworkLineInReader
    If _openParams IsNot Nothing AndAlso _openParams.SourceType = SmxTypes.AudioSourceTypeEnum.AudioStream Then
      lNetworkSourceReader = TryCast(_sourceReader, SmxNetworkLineInReader)
      If lNetworkSourceReader IsNot Nothing Then
        lNetworkSourceReader.StartFakeNoAudioBeingRead()
      End If
    End If
  End Sub

  ''' <summary>
  ''' Counterpart of StartFakeNoAudioBeingRead with the same source-type and reader-type guard.
  ''' </summary>
  Public Sub StopFakeNoAudioBeingRead()
    Dim lNetworkSourceReader As SmxNetworkLineInReader
    If _openParams IsNot Nothing AndAlso _openParams.SourceType = SmxTypes.AudioSourceTypeEnum.AudioStream Then
      lNetworkSourceReader = TryCast(_sourceReader, SmxNetworkLineInReader)
      If lNetworkSourceReader IsNot Nothing Then
        lNetworkSourceReader.StopFakeNoAudioBeingRead()
      End If
    End If
  End Sub

#End Region

#Region " Fields "

  ''' <summary>
  ''' Held while an open or close is in progress. OpenAsync's worker thread releases it when the
  ''' open finishes or fails; Close takes it and ReaderThread releases it just before signalling
  ''' _closeReadyEvent.
  ''' </summary>
  Private ReadOnly _FileChangeInProgressSemaphore As New SemaphoreSlim(1)
  ''' <summary>
  ''' Upper bound on decoded audio kept queued ahead of the renderer; network streams pass it to
  ''' their reader params, while line-in uses a fixed 200 ms instead.
  ''' </summary>
  Private _maxQueueDuration As TimeSpan = Smx.MaxQueueDuration

  Private _endReachedDescription As String
  Private _playerNumber As Integer = 1
  Private _appName As String = "GaldeLio Smx 6 Library"

  ''' <summary>
  ''' Render loop started by OpenInternal once the device is open; CloseInternal joins it with a
  ''' four-second limit.
  ''' </summary>
  Private _PlayerThread As Thread
  ''' <summary>
  ''' Runs ReaderThread for the whole life of an open source; Dispose joins it without a time limit.
  ''' </summary>
  Private _ReaderThread As Thread

  ''' <summary>
  ''' Serialises the public Cue and Seek calls, so only one request at a time is posted to the
  ''' reader thread and waited for.
  ''' </summary>
  Private _seekLock As New Object
  ''' <summary>
  ''' Held around every source read, reader seek and loop dump, so a repositioning never interleaves
  ''' with a sample being read and enqueued.
  ''' </summary>
  Private _ReadLock As New Object
  ''' <summary>
  ''' Target handed from Cue or Seek to the reader thread; set to TimeSpan.MinValue once a seek
  ''' request has been taken.
  ''' </summary>
  Private _ReaderThreadSeekTime As TimeSpan

  ''' <summary>
  ''' Allowed transitions indexed as (current state, requested state) and filled in the constructor;
  ''' any pair left False is refused by CanChangeToState.
  ''' </summary>
  Private _validStateChange(9, 9) As Boolean

  ''' <summary>
  ''' These four events are created fresh on each open and are how a calling thread waits for work
  ''' done on the reader thread: the open waits with Smx.OpenTimeout, cue, seek and close with four
  ''' seconds.
  ''' </summary>
  Private _cueReadyEvent As ManualResetEventSlim
  Private _openReadyEvent As ManualResetEventSlim
  Private _seekReadyEvent As ManualResetEventSlim
  Private _closeReadyEvent As ManualResetEventSlim

  ''' <summary>
  ''' Request flags polled by the reader thread once per pass, so a request is picked up after at
  ''' most one sleep interval (20 ms, or 50 ms for streams) plus the read in progress.
  ''' </summary>
  Private _readerThreadCueRequested As Boolean
  Private _readerThreadSeekRequested As Boolean
  Private _readerThreadCloseRequested As Boolean
  Private _seekIsFromLoop As Boolean

  ''' <summary>
  ''' Taken from the source reader when it opens and cleared by CloseAudioSource; CueInternal and
  ''' SeekInternal consult _CanSeek.
  ''' </summary>
  Private _CanSeek As Boolean
  Private _CanPause As Boolean
  ''' <summary>
  ''' When above zero, caps Duration and RenderDuration and makes PlayerThread raise AudioEndReached
  ''' once the position, or the time playing, reaches it.
  ''' </summary>
  Private _MaxDuration As TimeSpan
  ''' <summary>
  ''' How close a peak's timestamp must be to the play position for GetSourceLevels to report it;
  ''' initialised from PEAK_FREQ_MS, so 20 ms.
  ''' </summary>
  Private _PeakNearness As TimeSpan = TimeSpan.FromMilliseconds(PEAK_FREQ_MS)

  Private Property EndReachedDescription As String
    Get
      Return _endReachedDescription
    End Get
    Set(value As String)
      _endReachedDescription = value
    End Set
  End Property

  Public ReadOnly Property PlayerNumber As Integer
    Get
      Return _playerNumber
    End Get
  End Property

  ''' <summary>
  ''' Set by the read path on end of source or errors and by device callbacks; PlayerThread treats
  ''' it, together with an empty queue, as the signal to drain the device and end.
  ''' </summary>
  Public Property IsEof As Boolean
    Get
      Return _IsEOF
    End Get
    Set(value As Boolean)
      If value <> _IsEOF Then
        _IsEOF = value
      End If
    End Set
  End Property

  ''' <summary>
  ''' Records why audio ended; the description is the exception message when one is given, otherwise
  ''' the reason's name, e.g. EndOfSource.
  ''' </summary>
  Friend Sub SetEofReason(exception As Exception, reason As SmxTypes.AudioEndReachedReasonEnum)
    _endReachedReason = New Nullable(Of SmxTypes.AudioEndReachedReasonEnum)(reason)
    EndReachedDescription = If(exception?.Message, reason.ToString)
  End Sub

  Public Property MaxQueueDuration As TimeSpan
    Get
      Return _maxQueueDuration
    End Get
    Set(value As TimeSpan)
      _maxQueueDuration = value
    End Set
  End Property

  ''' <summary>
  ''' Returns a zero TimeSpan when no buffer queue exists, i.e. before an open completes or after a
  ''' close.
  ''' </summary>
  Public ReadOnly Property QueuedDuration As TimeSpan
    Get
      If _bufferQueue IsNot Nothing Then
        Return _bufferQueue.Queued
      Else
        Return Nothing
      End If
    End Get
  End Property

  ''' <summary>
  ''' Audio still held inside the source reader and not yet in the player queue; Opus files and a
  ''' missing reader report zero.
  ''' </summary>
  Public ReadOnly Property SourceReaderQueuedDuration As TimeSpan
    Get
      If _IsUsingOpusReader Then
        Return TimeSpan.Zero
      ElseIf _sourceReader Is Nothing Then
        Return TimeSpan.Zero
      Else
        Return _sourceReader.BufferedDuration
      End If
    End Get
  End Property

  ''' <summary>
  ''' Only network stream readers report a fill percentage; files, Opus and line-in all return 0.
  ''' </summary>
  Public ReadOnly Property SourceReaderBufferPercent As Integer
    Get
      Dim lNetworkSourceReader As SmxNetworkLineInReader

      If _IsUsingOpusReader Then
        Return 0
      ElseIf _sourceReader Is Nothing Then
        Return 0
      Else
        If _openParams.SourceType = SmxTypes.AudioSourceTypeEnum.AudioStream Then
          lNetworkSourceReader = TryCast(_sourceReader, SmxNetworkLineInReader)
          If lNetworkSourceReader IsNot Nothing Then
            Return lNetworkSourceReader.BufferPercent
          End If
        End If
      End If
      Return 0
    End Get
  End Property

#End Region

#Region " Construction / Destruction "

  ''' <summary>
  ''' Fills the state table, keeps the default app name when appName is blank, and prepares a 16-bit
  ''' PCM extensible output format whose rate, channel count and sizes are filled in later by
  ''' OpenRenderDevice.
  ''' </summary>
  Public Sub New(playerNumber As Integer,
                 appName As String)

    ' Valid player state changes
    _validStateChange(Smx.PlayerStateEnum.Closed, Smx.PlayerStateEnum.Opening) = True
    ' From Opened the player may cue, play, pause, seek or close. Opening has no exits in this
    ' table, because OpenInternal leaves it by calling SetState directly, either to Opened or back
    ' to the entry state.
    _validStateChange(Smx.PlayerStateEnum.Opened, Smx.PlayerStateEnum.Cuing) = True
    _validStateChange(Smx.PlayerStateEnum.Opened, Smx.PlayerStateEnum.Playing) = True
    _validStateChange(Smx.PlayerStateEnum.Opened, Smx.PlayerStateEnum.Pausing) = True
    _validStateChange(Smx.PlayerStateEnum.Opened, Smx.PlayerStateEnum.Seeking) = True
    _validStateChange(Smx.PlayerStateEnum.Opened, Smx.PlayerStateEnum.Closing) = True
    _validStateChange(Smx.PlayerStateEnum.Playing, Smx.PlayerStateEnum.Cuing) = True
    _validStateChange(Smx.PlayerStateEnum.Playing, Smx.PlayerStateEnum.Pausing) = True
    _validStateChange(Smx.PlayerStateEnum.Playing, Smx.PlayerStateEnum.Seeking) = True
    _validStateChange(Smx.PlayerStateEnum.Playing, Smx.PlayerStateEnum.Closing) = True
    _validStateChange(Smx.PlayerStateEnum.Paused, Smx.PlayerStateEnum.Closing) = True
    _validStateChange(Smx.PlayerStateEnum.Paused, Smx.PlayerStateEnum.Cuing) = True
    _validStateChange(Smx.PlayerStateEnum.Paused, Smx.PlayerStateEnum.Seeking) = True
    _validStateChange(Smx.PlayerStateEnum.Paused, Smx.PlayerStateEnum.Playing) = True
    ' Cuing may only move to Seeking; Seeking has no outgoing entries at all, so public calls that
    ' check the table while a seek runs are refused.
    _validStateChange(Smx.PlayerStateEnum.Cuing, Smx.PlayerStateEnum.Seeking) = True
    ' Cued allows close, play and seek but not a second cue; SeekInternal does not consult this
    ' table, it only refuses when the state is already Seeking.
    _validStateChange(Smx.PlayerStateEnum.Cued, Smx.PlayerStateEnum.Closing) = True
    _validStateChange(Smx.PlayerStateEnum.Cued, Smx.PlayerStateEnum.Playing) = True
    _validStateChange(Smx.PlayerStateEnum.Cued, Smx.PlayerStateEnum.Seeking) = True

    _playerNumber = playerNumber
    If Not String.IsNullOrWhiteSpace(appName) Then
      _appName = appName
    End If

    _Peaks = New List(Of SmxTypes.SmxPeakValue)
    _Loops = New List(Of SmxTypes.SmxLoop)
    _openParams = New SmxOpenSourceParams()
    _BufferDuration = Smx.AudioClientBufferSize

    ' cbSize counts the extra bytes that the extensible structure adds after WAVEFORMATEX, taken
    ' from the two marshalled sizes.
    _outputWaveFormat.Format.cbSize = CUShort(Marshal.SizeOf(GetType(SmxTypes.WAVEFORMATEXTENSIBLE)) - Marshal.SizeOf(GetType(SmxTypes.WAVEFORMATEX)))
    _outputWaveFormat.Format.wBitsPerSample = 16
    _outputWaveFormat.wValidBitsPerSample = 16
    _outputWaveFormat.Format.wFormatTag = SmxTypes.WAVE_FORMAT_EXTENSIBLE
    ' Front-left and front-right mask; the channel count set in OpenRenderDevice may exceed two
    ' when a multichannel device is used.
    _outputWaveFormat.dwChannelMask = (SmxTypes.KSAUDIO_SPEAKER_FRONT_LEFT Or SmxTypes.KSAUDIO_SPEAKER_FRONT_RIGHT)
    _outputWaveFormat.SubFormat = MediaFoundation.Guids.KSDATAFORMAT_SUBTYPE_PCM
  End Sub

  ''' <summary>
  ''' Releases the stream volume interface and the clock, waits for the reader thread and disposes
  ''' the synchronisation objects; the source and render device are left to the close path.
  ''' </summary>
  Protected Sub Dispose(disposing As Boolean)

    ___BRDebug.EnterMethod2(DebugMode.Normal, $"disposedValue:{disposedValue} disposing:{disposing}")

    If Not disposedValue Then
      If disposing Then

        ___BRDebug.Append("Release COM Objects", DebugMode.Verbose, DebugIndent.None)
        SmxMethods.FinalReleaseComObject(_AudioStreamVolume, "_AudioStreamVolume")

        ___BRDebug.Append("Clock Close'n'Dispose", DebugMode.Verbose, DebugIndent.None)
        _smxClock?.Close()
        _smxClock = Nothing
        ' The join has no time limit and the reader thread only leaves its loop once the state is
        ' Closing or Closed, so the player must be closed before Dispose is called.
        _ReaderThread?.Join()
        _ReaderThread = Nothing

        _FileChangeInProgressSemaphore?.Dispose()
        _cueReadyEvent?.Dispose()
        _cueReadyEvent = Nothing
        _openReadyEvent?.Dispose()
        _openReadyEvent = Nothing
        _seekReadyEvent?.Dispose()
        _seekReadyEvent = Nothing
        _closeReadyEvent?.Dispose()
        _closeReadyEvent = Nothing

        ___BRDebug.Append("Marshal Cleanup", DebugMode.Verbose, DebugIndent.None)
        ' Releases runtime wrappers no longer in use in this context, after the explicit final
        ' releases above.
        Marshal.CleanupUnusedObjectsInCurrentContext()

        ___BRDebug.Append("GC Keepalive", DebugMode.Verbose, DebugIndent.None)
        GC.KeepAlive(Me)
      End If
    End If
    disposedValue = True
    ___BRDebug.ExitMethod2(DebugMode.Normal, "")
  End Sub

#End Region

#Region " Open "

  ''' <summary>
  ''' Runs on the OpenAsync worker thread. It validates params, starts the reader thread and waits
  ''' for it to create the source reader, then opens the render device, builds the buffer queue and
  ''' starts the render thread; any failure closes what was opened and puts back the state found on
  ''' entry.
  ''' </summary>
  Private Sub OpenInternal(params As SmxOpenSourceParams)

    ___BRDebug.EnterMethod2(___BRDebug.DebugMode, $"({_playerNumber})")

    Dim lState As Smx.PlayerStateEnum = GetState()

    Try
      Dim lOpenElapsed As TimeSpan

      Try

        If String.IsNullOrWhiteSpace(params.AudioSource) Then
          Throw New ArgumentException("The Audio Source for the Media was not specified.")
        End If

        If params.OutputDevice Is Nothing Then
          Throw New ArgumentException("No Output Device was specified.")
        End If

        If params.OutputDevice.Type <> SmxTypes.AudioDeviceType.RenderDevice Then
          Throw New ArgumentException($"The Output Device specified ({params.OutputDevice.Name}) is not a render device.")
        End If

        If Not [Enum].IsDefined(GetType(SmxTypes.AudioSourceTypeEnum), params.SourceType) Then
          Throw New ArgumentException($"The source type of the audio ({params.SourceType}) is not supported.")
        End If

        ' Time stretching is only offered for files; streams and line-in must use rate 1.
        If params.SourceType <> SmxTypes.AudioSourceTypeEnum.AudioFile AndAlso
           params.Rate <> 1 Then
          Throw New ArgumentException($"Time stretching is not available on a source type of {params.SourceType}.")
        End If

        If params.SourceType = SmxTypes.AudioSourceTypeEnum.AudioFile Then
          If Not System.IO.File.Exists(params.AudioSource) Then
            Throw New System.IO.FileNotFoundException("File not found", params.AudioSource)
          End If
        End If

        ' Opening is set only after every argument check, so a bad argument leaves the player in
        ' its old state without creating threads or device objects.
        SetState(Smx.PlayerStateEnum.Opening)
        _openParams = params
        ' New events per open, so an event left set by a previous source cannot release a waiter
        ' for this one.
        _cueReadyEvent = New ManualResetEventSlim()
        _openReadyEvent = New ManualResetEventSlim()
        _seekReadyEvent = New ManualResetEventSlim()
        _closeReadyEvent = New ManualResetEventSlim()

        Dim lOpenStopwatch As Stopwatch = Stopwatch.StartNew

        _ReaderThread = New Thread(AddressOf ReaderThread)
        _ReaderThread.IsBackground = True
        _ReaderThread.Start()

        ' The reader thread sets this only when CreateSourceReader succeeds; on failure it sets
        ' Closing and leaves its loop, so a source that cannot be created shows up here as a
        ' timeout after Smx.OpenTimeout.
        If Not _openReadyEvent.Wait(Smx.OpenTimeout) Then
          AddEventToEventLog($"Player {_playerNumber} timed out after {Smx.OpenTimeout} opening the audio source '{params.AudioSource}'.")
          Throw New TimeoutException("Failed to open Media.")
        End If

        lOpenElapsed = lOpenStopwatch.Elapsed

        ___BRDebug.Append2(DebugMode.Normal, $"Source opened in {lOpenElapsed}")

        ' The device is opened after the source because the channel check below and the buffer
        ' queue need both the source format and the device-derived output format.
        OpenRenderDevice(params.OutputDevice, params.Channels)

        ' Each SMX channel is a stereo pair on the device: channel n needs device channels 2n and
        ' 2n+1, so (n + 1) * 2 channels in all; channel 2 on a 4-channel device needs 6 and is
        ' refused.
        If ((params.Channels + 1) * 2) > _renderDeviceWaveFormat.nChannels Then
          Throw New ArgumentException($"The Output Device ""{params.OutputDevice.Name}"" does not support SMX Channel {params.Channels}.")
        End If

        ' Reset for the new source: no end reason yet, not at EOF, and for line-in _setStartTime
        ' makes the first captured sample the time origin.
        _endReachedReason = New Nullable(Of SmxTypes.AudioEndReachedReasonEnum)(SmxTypes.AudioEndReachedReasonEnum.None)
        Me.IsEof = False
        _startPosition.hVal = 0
        _startPosition.vt = 0
        If params.SourceType = SmxTypes.AudioSourceTypeEnum.LineIn Then
          _setStartTime = True
        End If

        _outputDevice = params.OutputDevice

        Try
          ' The queue receives the source and output formats plus the stretch profile; a failure
          ' here surfaces as a time-stretch error with the original as inner exception.
          Dim lTimestretchProfile As New SoundTouchProfile(_openParams.PreservePitch, True, _openParams.Rate)
          _bufferQueue = New SmxBufferQueue(Me, lTimestretchProfile, Smx.AudioClientBufferSize, _sourceWaveFormat, _outputWaveFormat.Format)
        Catch ex As Exception
          ___BRDebug.ReportError("initialising the SoundTouchProfile", ex, True)
          Throw New Exception("Error initialising Time Stretch", ex)
        End Try


        ' Opened is set before SetVolume and before the render thread starts, because SetVolume
        ' refuses in Opening and the thread's first pass reads the state.
        SetState(Smx.PlayerStateEnum.Opened)
        SetVolume(_RequestedVolume)

        _PlayerThread = New Thread(AddressOf PlayerThread)
        _PlayerThread.IsBackground = True
        _PlayerThread.Start()

      Catch ex As Exception
        ___BRDebug.Append2(DebugMode.Normal, $"({_playerNumber}) " & ex.Message)
        ' Tears down the source, then the device, then restores the entry state, normally Closed,
        ' so a later OpenAsync is accepted again.
        CloseAudioSource()
        CloseRenderDevice()
        SetState(lState)
        ' An exception with an inner cause is rethrown as a Win32Exception carrying the inner
        ' message; others are rethrown unchanged.
        If ex.InnerException IsNot Nothing Then
          Throw New Win32Exception(ex.InnerException.Message, ex.InnerException)
        Else
          Throw
        End If
      End Try

    Finally
      ___BRDebug.ExitMethod2(___BRDebug.DebugMode, $"({_playerNumber})")
    End Try

  End Sub

  ''' <summary>
  ''' Returns a task that completes with 0 once source and device are open, with 1 when the current
  ''' state does not allow opening, or faults with the open error. The semaphore taken here is
  ''' released by the worker thread on both success and failure, before Opened is raised.
  ''' </summary>
  Public Function OpenAsync(params As SmxOpenSourceParams) As Task(Of Integer)

    ___BRDebug.EnterMethod2(___BRDebug.DebugMode, $"({_playerNumber}, state:{GetState()})")

    ' Waits up to Smx.OpenTimeout for a running open or close; if it is still busy the call throws
    ' rather than queueing behind it.
    If Not _FileChangeInProgressSemaphore.Wait(Smx.OpenTimeout) Then
      ___BRDebug.ExitMethod2(DebugMode.Normal, "Failed - File operation already in progress")
      Throw New ArgumentException("There is already a file operation in progress")
    End If

    Dim lResult As New TaskCompletionSource(Of Integer)

    ' The state check comes after the semaphore, so it sees the state left by any operation that
    ' has just finished.
    If Not CanChangeToState(Smx.PlayerStateEnum.Opening) Then

      ___BRDebug.ExitMethod2(___BRDebug.DebugMode, $"not valid State change from {_state} to {Smx.PlayerStateEnum.Opening} ({_playerNumber})")

      _FileChangeInProgressSemaphore.Release()
      lResult.SetResult(1)
      Return lResult.Task
    End If

    If Me.disposedValue Then
      _FileChangeInProgressSemaphore.Release()
      Throw New ObjectDisposedException("SmxPlayer5.OpenAsync() called on a Disposed instance", "SmxPlayer")
    End If

    Dim lDescription As New Text.StringBuilder
    lDescription.Append($"Source:{params.AudioSource} ")
    lDescription.Append($"SourceType:{params.SourceType}, ")
    lDescription.Append($"Channels:{params.Channels}, ")
    lDescription.Append($"OpenTimeout:{params.OpenTimeout}, ")
    lDescription.Append($"Device:{params.OutputDevice?.Name}, ")
    lDescription.Append($"Rate:{params.Rate}, ")
    lDescription.Append($"PreservePitch:{params.PreservePitch}")
    ___BRDebug.Append2(___BRDebug.DebugMode, $"Params: {lDescription.ToString}")

    ' A dedicated thread at above-normal priority runs the whole open, which can block for up to
    ' the open timeout and may start an STA thread of its own for device initialisation.
    Dim lThread As New Thread(
      Sub()
        Try
          OpenInternal(params)

          ' Released before raising Opened, so a handler that calls Close or opens again does not
          ' wait on this semaphore.
          _FileChangeInProgressSemaphore.Release()

          ' Send opened event
          RaiseEvent Opened(Me, New SmxPlayerOpenedEventArgs(params.AudioSource, Duration))

          lResult.SetResult(0)

        Catch ex As Exception
          _FileChangeInProgressSemaphore.Release()

          ___BRDebug.AppendException2(ex)
          lResult.SetException(ex)
        End Try
      End Sub)
    lThread.Priority = ThreadPriority.AboveNormal
    lThread.Start()

    ___BRDebug.ExitMethod2(___BRDebug.DebugMode, $"({_playerNumber})")

    Return lResult.Task

  End Function

  ''' <summary>
  ''' Activates an IAudioClient on the chosen endpoint, derives the output format from the device
  ''' mix format and the SMX channel, initialises the client in shared mode and fetches the render,
  ''' clock, volume and session services. On any failure it calls CloseRenderDevice and rethrows;
  ''' the mix format memory and the device reference are freed on every path.
  ''' </summary>
  Private Sub OpenRenderDevice(outputDevice As SmxDeviceInfo,
                               channels As SmxTypes.SmxChannelsEnum)

    ___BRDebug.EnterMethod2(___BRDebug.DebugMode, $"({_playerNumber})")

    Dim lActivationObject As Object = Nothing
    Dim lRenderDev As MediaFoundation.IMMDevice = Nothing
    Dim lPwfx As IntPtr = IntPtr.Zero
    Dim lInitHResult As Integer

    Try
      Dim lAudioClientStreamFlags As Wasapi.AudioClientStreamFlags

      Smx.MMDeviceEnumerator.GetDevice(outputDevice.Id, lRenderDev)
      lRenderDev.Activate(MediaFoundation.Guids.IID_IAudioClient, COM.CLS_CTX.INPROC_SERVER, IntPtr.Zero, lActivationObject)
      _AudioClient = TryCast(lActivationObject, Wasapi.IAudioClient)
      If _AudioClient Is Nothing Then
        Throw New InvalidOperationException($"Could not acquire the render device '{outputDevice.Name}'")
      End If

      _AudioClient.GetMixFormat(lPwfx)
      ' The mix format supplies only the device channel count; the output rate is always the
      ' engine rate, left to the auto-convert flags below.
      _renderDeviceWaveFormat = DirectCast(Marshal.PtrToStructure(lPwfx, GetType(SmxTypes.WAVEFORMATEX)), SmxTypes.WAVEFORMATEX)
      ' SMX routing applies only when the device has more than two channels and a non-zero channel
      ' was requested; otherwise audio goes out as plain stereo.
      _UseSmx = (_renderDeviceWaveFormat.nChannels > 2) AndAlso (channels > 0)

      _outputWaveFormat.Format.nSamplesPerSec = Smx.EngineSampleRate
      ' Channel 0 always opens a 2-channel stream; any other channel opens the device's full
      ' channel count.
      _outputWaveFormat.Format.nChannels = CUShort(If(channels <> 0, _renderDeviceWaveFormat.nChannels, 2))
      ' 16-bit samples give 2 bytes per channel: 8 channels make a 16-byte frame, and at a 48000
      ' Hz engine rate nAvgBytesPerSec is 768000.
      _outputWaveFormat.Format.nBlockAlign = CUShort(_outputWaveFormat.Format.nChannels * (_outputWaveFormat.Format.wBitsPerSample / 8))
      _outputWaveFormat.Format.nAvgBytesPerSec = _outputWaveFormat.Format.nSamplesPerSec * _outputWaveFormat.Format.nBlockAlign

      ' Each Integer in the audio buffers holds one 16-bit stereo pair, so a frame spans
      ' nBlockAlign / 4 integers: 1 for stereo, 4 for 8 channels.
      _outputIntsPerFrame = CInt(_outputWaveFormat.Format.nBlockAlign / 4)

      lActivationObject = Nothing
      ' AutoConvertPcm with default-quality rate conversion lets the shared-mode engine accept the
      ' engine rate and channel layout even where they differ from the mix format.
      lAudioClientStreamFlags = Wasapi.AudioClientStreamFlags.SrcDefaultQuality Or Wasapi.AudioClientStreamFlags.AutoConvertPcm

      Dim lInitAction = Sub()
                          lInitHResult = _AudioClient.Initialize(Wasapi.AUDCLNT_SHAREMODE.AUDCLNT_SHAREMODE_SHARED,
                                                                 CUInt(lAudioClientStreamFlags),
                                                                 _BufferDuration.Ticks,
                                                                 0,
                                                                 _outputWaveFormat.Format,
                                                                 Guid.Empty)
                        End Sub

      ' Initialize runs on a new STA thread when the caller is not already on one; that thread is
      ' joined, so the call stays synchronous and lInitHResult is ready below.
      If Thread.CurrentThread.GetApartmentState <> ApartmentState.STA Then
        ___BRDebug.Append2(___BRDebug.DebugMode, "Initialising AudioClient on a new STA thread.")
        Dim lThread As New Thread(lInitAction)
        lThread.IsBackground = False
        lThread.Priority = ThreadPriority.Highest
        lThread.SetApartmentState(ApartmentState.STA)
        lThread.Start()
        lThread.Join()
      Else
        lInitAction()
      End If

      ' Turns an Initialize failure into an exception, so a missing endpoint reaches the filtered
      ' catch below.
      Marshal.ThrowExceptionForHR(lInitHResult)

      _AudioClient.GetService(MediaFoundation.Guids.IID_IAudioRenderClient, lActivationObject)
      _AudioRenderClient = DirectCast(lActivationObject, Wasapi.IAudioRenderClient)

      _AudioClient.GetService(MediaFoundation.Guids.IID_IAudioClock, lActivationObject)
      _AudioClock = DirectCast(lActivationObject, Wasapi.IAudioClock)

      _AudioClient.GetService(MediaFoundation.Guids.IID_IAudioStreamVolume, lActivationObject)
      _AudioStreamVolume = DirectCast(lActivationObject, Wasapi.IAudioStreamVolume)

      ' Session notifications are optional; endpoint notifications and render errors still report
      ' device loss without them.
      Try
        _AudioClient.GetService(MediaFoundation.Guids.IID_IAudioSessionControl, lActivationObject)
        _AudioSessionControl = DirectCast(lActivationObject, Wasapi.IAudioSessionControl)
        _AudioSessionControl.RegisterAudioSessionNotification(Me)
      Catch
        ' Just don't register for this info
      End Try

      ' The clock wraps the device clock; SeekInternal and EnqueueSample later set its start
      ' position, CheckLoops its offset, and GetPosition reads positions from it.
      _smxClock = New SmxClock(_openParams.Rate)
      _smxClock.SetMFClock(_AudioClock)

      ' During an open the state is still Opening here, so this call only records the requested
      ' volume; OpenInternal applies it after setting Opened.
      SetVolume(_RequestedVolume)

      ' Failure is only logged; without registration OnDeviceRemoved and OnDeviceStateChanged are
      ' not called for this player.
      lInitHResult = Smx.MMDeviceEnumerator.RegisterEndpointNotificationCallback(Me)
      _mmNotificationRegistered = (lInitHResult = SmxTypes.S_OK)
      If Not _mmNotificationRegistered Then
        ___BRDebug.Append2(___BRDebug.DebugMode, $"Failed to register rendering device for notification callback: 0x{lInitHResult.ToString("X8")} {Marshal.GetExceptionForHR(lInitHResult).Message}")
      End If

      _renderDeviceOpen = True

    Catch ex As Exception When ex.HResult = &H88890004

      ' The filter converts this HRESULT, which the message labels as a missing output device,
      ' into an exception with that text; both catch paths close the device before rethrowing.
      Dim ex2 As New Exception("Audio Output device cannot be found (error code &H88890004)")
      ___BRDebug.AppendException2(ex2)

      CloseRenderDevice()
      Throw ex2

    Catch ex As Exception
      ___BRDebug.AppendException2(ex)
      CloseRenderDevice()
      Throw

    Finally
      ' The mix format buffer is owned by the caller of GetMixFormat and the device object was
      ' only needed for activation, so both go on success and failure alike.
      Marshal.FreeCoTaskMem(lPwfx)
      SmxMethods.FinalReleaseComObject(lRenderDev, "pDevice")

      ___BRDebug.ExitMethod2(___BRDebug.DebugMode, $"({_playerNumber})")
    End Try

  End Sub

  ''' <summary>
  ''' Releases every WASAPI interface, unregisters both notification callbacks and zeroes the device
  ''' format, so it can run after a partial open as well as a full one; GetPosition returns zero
  ''' once _renderDeviceOpen is False.
  ''' </summary>
  Private Sub CloseRenderDevice()

    ___BRDebug.EnterMethod2(___BRDebug.DebugMode, $"({_playerNumber})")

    SmxMethods.FinalReleaseComObject(_AudioClient, "_AudioClient")

    SmxMethods.FinalReleaseComObject(_AudioRenderClient, "_AudioRenderClient")

    SmxMethods.FinalReleaseComObject(_AudioClock, "_AudioClock")

    SmxMethods.FinalReleaseComObject(_AudioStreamVolume, "_AudioStreamVolume")

    _smxClock?.Close()
    _smxClock = Nothing

    ' Unregistration happens only when registration succeeded, as tracked by
    ' _mmNotificationRegistered.
    If _mmNotificationRegistered Then
      If Smx.MMDeviceEnumerator IsNot Nothing Then
        Smx.MMDeviceEnumerator.UnregisterEndpointNotificationCallback(Me)
      End If
      _mmNotificationRegistered = False
    End If

    If _AudioSessionControl IsNot Nothing Then
      Try
        _AudioSessionControl.UnregisterAudioSessionNotification(Me)
      Catch ex As Exception
        ___BRDebug.Append2(___BRDebug.DebugMode, $"Did not unregister for Audio Session notifications: {ex.Message}")
      End Try
      SmxMethods.FinalReleaseComObject(_AudioSessionControl, "_AudioSessionControl")
    End If
    _mmNotificationRegistered = False

    ' Reset Render device variables
    _renderDeviceWaveFormat.cbSize = 0
    _renderDeviceWaveFormat.nAvgBytesPerSec = 0
    _renderDeviceWaveFormat.nBlockAlign = 0
    _renderDeviceWaveFormat.nChannels = 0
    _renderDeviceWaveFormat.nSamplesPerSec = 0
    _renderDeviceWaveFormat.wBitsPerSample = 0
    _renderDeviceWaveFormat.wFormatTag = 0
    _outputIntsPerFrame = 0
    _outputDevice = Nothing
    _renderDeviceOpen = False

    ___BRDebug.ExitMethod2(___BRDebug.DebugMode, $"({_playerNumber})")
  End Sub

  Private Sub CreateThreadAffineComObjects()

  End Sub

  Private Sub FreeThreadAffineComObjects()

  End Sub

  ''' <summary>
  ''' Looks up (current, requested) in the state table under _stateLock; it only tests, so callers
  ''' still set the new state themselves later.
  ''' </summary>
  Private Function CanChangeToState(newState As Smx.PlayerStateEnum) As Boolean

    SyncLock _stateLock
      Dim lResult As Boolean

      lResult = _validStateChange(GetState(), newState)

      If Not lResult Then
        ___BRDebug.ExitMethod2(___BRDebug.DebugMode, $"not valid State change from {_state} to {newState} ({_playerNumber})")
      End If

      Return lResult
    End SyncLock
  End Function

#End Region

#Region " Cue "

  ''' <summary>
  ''' Posts a cue to the reader thread and blocks up to four seconds while it seeks and fills the
  ''' queue. It returns without a result either way; callers learn the outcome from the state or the
  ''' Cued event.
  ''' </summary>
  Public Sub Cue(cueToTime As TimeSpan)
    ' Set state to Cuing and load the buffers
    ' When buffers full wait in loop

    SyncLock _seekLock
      If Not CanChangeToState(Smx.PlayerStateEnum.Cuing) Then
        ___BRDebug.ExitMethod2(___BRDebug.DebugMode, $"not valid State change from {_state} to {Smx.PlayerStateEnum.Cuing} ({_playerNumber})")
        Return
      End If
      ' Reset before the request flag is raised, so the wait below cannot be satisfied by an
      ' earlier cue.
      _cueReadyEvent.Reset()
      _ReaderThreadSeekTime = cueToTime
      _readerThreadCueRequested = True
      _cueReadyEvent.Wait(TimeSpan.FromSeconds(4))
    End SyncLock

  End Sub

  ''' <summary>
  ''' Runs on the reader thread. Negative times become zero; a source that cannot seek is refused
  ''' unless the player is just Opened, in which case SeekInternal returns 1036 without moving and
  ''' the reader fills the queue from where the source stands.
  ''' </summary>
  Private Sub CueInternal(cueToTime As TimeSpan)

    ___BRDebug.EnterMethod2(___BRDebug.DebugMode, $"({_playerNumber}) cueToTime: {cueToTime}, state:{_state}")

    Dim lLastState As Smx.PlayerStateEnum

    Try
      lLastState = GetState()

      If cueToTime < TimeSpan.Zero Then
        cueToTime = TimeSpan.Zero
      End If

      If lLastState <> Smx.PlayerStateEnum.Opened AndAlso
         Not _CanSeek Then
        Return
      End If

      ' Cuing is set before the seek, so SeekInternal records it as the state to restore and the
      ' reader loop then finds Cuing and fills the queue.
      SetState(Smx.PlayerStateEnum.Cuing)

      StopAudioClientWithReset()

      Call SeekInternal(cueToTime, False)

    Catch ex As Exception
      SetState(lLastState)
      ___BRDebug.AppendException2(ex)
      Throw

    Finally
      ___BRDebug.ExitMethod2(___BRDebug.DebugMode, $"({_playerNumber})")
    End Try

  End Sub

#End Region

#Region " Create Source Reader "

  ''' <summary>
  ''' Returns false if failed to create valid source reader
  ''' </summary>
  ''' <returns></returns>
  Private Function CreateSourceReader() As Boolean

    ' A non-positive open timeout is replaced by the library default before any reader sees the
    ' params.
    If _openParams.OpenTimeout <= TimeSpan.Zero Then
      _openParams.OpenTimeout = Smx.OpenTimeout
    End If

    ' Opus is chosen by file extension alone, compared in lower case, so 'Song.OPUS' also
    ' qualifies.
    _IsUsingOpusReader = (_openParams.SourceType = SmxTypes.AudioSourceTypeEnum.AudioFile AndAlso
                          New IO.FileInfo(_openParams.AudioSource).Extension.ToLower = ".opus")

    Try
      Dim lSourceStopwatch As Stopwatch

      lSourceStopwatch = Stopwatch.StartNew

      If _IsUsingOpusReader Then
        ' Metadata is read through a Media Foundation source, which the Opus path does not create,
        ' so it is switched off here.
        _openParams.ReadMetadata = False
        _sourceReader = New SmxOpusCoreReader
        _sourceReader.Init()
        _sourceReader.OpenSource(_openParams)
        _CanSeek = True
        _CanPause = True
        Me.Duration = _sourceReader.Duration
        _sourceWaveFormat = _sourceReader.Format
        ' Length of one output sample in reference-time ticks, used by SeekInternal to align seek
        ' targets.
        _ticksPerOutputSample = SmxTypes.ONE_REFERENCE_TIME_IN_SECS / Smx.EngineSampleRate
        _playedDuration = TimeSpan.Zero
        Call RaiseConnectEndedEvent(lSourceStopwatch.Elapsed)

      ElseIf _openParams.SourceType = SmxTypes.AudioSourceTypeEnum.AudioFile Then
        _sourceReader = New SmxFileReader2
        _sourceReader.Init()
        _sourceReader.OpenSource(_openParams)
        _CanSeek = True
        _CanPause = True
        Me.Duration = _sourceReader.Duration
        _sourceWaveFormat = _sourceReader.Format
        _ticksPerOutputSample = SmxTypes.ONE_REFERENCE_TIME_IN_SECS / Smx.EngineSampleRate
        _playedDuration = TimeSpan.Zero
        Call RaiseConnectEndedEvent(lSourceStopwatch.Elapsed)

      Else
        ' Streams and line-in share SmxNetworkLineInReader. No OpenSource call is made here,
        ' capabilities and duration are left for OnMFSourceOpened, and the source format is fixed
        ' to 16-bit stereo at the engine rate, 4 bytes per frame.
        Dim lParams As New SmxSourceReaderOpenParams

        lParams.MinQueueDuration = TimeSpan.FromSeconds(0)
        If _openParams.SourceType = SmxTypes.AudioSourceTypeEnum.LineIn Then
          ' Line-in keeps at most 200 ms inside the reader, so captured audio stays close to live.
          lParams.MaxQueueDuration = TimeSpan.FromMilliseconds(200)
        Else
          lParams.MaxQueueDuration = Me.MaxQueueDuration
        End If

        lParams.Player = Me
        lParams.SourceType = _openParams.SourceType
        lParams.OpenPlayerParams = _openParams

        _sourceReader = New SmxNetworkLineInReader(lParams)
        _sourceReader.Init()
        _sourceWaveFormat.wBitsPerSample = 16
        _sourceWaveFormat.nSamplesPerSec = Smx.EngineSampleRate
        _sourceWaveFormat.nChannels = 2
        _sourceWaveFormat.nBlockAlign = 4
        _sourceWaveFormat.nAvgBytesPerSec = CUInt(Smx.EngineSampleRate * 4)

      End If

      Return True

    Catch ex As Exception
      ' Failure sets Closing, which ends the reader loop at once; the open then waits out its
      ' timeout.
      ___BRDebug.Append2(DebugMode.Normal, "Error creating source reader:")
      ___BRDebug.AppendException2(ex)
      SetState(Smx.PlayerStateEnum.Closing)
    End Try

    Return False

  End Function

#End Region

#Region " Reader Thread "

  ''' <summary>
  ''' Owns the source reader for the whole open. It creates the reader, then loops until the state
  ''' is Closing or Closed: it services cue, seek and close requests, then tops up the buffer queue
  ''' and sleeps. On leaving the loop it closes the player, releases the Close semaphore when a
  ''' close was requested, signals the close waiter and raises Closed.
  ''' </summary>
  Private Sub ReaderThread()

    ___BRDebug.EnterMethod2(DebugMode.Verbose, "")

    Dim lSourceMinQueueDuration As TimeSpan
    Dim lCloseRequested As Boolean

    Try
      Thread.BeginThreadAffinity()

      ' Determine MinQueue duration.
      With _openParams
        ' Minimum queue depth that a cue fills to: 1 s for files, at least 2 s for streams, and
        ' zero for line-in, which reads a single buffer instead.
        Select Case .SourceType
          Case SmxTypes.AudioSourceTypeEnum.AudioFile
            lSourceMinQueueDuration = TimeSpan.FromSeconds(1)

          Case SmxTypes.AudioSourceTypeEnum.AudioStream
            lSourceMinQueueDuration = Smx.MinNetworkQueueDuration
            If lSourceMinQueueDuration < TimeSpan.FromSeconds(2) Then
              lSourceMinQueueDuration = TimeSpan.FromSeconds(2)
            End If

          Case Else
            ' USB, but not initialised yet.
            ' We'll set it later.
        End Select
      End With

      If CreateSourceReader() Then
        _openReadyEvent.Set()
      End If

      ' _state is read without the lock; a change made by CloseInternal or by a failed
      ' CreateSourceReader is seen on the next check.
      While _state <> Smx.PlayerStateEnum.Closing AndAlso
            _state <> Smx.PlayerStateEnum.Closed

        ' The flag is cleared before acting, so the cue is handled once even if CueInternal
        ' throws.
        If _readerThreadCueRequested Then
          _readerThreadCueRequested = False
          CueInternal(_ReaderThreadSeekTime)

          ' A refused cue leaves the state as it was, so only the waiting caller is released.
          If GetState() <> Smx.PlayerStateEnum.Cuing Then
            _cueReadyEvent.Set()
            Continue While
          End If

          ' Ensure buffer is not too empty.
          Dim lCueFillBuffersElapsed As Stopwatch = Stopwatch.StartNew
          If _openParams.SourceType = SmxTypes.AudioSourceTypeEnum.LineIn Then
            ' Only put one buffer on the queue.
            Call ReadBufferInternal()
          Else
            ' Fills until the minimum depth is queued, the source reaches EOF or 5 s pass; with a
            ' rate other than 1 each read is also pushed through time stretching.
            While _bufferQueue.Queued < lSourceMinQueueDuration

              ReadBufferInternal()
              If _openParams.Rate <> 1 Then
                _bufferQueue.PushAndPopNextStretchedBuffers()
              End If

              If _IsEOF OrElse lCueFillBuffersElapsed.ElapsedMilliseconds >= 5000 Then
                Exit While
              End If
            End While
          End If

          ' Signal we're done.
          SetState(Smx.PlayerStateEnum.Cued)
          _cueReadyEvent.Set()

          Call RaiseCuedEvent()
        End If

        If _readerThreadSeekRequested Then

          ' The target is copied and the request cleared before seeking; SeekInternal adjusts
          ' lSeekTo through ByRef without touching the shared field.
          Dim lSeekTo As TimeSpan = _ReaderThreadSeekTime

          _ReaderThreadSeekTime = TimeSpan.MinValue
          _readerThreadSeekRequested = False

          ' Held so the seek cannot run while a read or the stale-buffer discard below is using
          ' the source.
          SyncLock _ReadLock
            SeekInternal(lSeekTo, False)
          End SyncLock
          ' Signalled even when SeekInternal refused or failed, so Seek's wait ends and Seek
          ' returns S_OK whatever the internal result.
          _seekReadyEvent.Set()

        End If

        ' Close is handled last in a pass, after any cue or seek taken in the same pass.
        If _readerThreadCloseRequested Then
          _readerThreadCloseRequested = False
          lCloseRequested = True
          Exit While
        End If

        Dim lNeedQueueMore As Boolean = True

        ' Network streams still buffer when cued or opened to discard 
        ' otherwise the absolute position of the audio in the stream cannot be kept track of.
        If _state = Smx.PlayerStateEnum.Cued OrElse
           _state = Smx.PlayerStateEnum.Opened Then

          ' Applies only to streams with DiscardCueBuffersUntilPlay and only once the minimum
          ' depth is queued.
          If _openParams.SourceType = SmxTypes.AudioSourceTypeEnum.AudioStream AndAlso
             _openParams.DiscardCueBuffersUntilPlay AndAlso
             _bufferQueue.Queued >= lSourceMinQueueDuration Then

            SyncLock _ReadLock
              Dim lSample As SmxSampleInfo = _sourceReader.PeekSample
              If lSample IsNot Nothing AndAlso lSample.Duration > TimeSpan.Zero Then
                ' Buffers queued more than the minimum duration ago count as stale; with a 2 s
                ' minimum, a buffer added 2.5 s ago is dropped from the front.
                Dim lTooOld As Date = Date.UtcNow - lSourceMinQueueDuration
                Dim lBuffer As AudioBuffer

                ' Buffer can have been pushed beyond what was read
                ' due to the Loop logic over-reading
                While _bufferQueue.Queued >= lSourceMinQueueDuration
                  ' Reaching this point means the queue is deep enough; lNeedQueueMore is turned
                  ' back on only if a stale buffer is dropped or the queue reports no front
                  ' buffer.
                  lNeedQueueMore = False
                  If _sourceReader Is Nothing OrElse _sourceReader.IsEof Then
                    Exit While
                  End If
                  lBuffer = _bufferQueue.PeekNext
                  If lBuffer Is Nothing Then
                    lNeedQueueMore = True
                    Exit While
                  End If
                  ' Stops at the first fresh buffer, so about the newest minimum duration of audio
                  ' stays queued and playback starts close to live.
                  If lBuffer.AddedToBufferDateStamp < lTooOld Then
                    _bufferQueue.RemoveFront()
                    lNeedQueueMore = True
                  Else
                    lNeedQueueMore = False
                    Exit While
                  End If
                End While
              End If
            End SyncLock
          End If
        End If

        ' If we are playing, paused or cued make sure we aren't getting more
        ' buffers than fits in the queue. 
        If lNeedQueueMore Then
          ' Opened is not listed, so after an open nothing is read here until a cue or play;
          ' Seeking and Cuing are left to their own handlers.
          Select Case _state
            Case Smx.PlayerStateEnum.Paused, Smx.PlayerStateEnum.Playing, Smx.PlayerStateEnum.Cued
              ' Queued samples are converted to seconds at the source rate and compared with the
              ' cap: 96000 available samples at 48000 Hz is 2 s, so another read happens only if
              ' MaxQueueDuration exceeds 2 s.
              If CDbl(_bufferQueue.AvailableSamples) / _sourceReader.Format.nSamplesPerSec < MaxQueueDuration.TotalSeconds Then
                If Not _IsEOF Then
                  Call ReadBufferInternal()
                End If
                If _openParams.Rate <> 1 Then
                  _bufferQueue.PushAndPopNextStretchedBuffers()
                End If
              End If
          End Select
        End If

        ' Streams are polled less often than files or line-in, whose 20 ms matches the peak
        ' spacing.
        If _openParams.SourceType = SmxTypes.AudioSourceTypeEnum.AudioStream Then
          Thread.Sleep(50)
        Else
          Thread.Sleep(PEAK_FREQ_MS)
        End If

      End While

      ' Reached after any exit from the loop; CloseInternal does nothing when the state is already
      ' Closing or Closed, as after a failed open.
      Try
        CloseInternal(SmxTypes.AudioEndReachedReasonEnum.FromCloseMethod,
                      True)
      Catch ex As Exception
        ___BRDebug.AppendException2(ex)
      End Try

      ' This is where the semaphore taken by Close is released. The check on CurrentCount avoids
      ' releasing a semaphore nobody holds. The Try covers another thread releasing it between
      ' the check and the Release. Without a Close request, Open still holds it.
      If lCloseRequested AndAlso _FileChangeInProgressSemaphore.CurrentCount = 0 Then
        Try
          _FileChangeInProgressSemaphore.Release()
        Catch ex As Exception
          ' Swallow this exception.
        End Try
      End If

      ' Set only on this path; Close waits on it for up to four seconds.
      _closeReadyEvent.Set()

    Catch ex As Exception
      ___BRDebug.AppendException2(ex)
      ' The reader cannot carry on, so the player is closed here.
      Try
        CloseInternal(SmxTypes.AudioEndReachedReasonEnum.SourceError, True)
      Catch ex2 As Exception
        ___BRDebug.AppendException2(ex2)
      End Try
    End Try

    ___BRDebug.Append2(___BRDebug.DebugMode, "Raising Closed event")
    ' Raised after both the normal and the failed path, once the reader thread has finished with
    ' the source.
    RaiseClosedEvent()

    ___BRDebug.ExitMethod2(DebugMode.Verbose, "")
  End Sub

#End Region

#Region " Player Thread "

  ''' <summary>
  ''' Render loop for one open source: while Playing it checks loops, copies the next buffer into
  ''' the device and tests the end conditions, raising AudioEndReached at most once. It wakes every
  ''' 10 ms until a fatal condition or the Closing or Closed state clears lContinueLoop, then
  ''' reverts MMCSS and closes the source reader.
  ''' </summary>
  Private Sub PlayerThread()

    ' Based on example in WASAPI documentation
    ' https://docs.microsoft.com/en-us/windows/desktop/coreaudio/rendering-a-stream

    ___BRDebug.EnterMethod2(___BRDebug.DebugMode, $"({_playerNumber})")

    Dim lMMCSSTaskIndex As UInteger
#Disable Warning IDE0059 ' Unnecessary assignment of a value
    Dim lAvSetMmThreadCharacteristics As New IntPtr(0)
#Enable Warning IDE0059 ' Unnecessary assignment of a value
    Dim lCurrentPlayPosition As TimeSpan
    Dim lNoMoreData As Boolean
    Dim lEndReachCalled As Boolean
    Dim lContinueLoop As Boolean = True
#Disable Warning IDE0059 ' Unnecessary assignment of a value
    Dim lPaddingFrameCount As UInteger = 0
#Enable Warning IDE0059 ' Unnecessary assignment of a value

    ' Only used as a timer for the 10 ms pause and PostRenderWait; nothing ever sets it.
    Dim lWaitOneHandle As New ManualResetEvent(False)
    Dim lUseMMCSS As Boolean = Smx.UseMMCSS

    ' Starts the starvation clock now, so the first Playing pass does not compare against an old
    ' time.
    _lastBufferRenderTimeUtc = Date.UtcNow

    ' Turns off the runtime's automatic cleanup of COM wrappers for this thread, which keeps using
    ' the render objects across passes.
    Thread.CurrentThread.DisableComObjectEagerCleanup()

    ' Registers the thread with the multimedia scheduler; the three known error codes turn that
    ' off, any other returned value counts as success and is reverted when the loop ends.
    If lUseMMCSS Then
      Thread.BeginThreadAffinity()
      lAvSetMmThreadCharacteristics = NativeMethods.AvSetMmThreadCharacteristics(Smx.MMCSSClassName, lMMCSSTaskIndex)
      Select Case lAvSetMmThreadCharacteristics.ToInt32
        Case 1550 ' ERROR_INVALID_TASK_NAME
          ___BRDebug.Append2(___BRDebug.DebugMode, $"Renderer: Not using MMCSS as Task Name '{Smx.MMCSSClassName}' is invalid.")
          lUseMMCSS = False
        Case 1314 ' ERROR_PRIVILEGE_NOT_HELD
          ___BRDebug.Append2(___BRDebug.DebugMode, "Renderer: Not using MMCSS as privilege not held.")
          lUseMMCSS = False
        Case 1551 ' ERROR_INVALID_TASK_INDEX
          ___BRDebug.Append2(___BRDebug.DebugMode, "Renderer: Not using MMCSS as Task Index is invalid.")
          lUseMMCSS = False
        Case Else
          ___BRDebug.Append2(___BRDebug.DebugMode, $"Renderer: Using MMCSS Task Name '{Smx.MMCSSClassName}'")
      End Select
      If Not lUseMMCSS Then
        Thread.EndThreadAffinity()
      End If
    Else
      ___BRDebug.Append2(___BRDebug.DebugMode, $"Renderer: Not using MMCSS as {NameOf(Smx.UseMMCSS)} is not set.")
    End If

    Do
      ' While ExitLoop is rearranging loops, the whole state handling is skipped for the pass, so
      ' nothing renders and no end check runs.
      If Not _dumpingLoop Then

        Select Case _state
          Case Smx.PlayerStateEnum.Paused
            lEndReachCalled = False
            ' Paused line-in keeps at most 1 s of capture queued, dropping the oldest, so resuming
            ' does not replay a long backlog.
            If _openParams.SourceType = SmxTypes.AudioSourceTypeEnum.LineIn Then
              While _bufferQueue.Queued > TimeSpan.FromSeconds(1)
                _bufferQueue.RemoveFront()
              End While
            End If

          Case Smx.PlayerStateEnum.Playing

            lEndReachCalled = False

            ' Position without the rate adjustment, the same scale as loop start and end times.
            lCurrentPlayPosition = PositionNoRateAdjust

            If _Loops.Any Then
              CheckLoops(lCurrentPlayPosition)
            End If

            Dim lRenderNextBufferResult As Integer = RenderNextBuffer()
            ' An invalidated device raises the end event but, unlike the checks below, leaves
            ' lContinueLoop set, so the loop keeps running until the player is closed.
            If lRenderNextBufferResult = &H88890004 Then
              EndReachedDescription = "Render Device Invalidated"
              lEndReachCalled = True
              Exit Select
            End If

            ' Check whether has played for specified max duration.
            If _MaxDuration > TimeSpan.Zero Then
              Dim lCurrentTime As TimeSpan
              ' With IndependentPlayTime the limit is measured in wall-clock time spent playing,
              ' otherwise against the play position.
              If _openParams.IndependentPlayTime Then
                lCurrentTime = Me.TimePlaying
              Else
                lCurrentTime = lCurrentPlayPosition
              End If
              If lCurrentTime >= _MaxDuration Then
                EndReachedDescription = "MaxDuration reached"
                lEndReachCalled = True
                Exit Select
              End If
            End If

            ' Do not check for the end while the source is connecting or buffering
            If Not _IsUsingOpusReader Then
              ' A stream that is connecting or buffering must not be judged by the EOF and
              ' starvation checks below, so the pass stops here.
              Dim lConnectionState As ISmxSourceReader.ConnectionStateEnum = _sourceReader.ConnectionState
              If lConnectionState = ISmxSourceReader.ConnectionStateEnum.Connecting OrElse
                 lConnectionState = ISmxSourceReader.ConnectionStateEnum.Buffering Then
                Exit Select
              End If
            End If

            ' Set asynchronously by OnDeviceRemoved or OnSessionDisconnected; this ends the loop
            ' for good.
            If _endReachedReason = SmxTypes.AudioEndReachedReasonEnum.DeviceRemoved OrElse
               _endReachedReason = SmxTypes.AudioEndReachedReasonEnum.SessionDeviceRemoval Then
              EndReachedDescription = "Render Device Removed"
              lEndReachCalled = True
              lContinueLoop = False
              Exit Select
            End If

            If _endReachedReason = SmxTypes.AudioEndReachedReasonEnum.RenderDeviceError Then
              EndReachedDescription = $"Render Device Error (0x{lRenderNextBufferResult.ToString("X8")})"
              lEndReachCalled = True
              lContinueLoop = False
              Exit Select
            End If

            ' Skipped for streams and with a debugger attached, since stepping stalls rendering.
            ' With a 2 s threshold and a 100 ms client buffer, playback ends when nothing has been
            ' written for more than 2.1 s.
            If _openParams.SourceType <> SmxTypes.AudioSourceTypeEnum.AudioStream AndAlso
               Not Debugger.IsAttached AndAlso
               Smx.StarvationThreshold > TimeSpan.Zero AndAlso
               _lastBufferRenderTimeUtc + Smx.StarvationThreshold + Smx.AudioClientBufferSize < Date.UtcNow Then
              EndReachedDescription = "Starvation"
              lEndReachCalled = True
              lContinueLoop = False
              Exit Select
            End If

            ' End of source is final only once the queue is empty and the device has played out
            ' the frames it still holds.
            If IsEof AndAlso _bufferQueue.AvailableSamples <= 0 Then

              ' No more samples waiting, see how many are in the render buffer
              lRenderNextBufferResult = _AudioClient.GetCurrentPadding(lPaddingFrameCount)
              If lRenderNextBufferResult = &H88890004 Then
                EndReachedDescription = "Render Device Invalidated"
                lEndReachCalled = True
                lContinueLoop = False
                Exit Select
              End If

              ' After the padding reaches zero the thread still sleeps one last buffer's length,
              ' e.g. 100 ms, before ending.
              If lPaddingFrameCount <= 0 Then

                ' Wait the duration of the last buffer to render to allow it to drain off
                Thread.Sleep(CInt(_lastBufferDuration.TotalMilliseconds))

                ' PostRenderWait applies only to a natural end of source, not to errors or device
                ' loss.
                If _endReachedReason = SmxTypes.AudioEndReachedReasonEnum.EndOfSource Then
                  If Smx.PostRenderWait > TimeSpan.Zero Then
                    ___BRDebug.Append2(___BRDebug.DebugMode, $"Renderer: PostRenderWait is set, waiting for {Smx.PostRenderWait}")
                    lWaitOneHandle.WaitOne(Smx.PostRenderWait)
                  End If
                End If

                lEndReachCalled = True
                lContinueLoop = False

              End If
            End If

          ' Only a close requested through Close (reason FromCloseMethod) raises an end event
          ' here; a close for any other reason ends the loop silently.
          Case Smx.PlayerStateEnum.Closed,
               Smx.PlayerStateEnum.Closing

            If _endReachedReason = SmxTypes.AudioEndReachedReasonEnum.FromCloseMethod Then
              EndReachedDescription = "Player is being closed"
              lEndReachCalled = True
            End If
            lContinueLoop = False
        End Select

      End If

      ' lNoMoreData latches, so each run of this thread raises AudioEndReached at most once even
      ' if several checks fire.
      If lEndReachCalled AndAlso Not lNoMoreData Then
        lEndReachCalled = False
        lNoMoreData = True

        If Not String.IsNullOrWhiteSpace(_endReachedDescription) Then
          ' The position is rate-adjusted only when time stretching is in use.
          Call RaiseAudioEndReachedEvent(GetPosition(_openParams.Rate <> 1),
                                         New Exception(_endReachedDescription),
                                         _endReachedReason.Value
                                         )
        Else
          Call RaiseAudioEndReachedEvent(GetPosition(_openParams.Rate <> 1),
                                         Nothing,
                                         _endReachedReason.Value
                                         )
        End If
      End If

      ' If we are still playing, not being closed and no more audio has been put on the render buffer then continue 
      If lContinueLoop Then lWaitOneHandle.WaitOne(10)

    Loop While lContinueLoop

    lWaitOneHandle.Dispose()

    If lUseMMCSS Then
      NativeMethods.AvRevertMmThreadCharacteristics(lAvSetMmThreadCharacteristics)
      Thread.EndThreadAffinity()
    End If

    ' The reader is closed once rendering has stopped, whatever ended the loop.
    _sourceReader?.Close()

    ___BRDebug.ExitMethod2(___BRDebug.DebugMode, $"({_playerNumber})")

  End Sub

  ''' <summary>
  ''' Raises the end event at once with the HRESULT's system message and reason SourceError, without
  ''' waiting for the queue to drain.
  ''' </summary>
  Friend Sub OnSourceError(hr As Integer)
    Dim ex As New Win32Exception(hr)
    EndReachedDescription = ex.Message
    Call RaiseAudioEndReachedEvent(GetPosition(_openParams.Rate <> 1), ex, SmxTypes.AudioEndReachedReasonEnum.SourceError)
  End Sub

  ''' <summary>
  ''' Takes over a newly opened Media Foundation source, possibly again after a reconnect: previous
  ''' source, metadata provider and descriptor are released first, then format, capabilities and
  ''' duration are read from the reader and metadata is fetched in the background when requested.
  ''' </summary>
  Friend Sub OnMFSourceOpened(source As MediaFoundation.IMFMediaSource,
                              timeTaken As TimeSpan)

    SmxMethods.FinalReleaseComObject(_MediaSource, "_MediaSource")
    SmxMethods.FinalReleaseComObject(_MetadataProvider, "_MetadataProvider")
    SmxMethods.FinalReleaseComObject(_PresentationDescriptor, "_PresentationDescriptor")

    _MediaSource = source
    _sourceWaveFormat = _sourceReader.Format
    _CanSeek = _sourceReader.CanSeek
    _CanPause = _sourceReader.CanPause
    Me.Duration = _sourceReader.Duration
    _ticksPerOutputSample = SmxTypes.ONE_REFERENCE_TIME_IN_SECS / Smx.EngineSampleRate
    _playedDuration = TimeSpan.Zero

    If _openParams.ReadMetadata Then
      ' Get Metadata
      _MediaSource.CreatePresentationDescriptor(_PresentationDescriptor)
      Dim lActivationObject As Object = Nothing
      ' MFGetService returns 0 on success; a source without a metadata service simply has no
      ' metadata.
      If NativeMethods.MFGetService(_MediaSource, MediaFoundation.Guids.Services.MF_METADATA_PROVIDER_SERVICE, MediaFoundation.Guids.IID_IMFMetadataProvider, lActivationObject) = 0 Then
        _MetadataProvider = CType(lActivationObject, MediaFoundation.IMFMetadataProvider)
        Call AcquireMetadataAsync()
      End If
    End If

    RaiseConnectEndedEvent(timeTaken)

  End Sub

  ''' <summary>
  ''' The description is updated synchronously, so EndReachedDescription is current before any
  ''' handler runs; the event itself is raised on the thread pool.
  ''' </summary>
  Friend Sub RaiseAudioEndReachedEvent(position As TimeSpan,
                                       ex As Exception,
                                       reason As SmxTypes.AudioEndReachedReasonEnum)
    Me.EndReachedDescription = If(ex?.Message, reason.ToString)
    ___BRDebug.Append2(___BRDebug.DebugMode, $"Raising AudioEndReached event, reason: {_endReachedDescription} ({_playerNumber})")
    Task.Run(Sub() RaiseEvent AudioEndReached(Me, New SmxPlayerAudioEndReachedEventArgs(ex, position, reason)))
  End Sub

  ''' <summary>
  ''' Each helper below queues its event with Task.Run, so the reader, render and device-callback
  ''' threads never wait for handlers.
  ''' </summary>
  Friend Sub RaiseBufferingStartedEvent()
    Task.Run(Sub() RaiseEvent BufferingStarted(Me, New SmxBufferingStartedEventArgs))
  End Sub

  Friend Sub RaiseBufferingEndedEvent()
    Task.Run(Sub() RaiseEvent BufferingEnded(Me, New SmxBufferingEndedEventArgs))
  End Sub

  Friend Sub RaiseConnectStartedEvent(attemptNumber As Integer)
    Task.Run(Sub() RaiseEvent ConnectStarted(Me, New SmxConnectStartedEventArgs(attemptNumber)))
  End Sub

  Friend Sub RaiseConnectEndedEvent(timeTaken As TimeSpan)
    Task.Run(Sub() RaiseEvent Connected(Me, New SmxConnectEndedEventArgs(timeTaken)))
  End Sub

  Friend Sub RaiseConnectFailedEvent()
    Task.Run(Sub() RaiseEvent ConnectFailed(Me, New SmxConnectFailedEventArgs()))
  End Sub

  Friend Sub RaiseReconnectStartedEvent(attemptNumber As Integer)
    Task.Run(Sub() RaiseEvent ReconnectStarted(Me, New SmxConnectStartedEventArgs(attemptNumber)))
  End Sub

  Friend Sub RaiseLoopStartedEvent(reference As Long,
                                   position As TimeSpan,
                                   repeatsDone As Long)
    Task.Run(Sub() RaiseEvent LoopStarted(Me, New SmxLoopStartedEventArgs(reference, position, repeatsDone)))
  End Sub

  Friend Sub RaiseLoopEndedEvent(reference As Long,
                                 position As TimeSpan,
                                 repeatsDone As Long,
                                 exitType As Smx.LoopExitedType)
    Task.Run(Sub() RaiseEvent LoopEnded(Me, New SmxLoopEndedEventArgs(reference, position, repeatsDone, exitType)))
  End Sub

  Friend Sub RaiseCuedEvent()
    Task.Run(Sub() RaiseEvent Cued(Me, New SmxPlayerCuedEventArgs))
  End Sub

  Friend Sub RaiseStartedEvent()
    Task.Run(Sub() RaiseEvent Started(Me, New SmxPlayerStartedEventArgs))
  End Sub

  Friend Sub RaiseSeekedEvent(fromPosition As TimeSpan, toPosition As TimeSpan)
    Task.Run(Sub() RaiseEvent Seeked(Me, New SmxPlayerSeekedEventArgs(fromPosition, toPosition)))
  End Sub

  Friend Sub RaiseStoppedEvent(durationPlayed As TimeSpan)
    Task.Run(Sub() RaiseEvent Stopped(Me, New SmxPlayerStoppedEventArgs(durationPlayed)))
  End Sub

  Friend Sub RaiseClosedEvent()
    Task.Run(Sub() RaiseEvent Closed(Me, New SmxPlayerClosedEventArgs))
  End Sub

  Friend Sub RaiseMetadataChangedEvent()
    Task.Run(Sub() RaiseEvent MetadataChanged(Me, EventArgs.Empty))
  End Sub

  ''' <summary>
  ''' Copies as much of the front buffer as fits into the device buffer. Returns 1 when nothing is
  ''' queued, 0 when too little room is free, the GetBuffer result after a copy attempt, or the
  ''' HRESULT of any exception, which PlayerThread checks for device invalidation.
  ''' </summary>
  Private Function RenderNextBuffer() As Integer
    Dim lResult As Integer = &H1

    Try

      ' An empty queue gets one chance to produce stretched audio before the pass gives up.
      Dim lNextBuffer As AudioBuffer = _bufferQueue.GetNext()
      If lNextBuffer Is Nothing Then
        Call _bufferQueue.PushAndPopNextStretchedBuffers()
        lNextBuffer = _bufferQueue.GetNext
      End If

      If lNextBuffer Is Nothing Then
        Return lResult
      End If

      lResult = _AudioClient.GetCurrentPadding(_clientPadding)
      If lResult <> SmxTypes.S_OK Then
        Marshal.ThrowExceptionForHR(lResult)
      End If

      ' Device buffer size in frames, e.g. 100 ms at 48000 Hz gives 4800; subtracting the padding
      ' still queued in the device gives the free frames.
      Dim lBufferFramesToUse As Integer = CInt(_BufferDuration.TotalSeconds * _outputWaveFormat.Format.nSamplesPerSec)

      ' Calculate how much we can put in the render buffer
      Dim lFramesAvailable As Integer = CInt(lBufferFramesToUse - _clientPadding)
      ' A quarter of the buffer's frames, 1200 in that example, is the least free room worth a
      ' partial write.
      Dim lIntsAvailable As Integer = CInt(lBufferFramesToUse / 4)

      ' How many 'free' frames have we to fill with data?
      ' 1 Frame is the number of audio samples for all the channels
      _dataFramesAvailable = CUInt(((lNextBuffer.DataLength - lNextBuffer.DataOffset) * 4) / _outputWaveFormat.Format.nBlockAlign)

      Dim lCopyFrames As Integer
      Dim lDataInts As Integer
      ' The remaining data is counted in frames from its 4-byte integers: 1000 integers are 1000
      ' stereo frames or 250 frames of an 8-channel, 16-byte block. The whole remainder is copied
      ' if it fits, a partial copy is made if at least a quarter is free, otherwise nothing is
      ' written; with 4800 frames and padding 3000, a 2000-frame remainder gets 1800 frames
      ' copied, while padding 4000 leaves 800 free and skips the pass.
      If lFramesAvailable >= _dataFramesAvailable Then
        lCopyFrames = CInt(_dataFramesAvailable)
        lDataInts = CInt((lCopyFrames * _outputWaveFormat.Format.nBlockAlign) / 4)
      ElseIf lFramesAvailable >= lIntsAvailable Then
        lCopyFrames = lFramesAvailable
        lDataInts = CInt((lFramesAvailable * _outputWaveFormat.Format.nBlockAlign) / 4)
      Else
        Return 0
      End If

      If lCopyFrames > 0 Then

        ' Get destination buffer
        lResult = _AudioRenderClient.GetBuffer(CUInt(lCopyFrames), _pClientData)

        If lResult = SmxTypes.S_OK Then
          ' Copy local buffer to audio buffer
          Marshal.Copy(lNextBuffer.Data, lNextBuffer.DataOffset, _pClientData, lDataInts)
          ' Release buffer to send to render device
          _AudioRenderClient.ReleaseBuffer(CUInt(lCopyFrames), Wasapi.AudioClientBufferFlags.None)

          ' Marks progress for the starvation check in PlayerThread.
          _lastBufferRenderTimeUtc = Date.UtcNow

          ' A partly copied buffer stays at the front with its offset advanced, so the next pass
          ' continues mid-buffer.
          If lNextBuffer.DataOffset + lDataInts = lNextBuffer.DataLength Then
            _bufferQueue.RemoveFront()
          Else
            lNextBuffer.DataOffset += lDataInts
          End If

          ' Kept for the drain wait at end of source.
          _lastBufferDuration = lNextBuffer.RealDuration
        End If
      End If

    Catch ex As Exception
      lResult = ex.HResult
      ___BRDebug.Append2(DebugMode.Verbose, $"RenderNextBuffer: 0x{ex.HResult.ToString("X8")}: {ex.Message}")
    End Try

    Return lResult
  End Function

  ''' <summary>
  ''' Reads one sample from the source and hands it to EnqueueSample under _ReadLock, so it never
  ''' overlaps a seek or loop dump. Nothing is read at EOF or when the queue already holds
  ''' MaxQueueDuration.
  ''' </summary>
  Private Sub ReadBufferInternal()

    Try

      SyncLock _ReadLock
        If _openParams.Rate.Equals(1) Then
          If _IsEOF Then
            ' Must check IsEOF here as it may have been set
            ' since the Reader Thread passed this in.
            Return
          End If
        Else
          ' With stretching, EOF alone does not stop the call while stretched or unprocessed audio
          ' remains; EnqueueSample still ignores new samples once EOF is set.
          If _IsEOF AndAlso _bufferQueue.UnprocessedSamples = 0 AndAlso _bufferQueue.Queued = TimeSpan.Zero Then
            Return
          End If
        End If

        ' Ensure enough room in queue
        If _bufferQueue.Queued >= MaxQueueDuration Then
          Return
        End If

        If _sourceReader IsNot Nothing Then
          ' The Opus reader's result goes straight to EnqueueSample, which ignores Nothing; for
          ' other readers Nothing together with reader EOF is what marks the player EOF.
          If _IsUsingOpusReader Then
            EnqueueSample(_sourceReader.GetSample())
          Else
            Dim lSampleInfo As SmxSampleInfo = _sourceReader.GetSample()
            If lSampleInfo IsNot Nothing Then
              EnqueueSample(lSampleInfo)
            ElseIf _sourceReader.IsEof Then
              Me.IsEof = True
            End If
          End If
        Else
          Debugger.Break()
        End If
      End SyncLock

    Catch ex As Exception
      ___BRDebug.Append2(DebugMode.Verbose, $"ReadBuffer: {ex.Message}")
    End Try

  End Sub

#End Region

#Region " Stop / Pause / Play "

  ''' <summary>
  ''' Checks the transition on the caller's thread, then pauses on a new thread: time played is
  ''' banked, the device is stopped without reset so its queued audio resumes on play, and Paused is
  ''' raised. The task completes with 0 when paused, 1 when refused, and 1011 when the player was
  ''' not playing, for example in Opened, which the table allows.
  ''' </summary>
  Public Function PauseAsync() As Task(Of Integer)

    ___BRDebug.EnterMethod2(___BRDebug.DebugMode, $"({_playerNumber})")

    Dim lResult As New TaskCompletionSource(Of Integer)

    If Not CanChangeToState(Smx.PlayerStateEnum.Pausing) Then
      lResult.SetResult(1)
      ___BRDebug.ExitMethod2(___BRDebug.DebugMode, $"not valid State change from {_state} to {Smx.PlayerStateEnum.Pausing} ({_playerNumber})")
      Return lResult.Task
    End If

    Dim lThread As New Thread(
      Sub()
        Dim lRaisePausedEvent As Boolean

        Try

          If GetState() = Smx.PlayerStateEnum.Playing Then
            ' Adds this run's wall-clock time to _baseTimePlayed, which TimePlaying sums.
            _baseTimePlayed += (Date.UtcNow - _lastPlayStartTimeUtc).Value
            _lastPlayStartTimeUtc = Nothing

            StopAudioClient()

            SetState(Smx.PlayerStateEnum.Paused)

            lResult.SetResult(0)
            lRaisePausedEvent = True
          Else
            lResult.SetResult(1011)
          End If

          If lRaisePausedEvent Then
            ' Send paused event
            RaiseEvent Paused(Me, New SmxPlayerPausedEventArgs)
          End If

        Catch ex As Exception
          ___BRDebug.Append2(DebugMode.Verbose, $"0x{ex.HResult.ToString("X8")} : {ex.Message}")
          lResult.SetException(ex)
        End Try

      End Sub)

    lThread.Start()

    ___BRDebug.ExitMethod2(___BRDebug.DebugMode, $"({_playerNumber})")

    Return lResult.Task

  End Function

  ''' <summary>
  ''' Starts playback from Cued or Paused on a new highest-priority foreground thread: restarts the
  ''' reader, resets the starvation clock, starts the device and records the start time. The task
  ''' completes with 1 when refused, otherwise with the device Start HRESULT, or 0 if the state was
  ''' neither Cued nor Paused when the thread ran.
  ''' </summary>
  Public Function PlayAsync() As Task(Of Integer)

    Dim lResult As New TaskCompletionSource(Of Integer)

    If Not CanChangeToState(Smx.PlayerStateEnum.Playing) Then
      lResult.SetResult(1)
      Return lResult.Task
    End If

    Dim lStartResult As Integer = 0

    Dim lThread As New Thread(Sub()

                                Try
                                  If _state = Smx.PlayerStateEnum.Cued OrElse
                                     _state = Smx.PlayerStateEnum.Paused Then

                                    ' A paused line-in would resume with stale capture, so its
                                    ' queue is emptied first.
                                    If _state = Smx.PlayerStateEnum.Paused AndAlso
                                       _openParams.SourceType = SmxTypes.AudioSourceTypeEnum.LineIn Then
                                      _bufferQueue.Clear()
                                    End If

                                    _sourceReader?.Start()
                                    ' Reset before starting so the time spent paused or cued does
                                    ' not count as starvation.
                                    _lastBufferRenderTimeUtc = Date.UtcNow
                                    lStartResult = StartAudioClient()
                                    _lastPlayStartTimeUtc = Date.UtcNow
                                    SetState(Smx.PlayerStateEnum.Playing)
                                    RaiseStartedEvent()
                                  End If

                                  lResult.SetResult(lStartResult)

                                Catch ex As Exception
                                  ___BRDebug.Append2(DebugMode.Verbose, $"0x{ex.HResult.ToString("X8")} : {ex.Message}")
                                  lResult.SetException(ex)
                                End Try

                              End Sub)
    lThread.IsBackground = False
    lThread.Priority = ThreadPriority.Highest
    lThread.Start()

    ___BRDebug.ExitMethod2(___BRDebug.DebugMode, $"({_playerNumber})")

    Return lResult.Task

  End Function

#End Region

#Region " Seek "

  ''' <summary>
  ''' Stores the clamped request first, so a volume set while closed or opening is applied by the
  ''' next open. The level goes to the device channel pair of the SMX channel, so channel 2 sets
  ''' channels 4 and 5. Returns -1 when closed, closing or opening, 1 without a volume interface,
  ''' otherwise the last SetChannelVolume result.
  ''' </summary>
  Public Function SetVolume(newVolume As Single) As Integer
    ' Clamped to 0..1, e.g. 1.3 becomes 1 and -0.2 becomes 0.
    _RequestedVolume = Math.Max(Math.Min(newVolume, 1), 0)

    Dim lResult As Integer = 1
    SyncLock _stateLock
      Dim lPlayerState As Smx.PlayerStateEnum
      Dim lOpenParams As SmxOpenSourceParams

      lPlayerState = GetState()

      Select Case lPlayerState
        Case Smx.PlayerStateEnum.Closed,
             Smx.PlayerStateEnum.Closing,
             Smx.PlayerStateEnum.Opening
          Return -1
      End Select

      lOpenParams = _openParams
      Try
        If _AudioStreamVolume IsNot Nothing AndAlso
           lOpenParams IsNot Nothing Then
          Dim lChannelCount As UInteger = CUInt(lOpenParams.Channels * 2)
          newVolume = Math.Min(Math.Max(newVolume, 0), 1)
          lResult = _AudioStreamVolume.SetChannelVolume(lChannelCount, newVolume)
          If lResult = SmxTypes.S_OK Then
            ' The second channel is set only when the first accepted the level; _LastSetVolume
            ' records the value at that point.
            lResult = _AudioStreamVolume.SetChannelVolume(CUInt(lChannelCount + 1), newVolume)
            _LastSetVolume = newVolume
          End If
        End If
      Catch
      End Try

    End SyncLock

    Return lResult

  End Function

  ''' <summary>
  ''' Posts a seek to the reader thread and waits up to four seconds. Returns 0 when the transition
  ''' is refused, S_OK when the reader finished in time, -1 on timeout.
  ''' </summary>
  Public Function Seek(newPosition As TimeSpan) As Integer

    SyncLock _seekLock
      If Not CanChangeToState(Smx.PlayerStateEnum.Seeking) Then
        Return 0
      End If

      ' Reset before posting, as in Cue, so only this request's completion ends the wait.
      _seekReadyEvent.Reset()
      _ReaderThreadSeekTime = newPosition
      _readerThreadSeekRequested = True
      _seekIsFromLoop = False
      If _seekReadyEvent.Wait(TimeSpan.FromSeconds(4)) Then
        Return SmxTypes.S_OK
      End If

      Return -1
    End SyncLock
  End Function

  ''' <summary>
  ''' Performs a seek on the reader thread: stops and flushes the source, resets the device, clears
  ''' peaks and queue, clamps and aligns the target, repositions clock and source, resets loops
  ''' unless called for a loop, and restarts. The entry state is restored in Finally, so a seek from
  ''' Playing resumes playing and one from Cuing stays Cuing. Returns 1036 for a non-seekable source
  ''' and 1011 if a seek already runs; exceptions are logged and the result stays S_OK.
  ''' </summary>
  Private Function SeekInternal(ByRef seekPosition As TimeSpan,
                                fromLoopEvent As Boolean) As Integer
    ___BRDebug.EnterMethod(DebugMode.Verbose, $"seekPosition:{seekPosition}, fromLoopEvent:{fromLoopEvent}")

    Dim lResult As Integer = SmxTypes.S_OK
    Dim lState As Smx.PlayerStateEnum = GetState()

    Try

      If Not _CanSeek Then
        lResult = 1036
        Return lResult
      End If


      If GetState() = Smx.PlayerStateEnum.Seeking Then
        lResult = 1011
        Return lResult
      End If

      SetState(Smx.PlayerStateEnum.Seeking)

      ' Stop Reader thread putting more buffers on the queue until the end of the Seek Player thread
      _sourceReader.Stop()

      ' Empty Source Reader
      _sourceReader.Flush()

      Dim lLastActivePosition As TimeSpan = Me.Position

      'Reset the renderer
      StopAudioClientWithReset()

      ' Remove Peaks
      ClearPeaks()

      ' A target too near the end is pulled back: with 60 s of audio and a 2 s margin, a seek to
      ' 59 s goes to 58 s. A zero duration skips this.
      If _sourceDuration > TimeSpan.Zero Then
        If seekPosition >= _sourceDuration - Smx.MaxSeekBeforeAudioEnd Then
          seekPosition = _sourceDuration - Smx.MaxSeekBeforeAudioEnd
        End If
      End If

      ' Discard buffer bytes
      _bufferQueue.Clear()
      ' Zeroing the frame counter and peak maxima restarts peak spacing at the new position.
      _CurrentReadFrame = 0
      _CurrentLeftPeak = 0
      _CurrentRightPeak = 0

      ' Align the position
      seekPosition = TimeSpan.FromTicks(SmxMethods.AlignDownLong(seekPosition.Ticks, CLng(_ticksPerOutputSample)))

      ' Clamped after alignment, which catches negative targets passed in by callers.
      If seekPosition < TimeSpan.Zero Then seekPosition = TimeSpan.Zero

      ___BRDebug.Append2(___BRDebug.DebugMode, $"Seeking to {seekPosition}")

      ' Queue, clock and source all receive the same aligned target, so queued timestamps and
      ' reported positions agree.
      _bufferQueue.SetPosition(seekPosition)

      ' Set up audio clock
      _smxClock.SetOffset(0)
      _smxClock.SetStartPosition(CULng(seekPosition.Ticks))

      ' Position the source
      Dim lSourceSeekTimeSpan As TimeSpan
      lSourceSeekTimeSpan = seekPosition
      _startPosition.hVal = lSourceSeekTimeSpan.Ticks
      ' Makes the next enqueued sample re-anchor the clock start to its real timestamp, which may
      ' differ from the requested one.
      _setStartTime = True
      SetSourceReaderPosition(lSourceSeekTimeSpan)
      ' seekPosition is ByRef, so the caller receives the clamped and aligned target.
      seekPosition = lSourceSeekTimeSpan

      ' A user seek resets every loop's counters and exit state so the loops can be entered again;
      ' a seek made for loop handling keeps them.
      If Not fromLoopEvent Then
        ' Reset Loops
        _ActiveLoop = -1
        For i As Integer = 0 To _Loops.Count - 1
          _Loops(i).RepeatsAdditional = 0
          _Loops(i).RepeatsRead = 0
          _Loops(i).RepeatsDone = 0
          _Loops(i).CurrentIteration = 0
          _Loops(i).ExitedType = Smx.LoopExitedType.None
        Next

        If _ActiveLoop <> -1 Then
          ' Is the current seek position in any of the loops?
          _Loops(_ActiveLoop).RepeatsRead = 0
          _Loops(_ActiveLoop).RepeatsDone = 0
          If seekPosition < _Loops(_ActiveLoop).Start OrElse
             seekPosition > _Loops(_ActiveLoop).End Then
            LeaveLoop(_ActiveLoop, Smx.LoopExitedType.ExitedEarly)
          End If
        End If
      End If

      IsEof = False
      _sourceReader.Start()

      ' Only a seek from Playing restarts the device; from Paused, Cued or Cuing it stays stopped
      ' until play.
      If lState = Smx.PlayerStateEnum.Playing Then
        StartAudioClient()
      End If

    Catch ex As Exception
      ___BRDebug.AppendException(DebugMode.Verbose, ex)
    Finally
      SetState(lState)
      ___BRDebug.ExitMethod(DebugMode.Verbose)
    End Try

    Return lResult
  End Function

  ''' <summary>
  ''' Stops, seeks and restarts the reader and clears EOF; errors are only logged, so callers carry
  ''' on as if the reposition happened.
  ''' </summary>
  Private Sub SetSourceReaderPosition(position As TimeSpan)
    ___BRDebug.EnterMethod(DebugMode.Verbose, $"Seeking source to {position}")
    Try
      _sourceReader.Stop()
      _sourceReader.Seek(position)
      _sourceReader.Start()
      IsEof = False
    Catch ex As Exception
      ___BRDebug.AppendException2(ex)
    Finally
      ___BRDebug.ExitMethod(DebugMode.Verbose)
    End Try

  End Sub

  Private Sub ClearPeaks()
    ___BRDebug.EnterMethod(DebugMode.Verbose)
    SyncLock _PeaksLockObject
      _Peaks?.Clear()
    End SyncLock
    ___BRDebug.ExitMethod(DebugMode.Verbose)
  End Sub

  ''' <summary>
  ''' Drops peaks more than 5 s behind the play position, except those tagged with the active loop's
  ''' index, which stay while that loop repeats; nothing is removed in the first 5 s.
  ''' </summary>
  Private Sub RemovePeaks()
    Dim lTooOld As TimeSpan = PositionNoRateAdjust - TimeSpan.FromSeconds(5)
    If lTooOld <= TimeSpan.Zero Then Return

    SyncLock _PeaksLockObject

      ' Remove from the start of the peaks list when peaks no longer required...
      For i As Integer = _Peaks.Count - 1 To 0 Step -1
        With _Peaks(i)
          If .LoopIndex = -1 OrElse
             .LoopIndex <> _ActiveLoop Then

            If .Timestamp < lTooOld Then
              _Peaks.RemoveAt(i)
            End If
          End If
        End With
      Next
    End SyncLock
  End Sub

  ''' <summary>
  ''' Writes the given duration of silence by starting the client, getting a device buffer of that
  ''' many frames and releasing it flagged silent, then stops and resets; all errors are ignored.
  ''' </summary>
  Private Sub RollSilence(duration As TimeSpan)

    If duration <= TimeSpan.Zero Then Return

    Dim lPseudoSampleCount As Integer

    lPseudoSampleCount = CInt(SmxMethods.TicksToFrames(duration.Ticks,
                                                       _outputWaveFormat.Format.nSamplesPerSec,
                                                       _outputWaveFormat.Format.nBlockAlign))

    Dim lResult As IntPtr

    Try
      StartAudioClient()
      If _AudioRenderClient.GetBuffer(CType(lPseudoSampleCount, UInteger), lResult) = SmxTypes.S_OK Then
        _AudioRenderClient.ReleaseBuffer(CType(lPseudoSampleCount, UInteger), Wasapi.AudioClientBufferFlags.AUDCLNT_BUFFERFLAGS_SILENT)
      End If
      StopAudioClientWithReset()
    Catch ex As Exception
    End Try

  End Sub

#End Region

#Region " Close "

  ''' <summary>
  ''' Waits without limit for any running open, then posts a close to the reader thread and waits up
  ''' to four seconds. Returns 1 when the transition is refused or the wait times out, 0 when the
  ''' reader finished; on the posted path the semaphore stays held until ReaderThread releases it.
  ''' </summary>
  Public Function Close() As Integer

    ___BRDebug.EnterMethod2(___BRDebug.DebugMode, $"({_playerNumber})")

    _FileChangeInProgressSemaphore.Wait()

    If Not CanChangeToState(Smx.PlayerStateEnum.Closing) Then

      ___BRDebug.ExitMethod2(___BRDebug.DebugMode, $"not valid State change from {_state} to {Smx.PlayerStateEnum.Closing} ({_playerNumber})")

      _FileChangeInProgressSemaphore.Release()
      Return 1
    End If

    If Me.State = Smx.PlayerStateEnum.Closed Then
      ___BRDebug.ExitMethod2(___BRDebug.DebugMode, $"Already closed ({_playerNumber})")
      _FileChangeInProgressSemaphore.Release()
      Return SmxTypes.S_OK
    End If

    ' Reset before the flag is raised, so the wait sees only this close.
    _closeReadyEvent.Reset()
    _readerThreadCloseRequested = True

    Dim lClosed As Boolean = _closeReadyEvent.Wait(TimeSpan.FromSeconds(4))

    ___BRDebug.ExitMethod2(___BRDebug.DebugMode, $"({_playerNumber})")

    If lClosed Then
      Return 0
    End If

    Return 1
  End Function

  ''' <summary>
  ''' Runs on the reader thread. If not already closing it records the reason, sets Closing, waits
  ''' up to 4 s for the render thread, stops the device, disposes the queue, clears peaks and loops,
  ''' releases source and device, and finally sets Closed.
  ''' </summary>
  Private Function CloseInternal(reason As SmxTypes.AudioEndReachedReasonEnum,
                                 joinPlayerThread As Boolean) As Integer

    ___BRDebug.EnterMethod(DebugMode.Normal, $"Close reason: {reason} ({_playerNumber})")

    Dim lState As Smx.PlayerStateEnum = GetState()
    If lState <> Smx.PlayerStateEnum.Closed AndAlso
       lState <> Smx.PlayerStateEnum.Closing Then

      _endReachedReason = New Nullable(Of SmxTypes.AudioEndReachedReasonEnum)(reason)
      ' Closing is set before joining because PlayerThread leaves its loop only on Closing or
      ' Closed, and a FromCloseMethod reason makes it raise AudioEndReached on the way out.
      SetState(Smx.PlayerStateEnum.Closing)

      'Stop the renderer
      _playedDuration = Me.Position
      ___BRDebug.Append2(___BRDebug.DebugMode, $"Played : {_playedDuration.ToString}")

      ' The join has a limit, so a stuck render loop holds up the close by at most 4 s.
      If joinPlayerThread AndAlso _PlayerThread IsNot Nothing Then
        ___BRDebug.Append2(___BRDebug.DebugMode, "Joining render thread")
        _PlayerThread.Join(TimeSpan.FromSeconds(4))
        _PlayerThread = Nothing
        ___BRDebug.Append2(___BRDebug.DebugMode, "Render thread joined")
      End If

      ' Make sure audio client is stopped
      StopInternal()

      ' Flush queues
      If _bufferQueue IsNot Nothing Then
        _bufferQueue?.Clear()
        _bufferQueue?.Dispose()
        _bufferQueue = Nothing
      End If

      ClearPeaks()
      ClearLoops()

      CloseAudioSource()
      CloseRenderDevice()

      SetState(Smx.PlayerStateEnum.Closed)
    End If

    ___BRDebug.ExitMethod2(___BRDebug.DebugMode, $"({_playerNumber})")

    Return SmxTypes.S_OK
  End Function

  ''' <summary>
  ''' Writes a warning, event id 350, to the Application log with _appName as source, only when
  ''' Smx.EnableEventLogging is on; any failure to write is ignored.
  ''' </summary>
  Private Sub AddEventToEventLog(msg As String)

    If Not Smx.EnableEventLogging Then Return
    If String.IsNullOrWhiteSpace(msg) Then Return

    Try
      Using lEventLog As New EventLog("Application", ".", _appName)
        lEventLog.WriteEntry(msg, EventLogEntryType.Warning, 350)
      End Using

    Catch ex As Exception
    End Try

  End Sub

  ''' <summary>
  ''' Disposes the source reader, releases the Media Foundation objects and returns every per-source
  ''' field to its closed value, including _openParams, which becomes Nothing; it runs both after a
  ''' failed open and in CloseInternal.
  ''' </summary>
  Private Sub CloseAudioSource()
    ___BRDebug.EnterMethod2(___BRDebug.DebugMode, $"({_playerNumber})")
    _sourceReader?.Dispose()
    _sourceReader = Nothing

    ' The media source is shut down explicitly only for line-in.
    If _openParams IsNot Nothing AndAlso _openParams.SourceType = SmxTypes.AudioSourceTypeEnum.LineIn Then
      Try
        _MediaSource?.Shutdown()
      Catch ex As Exception

      End Try
    End If
    ___BRDebug.Append2(___BRDebug.DebugMode, $"Releasing media source and resolver ({_playerNumber})")
    SmxMethods.FinalReleaseComObject(_MediaSource, "_MediaSource")
    SmxMethods.FinalReleaseComObject(_MetadataProvider, "_MetadataProvider")
    SmxMethods.FinalReleaseComObject(_PresentationDescriptor, "_PresentationDescriptor")

    ' Reset class members
    _startPosition.hVal = 0
    _baseTimePlayed = TimeSpan.Zero
    _lastPlayStartTimeUtc = Nothing

    ' The source duration is reset directly, because the Duration setter reads
    ' _openParams.Rate.
    _sourceDuration = TimeSpan.Zero
    _renderDuration = TimeSpan.Zero
    _MaxDuration = TimeSpan.Zero
    _CanSeek = False
    _CanPause = False
    _UseSmx = False
    Me.IsEof = True
    _Metadata?.Clear()

    _setStartTime = True
    _smxClock?.SetOffset(0)
    _lastBufferRenderTimeUtc = Date.MinValue
    _lastBufferDuration = TimeSpan.Zero
    _ticksPerOutputSample = 0.0
    _IsUsingOpusReader = False
    _bufferQueue?.Clear()
    _bufferQueue = Nothing
    _Peaks?.Clear()
    _Loops?.Clear()
    _openParams = Nothing

    _sourceWaveFormat.cbSize = 0
    _sourceWaveFormat.nAvgBytesPerSec = 0
    _sourceWaveFormat.nBlockAlign = 0
    _sourceWaveFormat.nChannels = 0
    _sourceWaveFormat.nSamplesPerSec = 0
    _sourceWaveFormat.wBitsPerSample = 0
    _sourceWaveFormat.wFormatTag = 0

    _ticksPerOutputSample = 0.0
    Marshal.CleanupUnusedObjectsInCurrentContext()

    ___BRDebug.ExitMethod2(___BRDebug.DebugMode, $"({_playerNumber})")

  End Sub

  ''' <summary>
  ''' Does nothing when Closed or Opened. Otherwise banks the time played, stops and resets the
  ''' device, closes the source reader, sets EOF and raises Stopped with _playedDuration.
  ''' </summary>
  Private Sub StopInternal()

    ___BRDebug.EnterMethod2(___BRDebug.DebugMode, $"({_playerNumber})")

    Select Case GetState()
      Case Smx.PlayerStateEnum.Closed
        ___BRDebug.ExitMethod("Already closed")
        Return

      Case Smx.PlayerStateEnum.Opened
        ___BRDebug.ExitMethod("Already stopped")
        Return

    End Select

    If _lastPlayStartTimeUtc.HasValue Then
      _baseTimePlayed += (Date.UtcNow - _lastPlayStartTimeUtc).Value
    End If
    _lastPlayStartTimeUtc = Nothing

    StopAudioClientWithReset()

    ' setStartTime doesn't get done by closeInternal, so we can reset it here
    _setStartTime = True

    _sourceReader?.Close()

    Me.IsEof = True

    ' Send stopped event
    RaiseStoppedEvent(_playedDuration)

    ___BRDebug.ExitMethod2(___BRDebug.DebugMode, $"({_playerNumber})")

  End Sub

#End Region

#Region " Audio Objects "

  Private _outputDevice As SmxDeviceInfo
  ''' <summary>
  ''' Guards state writes and the state-dependent sections of CanChangeToState, SetVolume and
  ''' GetPosition; GetState reads _state without it.
  ''' </summary>
  Private _stateLock As New Object

  Private _openParams As SmxOpenSourceParams

  ' Smooth Stream Objects
  Private _smxClock As SmxClock

  ' Audio Objects
  Private _AudioClient As Wasapi.IAudioClient
  Private _AudioRenderClient As Wasapi.IAudioRenderClient
  Private _AudioClock As Wasapi.IAudioClock
  Private _AudioSessionControl As Wasapi.IAudioSessionControl

  Private _MetadataProvider As MediaFoundation.IMFMetadataProvider
  Private _PresentationDescriptor As MediaFoundation.IMFPresentationDescriptor
  Private _MediaSource As MediaFoundation.IMFMediaSource

  Private _AudioStreamVolume As Wasapi.IAudioStreamVolume

  Private _mmNotificationRegistered As Boolean

  ''' <summary>
  ''' Created and used on the reader thread, also read by the render thread and by properties;
  ''' Nothing before open and after close.
  ''' </summary>
  Private _sourceReader As ISmxSourceReader
  ''' <summary>
  ''' Hand-off between reader and render threads: EnqueueSample adds, RenderNextBuffer consumes,
  ''' seeks and closes clear it.
  ''' </summary>
  Private _bufferQueue As SmxBufferQueue
  Private _IsUsingOpusReader As Boolean

  Private _sourceWaveFormat As SmxTypes.WAVEFORMATEX
  Private _outputWaveFormat As SmxTypes.WAVEFORMATEXTENSIBLE
  ''' <summary>
  ''' Integers per output frame, nBlockAlign / 4.
  ''' </summary>
  Private _outputIntsPerFrame As Integer

  ' _clientPadding, _dataFramesAvailable 
  ' are populated with the number of audio frames left in the render queue and left
  ' in the latest buffer.
  Private _clientPadding As UInteger
  Private _dataFramesAvailable As UInteger
  Private _renderDeviceWaveFormat As SmxTypes.WAVEFORMATEX
  Private _pClientData As IntPtr
  ''' <summary>
  ''' One output sample in reference-time ticks; zero while closed.
  ''' </summary>
  Private _ticksPerOutputSample As Double
  Private _lastBufferDuration As TimeSpan
  Private _BufferDuration As TimeSpan
  ''' <summary>
  ''' Time of the last write to the device, for the starvation check.
  ''' </summary>
  Private _lastBufferRenderTimeUtc As DateTime

  ''' <summary>
  ''' The PlayGain applied in PostProcessBuffer; 0, the default, and 1 both leave samples unchanged.
  ''' </summary>
  Private _VolumeScale As Single

  ''' <summary>
  ''' Set while playing and Nothing otherwise; TimePlaying adds the open run to _baseTimePlayed.
  ''' </summary>
  Private _lastPlayStartTimeUtc As Date?
  Private _startPosition As COM.PropVariant
  ''' <summary>
  ''' When True, the next enqueued sample's timestamp becomes the clock's start position.
  ''' </summary>
  Private _setStartTime As Boolean

  Private _playedDuration As TimeSpan
  ''' <summary>
  ''' _sourceDuration is the length at rate 1; _renderDuration is that length divided by the rate.
  ''' </summary>
  Private _sourceDuration As TimeSpan
  Private _renderDuration As TimeSpan

  Private _baseTimePlayed As TimeSpan

  ''' <summary>
  ''' True when audio is routed into one stereo pair of a wider device frame.
  ''' </summary>
  Private _UseSmx As Boolean

#End Region

#Region " Peaks "

  ' Peak capture
  Private _CurrentReadFrame As UInt64
  ''' <summary>
  ''' Running maxima since the last emitted peak; they carry across buffer boundaries and are zeroed
  ''' after each peak and by a seek.
  ''' </summary>
  Private _CurrentLeftPeak As Int16
  Private _CurrentRightPeak As Int16

#End Region

#Region " Loops "

  ''' <summary>
  ''' Index into _Loops of the loop now playing, or -1; _dumpingLoop suspends the render thread's
  ''' state handling while ExitLoop runs.
  ''' </summary>
  Private _ActiveLoop As Integer = -1
  Private _dumpingLoop As Boolean
  Private _IsEOF As Boolean

#End Region

#Region " Session Change Events "

  ''' <summary>
  ''' Why audio ended; written by the read path, device callbacks and CloseInternal, and read by
  ''' PlayerThread to choose its end condition.
  ''' </summary>
  Private _endReachedReason As Nullable(Of SmxTypes.AudioEndReachedReasonEnum)

#End Region

#Region " Properties / Methods "

  Private _state As Smx.PlayerStateEnum
  Private _renderDeviceOpen As Boolean

  Private ReadOnly _PeaksLockObject As New Object
  Private _Peaks As List(Of SmxTypes.SmxPeakValue)
  Private _Loops As List(Of SmxTypes.SmxLoop)
  Private _Metadata As List(Of Tuple(Of String, String))

  Private Function GetState() As Smx.PlayerStateEnum
    Return _state
  End Function

  Private Sub SetState(newState As Smx.PlayerStateEnum)
    SyncLock _stateLock
      _state = newState
    End SyncLock
  End Sub

#End Region

#Region " IAudioSessionEvents "

  Private Sub OnDisplayNameChanged(<[In]> <MarshalAs(UnmanagedType.LPWStr)> displayName As String,
                                   <[In]> <MarshalAs(UnmanagedType.Struct)> ByRef eventContext As Guid) Implements Wasapi.IAudioSessionEvents.OnDisplayNameChanged
    ' Do nothing.
  End Sub

  Private Sub OnIconPathChanged(<[In]> <MarshalAs(UnmanagedType.LPWStr)> iconPath As String,
                                <[In]> <MarshalAs(UnmanagedType.Struct)> ByRef eventContext As Guid) Implements Wasapi.IAudioSessionEvents.OnIconPathChanged
    ' Do nothing.
  End Sub

  Private Sub OnSimpleVolumeChanged(<[In]> volume As Single,
                                    <[In]> <MarshalAs(UnmanagedType.Bool)> isMuted As Boolean,
                                    <[In]> <MarshalAs(UnmanagedType.Struct)> ByRef eventContext As Guid) Implements Wasapi.IAudioSessionEvents.OnSimpleVolumeChanged
    ' Do nothing.
  End Sub

  Private Sub OnChannelVolumeChanged(<[In]> channelCount As UInteger,
                                     <[In]> newVolumes As IntPtr,
                                     <[In]> <MarshalAs(UnmanagedType.U4)> channelIndex As UInteger,
                                     <[In]> <MarshalAs(UnmanagedType.Struct)> ByRef eventContext As Guid) Implements Wasapi.IAudioSessionEvents.OnChannelVolumeChanged
    ' Do nothing.
  End Sub

  Private Sub OnGroupingParamChanged(<[In]> <MarshalAs(UnmanagedType.Struct)> ByRef groupingId As Guid,
                                     <[In]> <MarshalAs(UnmanagedType.Struct)> ByRef eventContext As Guid) Implements Wasapi.IAudioSessionEvents.OnGroupingParamChanged
    ' Do nothing.
  End Sub

  ''' <summary>
  ''' Session state changes are accepted and ignored; only disconnection affects playback.
  ''' </summary>
  Private Sub OnStateChanged(state As Wasapi.AudioSessionState) Implements Wasapi.IAudioSessionEvents.OnStateChanged

    Select Case state

      Case Wasapi.AudioSessionState.AudioSessionStateInactive

      ' We may be able to Play when state returns to Active, 
      ' we don't pause to wait for Active though

      Case Wasapi.AudioSessionState.AudioSessionStateActive

      ' An audio device is being started

      Case Wasapi.AudioSessionState.AudioSessionStateExpired

    End Select

  End Sub

  ''' <summary>
  ''' Maps the disconnect reason to an end reason and sets EOF. PlayerThread ends at once on
  ''' SessionDeviceRemoval; for the other reasons it ends through the EOF drain once the queue is
  ''' empty. An unlisted reason keeps the previous end reason.
  ''' </summary>
  Private Sub OnSessionDisconnected(disconnectReason As Wasapi.AudioSessionDisconnectReason) Implements Wasapi.IAudioSessionEvents.OnSessionDisconnected
    Select Case disconnectReason

      Case Wasapi.AudioSessionDisconnectReason.DeviceRemoval
        _endReachedReason = SmxTypes.AudioEndReachedReasonEnum.SessionDeviceRemoval

      Case Wasapi.AudioSessionDisconnectReason.ExclusiveModeOverride
        _endReachedReason = SmxTypes.AudioEndReachedReasonEnum.SessionExclusiveModeOverride

      Case Wasapi.AudioSessionDisconnectReason.FormatChanged
        _endReachedReason = SmxTypes.AudioEndReachedReasonEnum.SessionFormatChanged

      Case Wasapi.AudioSessionDisconnectReason.ServerShutdown
        _endReachedReason = SmxTypes.AudioEndReachedReasonEnum.SessionServerShutdown

      Case Wasapi.AudioSessionDisconnectReason.SessionDisconnected
        _endReachedReason = SmxTypes.AudioEndReachedReasonEnum.SessionSessionDisconnected

      Case Wasapi.AudioSessionDisconnectReason.SessionLogoff
        _endReachedReason = SmxTypes.AudioEndReachedReasonEnum.SessionSessionLogoff

    End Select
    EndReachedDescription = _endReachedReason.ToString
    IsEof = True
  End Sub

#End Region

#Region " IMMNotificationClient "

  ''' <summary>
  ''' Device ids are compared case-insensitively. A render device that becomes disabled, absent or
  ''' unplugged ends playback with RenderDeviceError on the next render pass; the capture device of
  ''' a line-in source sets CaptureDeviceError and EOF, so playback drains and ends.
  ''' </summary>
  Private Sub OnDeviceStateChanged(<MarshalAs(UnmanagedType.LPWStr)> deviceId As String,
                                   newState As Wasapi.DeviceState) Implements MediaFoundation.IMMNotificationClient.OnDeviceStateChanged
    If String.Compare(deviceId, _outputDevice.Id, True) = 0 Then
      Select Case newState
        Case Wasapi.DeviceState.DEVICE_STATE_DISABLED,
             Wasapi.DeviceState.DEVICE_STATE_NOTPRESENT,
             Wasapi.DeviceState.DEVICE_STATE_UNPLUGGED

          IsEof = True : _endReachedReason = SmxTypes.AudioEndReachedReasonEnum.RenderDeviceError
          ___BRDebug.Append2(___BRDebug.DebugMode, $"ERROR: The audio rendering device's state changed to {newState.ToString}")

      End Select
    ElseIf _openParams.SourceType = SmxTypes.AudioSourceTypeEnum.LineIn AndAlso
           String.Compare(deviceId, _openParams.AudioSource, True) = 0 Then
      Select Case newState
        Case Wasapi.DeviceState.DEVICE_STATE_DISABLED,
             Wasapi.DeviceState.DEVICE_STATE_NOTPRESENT,
             Wasapi.DeviceState.DEVICE_STATE_UNPLUGGED
          IsEof = True : _endReachedReason = SmxTypes.AudioEndReachedReasonEnum.CaptureDeviceError
          ___BRDebug.Append2(___BRDebug.DebugMode, $"ERROR: The audio capturing device's state changed to {newState.ToString}")
      End Select
    End If
  End Sub

  Private Sub OnDeviceAdded(<MarshalAs(UnmanagedType.LPWStr)> pwstrDeviceId As String) Implements MediaFoundation.IMMNotificationClient.OnDeviceAdded
    ' Do nothing.
  End Sub

  ''' <summary>
  ''' Only removal of the render device matters; DeviceRemoved makes PlayerThread end at its next
  ''' pass.
  ''' </summary>
  Private Sub OnDeviceRemoved(<MarshalAs(UnmanagedType.LPWStr)> deviceId As String) Implements MediaFoundation.IMMNotificationClient.OnDeviceRemoved

    If String.Compare(deviceId, _outputDevice.Id, True) = 0 Then
      IsEof = True
      _endReachedReason = SmxTypes.AudioEndReachedReasonEnum.DeviceRemoved
      ___BRDebug.Append2(___BRDebug.DebugMode, "ERROR: The audio rendering device was removed")
    End If

  End Sub

  Private Sub OnDefaultDeviceChanged(<[In]> flow As MediaFoundation.DataFlow,
                                     <[In]> role As MediaFoundation.Role,
                                     <MarshalAs(UnmanagedType.LPWStr)> defaultDeviceId As String) Implements MediaFoundation.IMMNotificationClient.OnDefaultDeviceChanged
    ' Do nothing.
  End Sub

  ''' <summary>
  ''' Reacts only to the audio engine's device format key, and then only logs.
  ''' </summary>
  Private Sub OnPropertyValueChanged(<MarshalAs(UnmanagedType.LPWStr)> pwstrDeviceId As String,
                                     key As COM.PropertyKey) Implements MediaFoundation.IMMNotificationClient.OnPropertyValueChanged
    ' OS Format Changes

    If key.propertyId = 0 AndAlso key.formatId.Equals(COM.PropertyKeys.PKEY_AudioEngine_DeviceFormat) Then

      If String.Compare(pwstrDeviceId, _outputDevice.Id, True) = 0 Then
        ___BRDebug.Append2(DebugMode.Normal, $"Render Device '{_openParams.OutputDevice.Name}' audio format was changed")
        Return
      End If

      If _openParams.SourceType = SmxTypes.AudioSourceTypeEnum.LineIn AndAlso
         String.Compare(pwstrDeviceId, _openParams.AudioSource, True) = 0 Then
        Dim lCaptureDevice As SmxDeviceInfo = Nothing
        If SmxDeviceEnumerator.CaptureDevices IsNot Nothing Then
          lCaptureDevice = SmxDeviceEnumerator.CaptureDevices.Where(Function(d) d.Id = pwstrDeviceId).FirstOrDefault
        End If
        ___BRDebug.Append2(DebugMode.Normal, $"Capture Device '{lCaptureDevice?.Name}' audio format was changed")
      End If

    End If
  End Sub

#End Region

#Region " IAudioMeterInformation / Peaks "

  ''' <summary>
  ''' Levels in 0..1 from stored peaks: the earliest peak within 20 ms of the current position,
  ''' divided by 32767, so a peak of 16384 gives about 0.5. Both stay 0 when not playing or when no
  ''' peak is near.
  ''' </summary>
  Public Sub GetSourceLevels(ByRef leftLevel As Single, ByRef rightLevel As Single)

    leftLevel = 0
    rightLevel = 0

    If GetState() <> Smx.PlayerStateEnum.Playing Then Return

    Dim lCurrentPosition As TimeSpan = PositionNoRateAdjust

    Dim lPeak As SmxTypes.SmxPeakValue

    SyncLock _PeaksLockObject
      lPeak = _Peaks.OrderBy(Function(pk) pk.Timestamp).Where(Function(pk) SmxMethods.IsTimeNear(pk.Timestamp, lCurrentPosition, _PeakNearness)).FirstOrDefault
    End SyncLock

    ' FirstOrDefault yields a value with a zero timestamp when nothing matched, which keeps both
    ' levels at 0.
    If lPeak.Timestamp.Ticks > 0 Then
      leftLevel = CSng(lPeak.PeakLeft / 32767)
      rightLevel = CSng(lPeak.PeakRight / 32767)
    End If

  End Sub

  ''' <summary>
  ''' Peaks are appended under the lock, then peaks too far behind the position are pruned.
  ''' </summary>
  Private Sub AddPeaks(peaks As List(Of SmxTypes.SmxPeakValue))

    SyncLock _PeaksLockObject
      _Peaks.AddRange(peaks)
    End SyncLock

    RemovePeaks()

  End Sub

#End Region

#Region " Metadata "

  ''' <summary>
  ''' Reads all metadata properties of the first stream on a new STA thread and assigns them to
  ''' Metadata as name and value pairs. The returned task completes or faults with the read, and
  ''' Metadata is assigned in both cases with whatever was collected, possibly an empty list; with
  ''' no provider it completes at once.
  ''' </summary>
  Public Function AcquireMetadataAsync() As Task

    If _MetadataProvider Is Nothing Then Return Task.CompletedTask

    ___BRDebug.EnterMethod(DebugMode.Verbose)

    Dim ltcs As New TaskCompletionSource(Of Task)
    Dim lThread As New Thread(Sub()
                                Dim lMetaData As MediaFoundation.IMFMetadata = Nothing
                                Dim lPropVariant As New COM.PropVariant
                                Dim lString As String
                                Dim lValue As New COM.PropVariant
                                Dim lDataList As New List(Of Tuple(Of String, String))
                                Dim lNameOfsetsAddressList As IntPtr
                                Try
                                  Dim lSelected As Boolean
                                  Dim lStreamDescriptor As MediaFoundation.IMFStreamDescriptor = Nothing
                                  Dim lStreamIdentifier As UInt32
                                  _PresentationDescriptor.GetStreamDescriptorByIndex(0, lSelected, lStreamDescriptor)
                                  lStreamDescriptor.GetStreamIdentifier(lStreamIdentifier)
                                  _MetadataProvider.GetMFMetadata(_PresentationDescriptor, lStreamIdentifier, 0, lMetaData)
                                  lMetaData.GetAllPropertyNames(lPropVariant)
                                  lNameOfsetsAddressList = lPropVariant.blobVal.Data
                                  For i As Integer = 0 To lPropVariant.blobVal.Length - 1
                                    ' Each entry of the blob is a pointer to a property name; the
                                    ' cursor moves on by one pointer size per entry.
                                    lString = Marshal.PtrToStringAuto(Marshal.ReadIntPtr(lNameOfsetsAddressList))
                                    lMetaData.GetProperty(lString, lValue)
                                    ' Each value is read as a string from the PROPVARIANT pointer
                                    ' and the variant is cleared after every property.
                                    Dim lItem2 As String = Marshal.PtrToStringAuto(lValue.pointerValue)
                                    lDataList.Add(New Tuple(Of String, String)(lString, lItem2))
                                    lNameOfsetsAddressList = IntPtr.Add(lNameOfsetsAddressList, Marshal.SizeOf(GetType(IntPtr)))
                                    COM.NativeMethods.PropVariantClear(lValue)
                                  Next
                                  ltcs.SetResult(Nothing)
                                Catch ex As Exception
                                  ___BRDebug.AppendException(DebugMode.Verbose, ex)
                                  ltcs.SetException(ex)
                                Finally
                                  COM.NativeMethods.PropVariantClear(lPropVariant)
                                  SmxMethods.FinalReleaseComObject(lMetaData, "pMetadata")
                                  ___BRDebug.ExitMethod(DebugMode.Verbose)
                                End Try
                                Metadata = lDataList
                              End Sub)

    lThread.SetApartmentState(ApartmentState.STA)
    lThread.Start()
    ___BRDebug.ExitMethod2(___BRDebug.DebugMode, $"({_playerNumber})")

    Return ltcs.Task

  End Function

  ''' <summary>
  ''' The setter compares old and new lists flattened to name:value lines and raises MetadataChanged
  ''' only when the text differs; replacing Nothing with an empty list also counts as a change.
  ''' </summary>
  Public Property Metadata As List(Of Tuple(Of String, String))
    Get
      Return _Metadata
    End Get
    Friend Set(value As List(Of Tuple(Of String, String)))
      Dim lOldMetadata As String = Nothing
      If _Metadata IsNot Nothing Then
        lOldMetadata = Join(_Metadata.Select(Function(sp) sp.Item1 & ":" & sp.Item2)?.ToArray, Environment.NewLine)
      End If

      Dim lNewMetadata As String = Nothing
      If value IsNot Nothing Then
        lNewMetadata = Join(value.Select(Function(sp) sp.Item1 & ":" & sp.Item2)?.ToArray, Environment.NewLine)
      End If

      _Metadata = value

      If Not Equals(lOldMetadata, lNewMetadata) Then
        RaiseMetadataChangedEvent()
      End If
    End Set
  End Property

#End Region

#Region " Properties "

  Public ReadOnly Property Clock As SmxClock
    Get
      Return _smxClock
    End Get
  End Property

  ''' <summary>
  ''' Returns MaxDuration when set, otherwise the source length. The Friend setter also sets
  ''' RenderDuration to length divided by rate, so 60 s at rate 1.25 gives 48 s; it reads
  ''' _openParams.Rate and so needs an open source.
  ''' </summary>
  Public Property Duration As TimeSpan
    Get
      If MaxDuration > TimeSpan.Zero Then
        Return MaxDuration
      Else
        Return _sourceDuration
      End If
    End Get
    Friend Set(value As TimeSpan)
      _sourceDuration = value
      RenderDuration = TimeSpan.FromTicks(CLng(_sourceDuration.Ticks * (1.0F / _openParams.Rate)))
    End Set
  End Property

  Public Property RenderDuration As TimeSpan
    Get
      If MaxDuration > TimeSpan.Zero Then
        Return MaxDuration
      Else
        Return _renderDuration
      End If
    End Get
    Private Set(value As TimeSpan)
      _renderDuration = value
    End Set
  End Property

  Public ReadOnly Property SourceFrequency As UInteger
    Get
      Return _sourceWaveFormat.nSamplesPerSec
    End Get
  End Property

  Public ReadOnly Property OutputFrequency As UInteger
    Get
      Return _outputWaveFormat.Format.nSamplesPerSec
    End Get
  End Property

  ''' <summary>
  ''' Rate-adjusted clock position; zero unless the device is open and the state is neither Opening,
  ''' Closing nor Closed.
  ''' </summary>
  Public ReadOnly Property Position As TimeSpan
    Get
      Return GetPosition(True)
    End Get
  End Property

  Private ReadOnly Property PositionNoRateAdjust As TimeSpan
    Get
      Return GetPosition(False)
    End Get
  End Property

  ''' <summary>
  ''' Wall-clock time spent playing: the banked total plus the current run while playing; seeks and
  ''' loops do not change it.
  ''' </summary>
  Public ReadOnly Property TimePlaying As TimeSpan
    Get
      Dim totalTime As TimeSpan

      totalTime = _baseTimePlayed
      If _lastPlayStartTimeUtc.HasValue Then
        totalTime += (Date.UtcNow - _lastPlayStartTimeUtc).Value
      End If

      Return totalTime
    End Get
  End Property

  ''' <summary>
  ''' Holds _stateLock while checking the device, clock and state, so the reading is taken
  ''' consistently with them; any exception gives zero.
  ''' </summary>
  Private Function GetPosition(rateAdjust As Boolean) As TimeSpan

    Try

      SyncLock _stateLock   'Guarantee close thread.
        If Not _renderDeviceOpen Then
          Return TimeSpan.Zero
        End If

        If _AudioClock Is Nothing Then
          Return TimeSpan.Zero
        End If

        Select Case GetState()
          Case Smx.PlayerStateEnum.Closed, Smx.PlayerStateEnum.Closing, Smx.PlayerStateEnum.Opening
            Return TimeSpan.Zero
        End Select

        If _smxClock Is Nothing Then
          Return TimeSpan.Zero
        End If

        Return _smxClock.GetOffsettedPosition(rateAdjust)
      End SyncLock
    Catch
    End Try

    Return TimeSpan.Zero

  End Function

  ''' <summary>
  ''' Last level the stream volume accepted; it lags _RequestedVolume when no volume interface was
  ''' available.
  ''' </summary>
  Private _LastSetVolume As Single = 1.0F

  Public ReadOnly Property LastSetVolume As Single
    Get
      Return _LastSetVolume
    End Get
  End Property

  Private _RequestedVolume As Single = 1.0F

  Public ReadOnly Property State As Smx.PlayerStateEnum
    Get
      Return GetState()
    End Get
  End Property

  Public ReadOnly Property SourceReaderState As ISmxSourceReader.ConnectionStateEnum
    Get
      Dim lState As Nullable(Of ISmxSourceReader.ConnectionStateEnum)
      lState = _sourceReader?.ConnectionState
      Return If(lState Is Nothing, ISmxSourceReader.ConnectionStateEnum.Closed, lState.Value)
    End Get
  End Property

  Public ReadOnly Property CanSeek As Boolean
    Get
      Return _CanSeek
    End Get
  End Property

  Public ReadOnly Property CanPause As Boolean
    Get
      Return _CanPause
    End Get
  End Property

  Public Property MaxDuration As TimeSpan
    Get
      Return _MaxDuration
    End Get
    Set(value As TimeSpan)
      _MaxDuration = value
    End Set
  End Property

  ''' <summary>
  ''' Negative gains are clamped to 0, which PostProcessBuffer treats as unity; values above 1
  ''' amplify, with each sample clamped to the 16-bit range.
  ''' </summary>
  Public Property PlayGain As Single
    Get
      Return _VolumeScale
    End Get
    Set(value As Single)
      _VolumeScale = Math.Max(0F, value)
    End Set
  End Property

  Public ReadOnly Property Source As String
    Get
      Return _openParams.AudioSource
    End Get
  End Property

  Public ReadOnly Property SourceType As SmxTypes.AudioSourceTypeEnum
    Get
      Return _openParams.SourceType
    End Get
  End Property

  ''' <summary>
  ''' Nothing unless the current reader implements ISmxSourceStatistics.
  ''' </summary>
  Public Function GetStatistics() As MediaFoundation.NetworkSourceStatistics
    Dim lStatistics As ISmxSourceStatistics = TryCast(_sourceReader, ISmxSourceStatistics)
    If lStatistics IsNot Nothing Then
      Return lStatistics.GetStatistics()
    Else
      Return Nothing
    End If
  End Function

  Public ReadOnly Property Rate As Single
    Get
      Return _openParams.Rate
    End Get
  End Property

#End Region

#Region " Loop Methods "

  ''' <summary>
  ''' Adds a loop to a file source that is Opened or Cued and not time-stretched, after checking the
  ''' loop count, duration and repeat limits. A loop ending too near the audio end is shifted
  ''' earlier and the new start is returned in loopStart: with 60 s of audio, a 1 s margin and a 5 s
  ''' loop at 58 s, the start becomes 54 s.
  ''' </summary>
  Public Sub AddLoop(ByRef loopStart As TimeSpan,
                     loopDuration As TimeSpan,
                     repeats As UInteger,
                     ByRef reference As Integer)

    ___BRDebug.EnterMethod2(___BRDebug.DebugMode, $"({_playerNumber})")

    Try
      Dim lState As Smx.PlayerStateEnum

      Try
        lState = GetState()

        Select Case lState
          Case Smx.PlayerStateEnum.Opened, Smx.PlayerStateEnum.Cued
            Select Case _openParams.SourceType
              ' Only files pass; the empty case lets them through to the checks below.
              Case SmxTypes.AudioSourceTypeEnum.AudioFile

              Case Else
                ' Not defined, must be streaming
                Throw New InvalidOperationException("Loops cannot be added to this audio source type.")

            End Select

            If _Loops.Count = Smx.MaxLoops Then
              Throw New InvalidOperationException($"There are already {Smx.MaxLoops} loops in this audio.")
            End If

            If loopDuration < Smx.MinLoopDuration Then
              Throw New InvalidOperationException($"The loop is shorter than the minimum duration of {Smx.MinLoopDuration}.")
            End If

            If loopDuration > Smx.MaxLoopDuration Then
              Throw New InvalidOperationException($"The loop is longer than the maximum duration of {Smx.MaxLoopDuration}.")
            End If

            If repeats < 1 Then
              Throw New InvalidOperationException("The loop must have at least one iteration.")
            End If

            If repeats > Smx.MaxLoopRepeats Then
              Throw New InvalidOperationException($"The loop cannot have more than {Smx.MaxLoopRepeats} iterations.")
            End If

            If _openParams.Rate <> 1 Then
              Throw New InvalidOperationException("Cannot add loops if time stretching.")
            End If


            ' Adjust the start point to fit within timespan if to close the end
            If loopStart + loopDuration > _sourceDuration - Smx.MinLoopEndBeforeAudioEnd Then
              loopStart = _sourceDuration - Smx.MinLoopEndBeforeAudioEnd - loopDuration
            End If

            Dim lNewLoop As SmxTypes.SmxLoop
            Dim lReference As Integer

            ' The reference is the list count after adding, so the first loop gets 1; ClearLoops
            ' empties the list and numbering starts over.
            lReference = _Loops.Count + 1
            lNewLoop = New SmxTypes.SmxLoop
            lNewLoop.ExitedType = Smx.LoopExitedType.None
            lNewLoop.RepeatsAdditional = 0
            lNewLoop.RepeatsDone = 0
            lNewLoop.RepeatsRead = 0

            lNewLoop.HavePeaks = False

            lNewLoop.Start = loopStart
            lNewLoop.End = loopStart + loopDuration
            lNewLoop.RepeatCount = repeats
            lNewLoop.Reference = lReference
            lNewLoop.IsEnabled = True

            _Loops.Add(lNewLoop)

            ___BRDebug.Append2(___BRDebug.DebugMode, $"Added loop from {loopStart} to {loopDuration} with {repeats} iterations.")

            reference = lReference

          Case Else
            Throw New InvalidOperationException($"Loops cannot be added while the player is in the {_state} state.")

        End Select

      Catch ex As Exception
        ___BRDebug.Append2(DebugMode.Normal, $"Failed to add loop:{ex.Message}")
        Throw

      End Try

    Finally
      ___BRDebug.ExitMethod2(___BRDebug.DebugMode, $"({_playerNumber})")
    End Try

  End Sub

  ''' <summary>
  ''' Sets IsEnabled on the first loop with that reference; an unknown reference changes nothing.
  ''' </summary>
  Public Function EnableLoop(loopReference As Integer,
                             enable As Boolean) As Integer

    For i As Integer = 0 To _Loops.Count - 1
      If _Loops(i).Reference = loopReference Then
        _Loops(i).IsEnabled = enable
        Exit For
      End If
    Next

  End Function

  ''' <summary>
  ''' Called each render pass with the unadjusted position. It enters an enabled, not-exited loop
  ''' once the position falls inside it; when the active loop's end is passed it counts a repeat and
  ''' either adds the loop length to the clock offset for another repeat or leaves the loop.
  ''' </summary>
  Private Sub CheckLoops(currentPosition As TimeSpan)

    If _state = Smx.PlayerStateEnum.Seeking Then Return
    ' Skipped until the first sample after an open or seek has set the clock start, since
    ' positions before that are not anchored.
    If _setStartTime Then Return

    If _dumpingLoop Then Return

    For i As Integer = 0 To _Loops.Count - 1
      With _Loops(i)
        If Not .IsEnabled Then Continue For

        ' With no active loop, a loop marked exited is not entered again until a user seek clears
        ' its exit type.
        If _ActiveLoop = -1 Then
          ' Should we be looking to enter the loop now?
          If .ExitedType = Smx.LoopExitedType.None AndAlso
             currentPosition >= .Start AndAlso
             currentPosition < .End Then

            EnterLoop(i)
          End If

        ElseIf currentPosition >= .End AndAlso
               _ActiveLoop = i Then
          ' This loop is active and it's passed the loop end point

          ' Increment repeats done
          .RepeatsDone += 1

          ' For a 10 s to 14 s loop with RepeatCount 3, the first two passes of 14 s each add 4 s
          ' to the clock offset; on the third RepeatsDone equals 3, the loop is marked PlayedToEnd
          ' and left. RepeatsAdditional set by ExitLoop makes this test fail early.
          If .ExitedType = Smx.LoopExitedType.None AndAlso
             .RepeatsDone + .RepeatsAdditional < .RepeatCount Then
            ' At the end of the loop and there's at least one more repeat
            ' Increment the iteration number
            .CurrentIteration += 1
            ' Set audio clock to jump to start of loop
            _smxClock.Offset += (.End - .Start)
            ' Raise event
            RaiseLoopEndedEvent(.Reference, currentPosition, .RepeatsDone, .ExitedType)
            ' Jump has been performed.
            Exit Sub

          ElseIf .RepeatsDone = .RepeatCount Then
            .ExitedType = Smx.LoopExitedType.PlayedToEnd

          End If

          LeaveLoop(i, .ExitedType)

        End If
      End With
    Next

  End Sub

  Public Sub ClearLoops()

    ___BRDebug.EnterMethod(DebugMode.Verbose)

    _Loops?.Clear()
    _ActiveLoop = -1
    _dumpingLoop = False

    ___BRDebug.ExitMethod(DebugMode.Verbose)

  End Sub

  ''' <summary>
  ''' Leaves the active loop either now, by seeking just past its end, or at the end of the current
  ''' iteration, by cancelling further repeats. Returns 1035 when no loop is active, 1040 when the
  ''' end is too close to drop queued repeats, otherwise 0; _dumpingLoop is held for the whole call.
  ''' </summary>
  Public Function ExitLoop(exitType As Smx.ExitLoopEnum) As Integer

    If _ActiveLoop = -1 Then
      Return 1035
    End If

    _dumpingLoop = True

    Dim lResult As Integer
    Dim lCurrentPosition As TimeSpan
    lCurrentPosition = Position

    For i As Integer = 0 To _Loops.Count - 1
      With _Loops(i)
        If Not .IsEnabled Then Continue For
        If lCurrentPosition < .Start Then Continue For
        If lCurrentPosition > .End Then Continue For

        If exitType = Smx.ExitLoopEnum.ExitNow Then

          .ExitedType = Smx.LoopExitedType.ExitedEarly
          SyncLock _ReadLock
            ' A user seek 1 ms past the end, which also resets every loop's counters.
            SeekInternal(.End + TimeSpan.FromMilliseconds(1), False)
          End SyncLock

        ElseIf exitType = Smx.ExitLoopEnum.ExitAtNextEnd Then
          ' Already in the last iteration, so the loop is left to end normally.
          If (.CurrentIteration = .RepeatCount) OrElse
             (.RepeatsRead = .RepeatCount) Then
            'The loop has reached the end of the last iteration so let it continue.
            'It will leave normally
            Exit For
          ElseIf (.RepeatsRead = 0) Then
            'We're in the middle of playing the first iteration so dump the 2nd & subsequent iterations off the audio queue
            .ExitedType = Smx.LoopExitedType.ExitedEarly
            ' Still in the first read: ExitedEarly stops EnqueueSample from seeking back and
            ' RepeatsAdditional makes CheckLoops leave at the next end.
            .RepeatsAdditional = .RepeatCount
            Exit For
          Else
            ' Needs at least one device buffer length before the end; at 13.95 s in a loop ending
            ' at 14 s with a 100 ms buffer, the call gives up with 1040.
            If lCurrentPosition + Smx.AudioClientBufferSize >= .End Then
              ' Too close to the loop end to dump the loop
              lResult = 1040
              Exit For
            End If
            .ExitedType = Smx.LoopExitedType.ExitedEarly
            ' Repeats already read ahead are removed from the queue, starting after the iteration
            ' now playing.
            DumpLoop(i, CUInt(.RepeatsDone + 1))
            .RepeatsAdditional = .RepeatCount
            .RepeatsRead = .RepeatCount
          End If
        End If

      End With
    Next

    _dumpingLoop = False

    Return lResult

  End Function

  ''' <summary>
  ''' Has the queue discard buffers of later iterations of the loop, then repositions the source
  ''' right after the last buffer still queued, or at the loop end when none remain, so reading
  ''' continues past the loop.
  ''' </summary>
  Private Sub DumpLoop(loopIndex As Integer,
                       currentIteration As UInteger)

    SyncLock _ReadLock
      _bufferQueue.DumpLoop(loopIndex, currentIteration)

      Dim lLastBuffer As AudioBuffer = Nothing
      _bufferQueue.GetBack(lLastBuffer)

      _ActiveLoop = -1
      Dim lLoopEndTimespan As TimeSpan

      If lLastBuffer IsNot Nothing Then
        lLoopEndTimespan = lLastBuffer.RealTimestamp + lLastBuffer.RealDuration
      Else
        lLoopEndTimespan = _Loops(loopIndex).End
      End If

      SetSourceReaderPosition(lLoopEndTimespan)
    End SyncLock

  End Sub

  ''' <summary>
  ''' Marks the loop active in its first iteration and raises LoopStarted; an index out of range
  ''' returns 1.
  ''' </summary>
  Private Function EnterLoop(index As Integer) As Integer
    ' Set loop state
    If (index < 0 Or index > _Loops.Count - 1) Then Return 1

    Dim lCurrentPosition As TimeSpan = Position

    _Loops(index).CurrentIteration = 1

    _Loops(index).ExitedType = Smx.LoopExitedType.None
    _Loops(index).HavePeaks = False
    _Loops(index).RepeatsAdditional = 0
    _Loops(index).RepeatsDone = 0
    _ActiveLoop = index

    RaiseLoopStartedEvent(_Loops(index).Reference, lCurrentPosition, _Loops(index).RepeatsDone)

    Return SmxTypes.S_OK
  End Function

  ''' <summary>
  ''' Raises LoopEnded with the repeats done, resets the loop's counters and clears _ActiveLoop;
  ''' disabled loops and bad indexes are ignored, and an early exit sets RepeatsAdditional to the
  ''' full count.
  ''' </summary>
  Private Sub LeaveLoop(index As Integer,
                        exitType As Smx.LoopExitedType)
    ' Set loop state if active
    If (index < 0 Or index > _Loops.Count - 1) Then Return
    If Not _Loops(index).IsEnabled Then Return

    Dim lCurrentPosition As TimeSpan
    lCurrentPosition = Position

    _Loops(index).CurrentIteration = 0

    _Loops(index).ExitedType = exitType
    _Loops(index).HavePeaks = False
    If exitType = Smx.LoopExitedType.ExitedEarly Then
      _Loops(index).RepeatsAdditional = _Loops(index).RepeatCount
    End If

    RaiseLoopEndedEvent(_Loops(index).Reference, lCurrentPosition, _Loops(index).RepeatsDone, exitType)
    _Loops(index).RepeatsDone = 0

    _ActiveLoop = -1

  End Sub

#End Region

#Region " Enqueue Sample "

  ''' <summary>
  ''' Turns one source sample into an AudioBuffer on the queue. Error, end-of-stream and null-sample
  ''' cases set EOF and an end reason instead, and stream ticks are skipped. For files with loops it
  ''' tags buffers with their loop, trims a buffer that crosses a loop end and sends the source back
  ''' to the loop start while repeats remain; the Media Foundation sample and rented arrays are
  ''' released on every path.
  ''' </summary>
  Private Sub EnqueueSample(pSample As SmxSampleInfo)

    Dim lDataLength As Integer

    ' Release all COM objects as we have finished processing
    Dim lpDeviceBuffer As MediaFoundation.IMFMediaBuffer = Nothing
    Dim lIntArrayIsRented As Boolean
    Dim lPtrData As IntPtr

    Try
      If _state = Smx.PlayerStateEnum.Closed Then
        ___BRDebug.Append2(___BRDebug.DebugMode, "Player is closed.")
        Return
      End If

      If pSample Is Nothing Then
        ___BRDebug.Append2(___BRDebug.DebugMode, "Sample is null.")
        Return
      End If

      If _IsEOF Then
        ' No more samples for this file.
        Return
      End If

      ' The error flag is tested first, so a sample flagged with both error and end of stream
      ' counts as a source error.
      If (pSample.StreamFlags And MediaFoundation.MF_SOURCE_READER_FLAG.MF_SOURCE_READERF_ERROR) = MediaFoundation.MF_SOURCE_READER_FLAG.MF_SOURCE_READERF_ERROR Then
        Me.IsEof = True
        _endReachedReason = SmxTypes.AudioEndReachedReasonEnum.SourceError
        EndReachedDescription = "MF_SOURCE_READERF_ERROR"
        ___BRDebug.Append2(___BRDebug.DebugMode, "Source Reader returned error in Stream Flags.")
        Return

      ElseIf pSample.StreamFlags = MediaFoundation.MF_SOURCE_READER_FLAG.MF_SOURCE_READERF_STREAMTICK Then
        ' A stream tick is matched only when it is the sole flag set.
        ___BRDebug.Append2(___BRDebug.DebugMode, "Source Reader returned Stream Tick in Stream Flags.")
        Return

      ElseIf (pSample.StreamFlags And MediaFoundation.MF_SOURCE_READER_FLAG.MF_SOURCE_READERF_ENDOFSTREAM) = MediaFoundation.MF_SOURCE_READER_FLAG.MF_SOURCE_READERF_ENDOFSTREAM Then
        'End of source
        _bufferQueue.Flush()
        Me.IsEof = True
        _endReachedReason = SmxTypes.AudioEndReachedReasonEnum.EndOfSource
        ___BRDebug.Append2(___BRDebug.DebugMode, "Source Reader reached end of source.")
        Return

      ElseIf pSample.HResult <> SmxTypes.S_OK Then
        Me.IsEof = True
        _endReachedReason = SmxTypes.AudioEndReachedReasonEnum.SourceError
        EndReachedDescription = New Win32Exception(pSample.HResult).Message
        ___BRDebug.Append2(___BRDebug.DebugMode, $"Source Reader returned 0x{pSample.HResult.ToString("X8")}")
        Return

      ElseIf (pSample.DataType = SmxSampleInfo.DataTypeEnum.MFSample AndAlso pSample.MFSample Is Nothing) Then
        Me.IsEof = True
        _endReachedReason = SmxTypes.AudioEndReachedReasonEnum.SourceError
        EndReachedDescription = "Null buffer"
        ___BRDebug.Append2(___BRDebug.DebugMode, "Source Reader returned null sample.")
        Return

      End If

      ' The first sample after an open or seek anchors the clock and _startPosition at its own
      ' timestamp.
      If _setStartTime Then
        _smxClock.SetStartPosition(pSample.Timestamp)
        _startPosition = COM.PropVariant.FromLong(pSample.Timestamp.Ticks)
        _setStartTime = False
      End If

      ' Trim line ins to keep up with what is being played
      If _openParams.SourceType = SmxTypes.AudioSourceTypeEnum.LineIn AndAlso
         GetState() <> Smx.PlayerStateEnum.Playing Then

        ' Capture arriving while not playing is discarded, in reader and queue alike, so play
        ' starts with live audio.
        _sourceReader.ClearSamples()
        _bufferQueue.Clear()

      End If

      ' Line-in timestamps are rebased so the first captured sample is time zero.
      If _openParams.SourceType = SmxTypes.AudioSourceTypeEnum.LineIn Then
        pSample.Timestamp -= TimeSpan.FromTicks(_startPosition.hVal)
      End If

      Dim lBytesFromPointer As Integer = 0
      ' lLoopSwitch is the 1-based loop iteration a buffer belongs to and lNextLoopSwitch the
      ' loop's index; both stay -1 outside every loop.
      Dim lLoopSwitch As Integer = -1
      Dim lNextLoopSwitch As Integer = -1
      ' A negative value means no jump back to a loop start is needed after this sample.
      Dim lNextSeekPosition As TimeSpan = TimeSpan.FromSeconds(-1)
      Dim lDuration As TimeSpan
      Dim lIntArray() As Integer

      Select Case pSample.DataType

        Case SmxSampleInfo.DataTypeEnum.MFSample
          Dim lSampleDurationTicks As Long = 0
          pSample.MFSample.GetSampleDuration(lSampleDurationTicks)
          lDuration = TimeSpan.FromTicks(lSampleDurationTicks)

          pSample.MFSample.ConvertToContiguousBuffer(lpDeviceBuffer)
          lpDeviceBuffer.Lock(lPtrData, Nothing, lBytesFromPointer)

          ' Bytes divided by block align gives frames, and with a 4-byte block one frame is one
          ' Integer, so 19200 bytes become 4800 integers.
          lDataLength = CInt(Int(lBytesFromPointer / _sourceWaveFormat.nBlockAlign))
          If lDataLength <= 0 Then Return
          ' The rented array may be longer than asked for; lDataLength marks the valid part, and
          ' the rented flag lets the buffer return the array to the pool.
          lIntArray = Buffers.ArrayPool(Of Integer).Shared.Rent(lDataLength)
          lIntArrayIsRented = True
          Marshal.Copy(lPtrData, lIntArray, 0, lDataLength)

        Case SmxSampleInfo.DataTypeEnum.ByteArray
          ' MemoryMarshal.Cast reinterprets the bytes as integers and ToArray copies them, so this
          ' array is not rented and the source's byte array can be returned below.
          lIntArray = MemoryMarshal.Cast(Of Byte, Integer)(pSample.ByteArray.AsSpan(0, CInt(pSample.ByteCount))).ToArray
          lDataLength = CInt(Int(pSample.ByteCount / _sourceWaveFormat.nBlockAlign))
          lDuration = pSample.Duration

        Case SmxSampleInfo.DataTypeEnum.ShortArray
          lIntArray = MemoryMarshal.Cast(Of Short, Integer)(pSample.ShortArray.AsSpan(0, CInt(pSample.ShortCount))).ToArray
          lDataLength = CInt(Int((pSample.ShortCount * 2) / _sourceWaveFormat.nBlockAlign))
          lDuration = pSample.Duration

        Case Else
          Me.IsEof = True
          _endReachedReason = SmxTypes.AudioEndReachedReasonEnum.SourceError
          EndReachedDescription = "Wrong sample type"
          ___BRDebug.Append2(___BRDebug.DebugMode, "Source Reader returned null sample.")
          Return
      End Select

      ' Loop handling runs only for files, the only type AddLoop accepts.
      If _openParams.SourceType = SmxTypes.AudioSourceTypeEnum.AudioFile AndAlso _Loops.Any Then
        Dim lCurrentLoopWarning As Boolean = False
        For i As Integer = 0 To _Loops.Count - 1
          With _Loops(i)
            If Not .IsEnabled Then Continue For
            ' A sample touching the loop range is tagged with the next iteration number,
            ' RepeatsRead + 1, and the loop's index.
            If pSample.Timestamp < .End AndAlso
               pSample.Timestamp + lDuration >= .Start Then
              lLoopSwitch = CInt(.RepeatsRead + 1)
              lNextLoopSwitch = i
            End If

            ' A sample ending exactly at the loop end completes one read; while repeats remain and
            ' the loop has not been exited, the source is sent back to the start.
            If pSample.Timestamp + lDuration = .End Then
              .RepeatsRead += 1
              If (.RepeatsRead < .RepeatCount) AndAlso
                 (.ExitedType = Smx.LoopExitedType.None) Then
                lNextSeekPosition = .Start
              End If

            ElseIf pSample.Timestamp < .End AndAlso
                   pSample.Timestamp + lDuration > .End Then

              ' A sample straddling the end also completes a read, but lCurrentLoopWarning has it
              ' cut at the end below.
              .RepeatsRead += 1
              If (.RepeatsRead < .RepeatCount) AndAlso
                 (.ExitedType = Smx.LoopExitedType.None) Then
                lCurrentLoopWarning = True
                lNextSeekPosition = .Start
              End If

              If lNextLoopSwitch > -1 Then Exit For

            End If
          End With
        Next

        If lCurrentLoopWarning Then
          Dim lMsFromTimestampToCurrentLoopEnd As Long
          ' Distance in ticks from sample start to loop end. It must exceed 1 ms (10000 ticks) and
          ' leave at least 1 ms beyond the end; a 20 ms sample at 10.000 s with the loop ending at
          ' 10.015 s keeps its first 15 ms.
          lMsFromTimestampToCurrentLoopEnd = (_Loops(lNextLoopSwitch).End.Ticks) - (pSample.Timestamp.Ticks)
          If lMsFromTimestampToCurrentLoopEnd > 10000 AndAlso
             ((lMsFromTimestampToCurrentLoopEnd + 10000) <= lDuration.Ticks) Then
            ' Mute the remaining samples.
            Dim lframesTotrim As ULong = CULng(SmxMethods.TicksToFrames(lMsFromTimestampToCurrentLoopEnd, _outputWaveFormat.Format.nSamplesPerSec, _outputWaveFormat.Format.nBlockAlign))
            lDuration = TimeSpan.FromTicks(lMsFromTimestampToCurrentLoopEnd)
            ' lDataLength becomes the trimmed frame count, so samples past the loop end are never
            ' copied out of the array.
            lDataLength = CInt(lframesTotrim)
          End If
        End If

      End If

      ' Add buffer to queue
      If _state <> Smx.PlayerStateEnum.Seeking Then
        ' Don't add buffers to the queue if loop already entered and this buffer will lead to exit
        If lNextLoopSwitch < 0 OrElse
             _Loops(lNextLoopSwitch).ExitedType <> Smx.LoopExitedType.None OrElse
             pSample.Timestamp <= _Loops(lNextLoopSwitch).End Then

          ' Nothing is queued during a seek, and a sample tagged to a loop that is still active
          ' yet starts past its end is dropped.
          _bufferQueue.Add(New AudioBuffer(lDuration,
                                           pSample.Timestamp,
                                           _openParams.Rate,
                                           lLoopSwitch,
                                           lNextLoopSwitch,
                                           lIntArray,
                                           lDataLength,
                                           lIntArrayIsRented,
                                           Date.UtcNow))
        End If
      End If

      ' The source jumps back only after this sample is handled, so the next read continues at the
      ' loop start.
      If lNextSeekPosition >= TimeSpan.Zero Then
        SetSourceReaderPosition(lNextSeekPosition)
      End If

    Catch ex As Exception
      ' Any unexpected failure ends the source, with the exception message as description.
      Me.IsEof = True
      _endReachedReason = SmxTypes.AudioEndReachedReasonEnum.SourceError
      EndReachedDescription = ex.Message
      ___BRDebug.AppendException2(ex)

    Finally
      ' Unlock, final release and pool returns run for every exit above, including the early
      ' returns.
      If lpDeviceBuffer IsNot Nothing Then
        lpDeviceBuffer.Unlock()
      End If

      Dim lMFSample As MediaFoundation.IMFSample = pSample?.MFSample
      If lMFSample IsNot Nothing Then
        SmxMethods.FinalReleaseComObject(lMFSample, "sample")
      End If
      SmxMethods.FinalReleaseComObject(lpDeviceBuffer, "pMediaBuffer")

      ' Release Arrays
      If pSample IsNot Nothing Then
        If pSample.ByteArrayIsRented Then Buffers.ArrayPool(Of Byte).Shared.Return(pSample.ByteArray)
        If pSample.ShortArrayIsRented Then Buffers.ArrayPool(Of Short).Shared.Return(pSample.ShortArray)
      End If

    End Try
  End Sub

#End Region

#Region " Audio Clock Commands "

  ''' <summary>
  ''' Returns the Start HRESULT, which PlayAsync passes to its task.
  ''' </summary>
  <MethodImpl(MethodImplOptions.AggressiveInlining)>
  Private Function StartAudioClient() As Integer
    Return _AudioClient.Start()
  End Function

  ''' <summary>
  ''' Stop without Reset keeps the device's queued audio, so a pause resumes exactly where it
  ''' stopped.
  ''' </summary>
  <MethodImpl(MethodImplOptions.AggressiveInlining)>
  Private Sub StopAudioClient()
    _AudioClient?.Stop()
  End Sub

  ''' <summary>
  ''' Reset after Stop discards the device's queued audio; seeks, cues and stops use this so old
  ''' audio is not heard after them.
  ''' </summary>
  <MethodImpl(MethodImplOptions.AggressiveInlining)>
  Private Sub StopAudioClientWithReset()
    If _AudioClient Is Nothing Then Return
    _AudioClient.Stop()
    _AudioClient.Reset()
  End Sub

#End Region

#Region " Post Process "

  ''' <summary>
  ''' Builds an output array of DataLength frames times the integers per output frame, fills it
  ''' through the overload below and swaps it in, so DataLength changes from frames to integers:
  ''' 1000 frames on an 8-channel device become 4000 integers.
  ''' </summary>
  Friend Sub PostProcessBuffer(ByRef buffer As AudioBuffer)
    Dim lNewData() As Integer = DirectCast(Array.CreateInstance(GetType(Integer),
                                                                Convert.ToInt32(buffer.DataLength * _outputIntsPerFrame)),
                                           Integer())
    PostProcessBuffer(buffer, lNewData, _outputIntsPerFrame)
    buffer.Data = lNewData
    buffer.DataLength = lNewData.Length
  End Sub

  ''' <summary>
  ''' Copies each stereo frame into its output slot, applying PlayGain after measuring peaks, and
  ''' records one peak per 20 ms of the buffer's real duration.
  ''' </summary>
  Private Sub PostProcessBuffer(buffer As AudioBuffer,
                                ByRef pDest As Integer(),
                                outputIntsPerFrame As Integer)

    ' Note that the START position of the peaks captured falls within this buffer.
    ' If we need the duration of audio captured before some action, such as an edit start point, 
    ' it can be calculated from the framecount to the edit point.
    ' Only peaks within the buffer duration are recorded.

    Dim lSample As New SmxTypes.Sample32(0)

    ' Peak Reporting
    Dim lPeakList As List(Of SmxTypes.SmxPeakValue) = Nothing
    Dim lFrameCount = buffer.DataLength
    Dim lLoopIndex = buffer.LoopIndex
    Dim lStartTime As TimeSpan = buffer.RealTimestamp

    Dim lPeakSampleStep As Integer
    Dim lFrameToPeak As Integer
    ' A 100 ms buffer of 4800 frames gives 5 peaks and a step of 960 frames; a buffer shorter than
    ' 20 ms gives none, though its maxima still feed the next peak.
    Dim lPeakCount As Integer = CInt(Math.Floor(buffer.RealDuration.TotalMilliseconds / PEAK_FREQ_MS))

    If lPeakCount > 0 Then
      ' Sample Interval for Peaks
      lPeakSampleStep = CInt(Math.Floor(lFrameCount / lPeakCount))
      lPeakList = New List(Of SmxTypes.SmxPeakValue)(lPeakCount)
    End If

    For i As Integer = 0 To lFrameCount - 1

      ' Write the samples to the destination buffer
      lSample.Sample = buffer.Data(i)

      Dim lPeakValue As Int16

      lPeakValue = SmxMethods.SafeAbs(lSample.Left)
      If lPeakValue > _CurrentLeftPeak Then _CurrentLeftPeak = lPeakValue

      lPeakValue = SmxMethods.SafeAbs(lSample.Right)
      If lPeakValue > _CurrentRightPeak Then _CurrentRightPeak = lPeakValue

      ' Gain is applied after the peak measurement, so meters show the source level; each side is
      ' clamped, since 30000 * 1.5 = 45000 exceeds the 16-bit range.
      If _VolumeScale > 0.0 AndAlso Not _VolumeScale.Equals(1) Then
        lSample.Left = SmxMethods.ClampShort(CInt(lSample.Left * _VolumeScale))
        lSample.Right = SmxMethods.ClampShort(CInt(lSample.Right * _VolumeScale))
      End If

      ' Post-process the buffer and put back into buffer
      If _UseSmx Then
        ' The pair goes into the integer at offset Channels within the frame, i.e. 16-bit device
        ' channels 2 * Channels and 2 * Channels + 1; the frame's other integers stay zero.
        pDest(i * outputIntsPerFrame + _openParams.Channels) = lSample.Sample
      Else
        pDest(i) = lSample.Sample
      End If

      ' Capture Peak Info
      ' Only capture the beginning of every 20ms period of samples.
      If lPeakSampleStep > 0 Then
        ' Uses the running frame counter, not reset per buffer, so spacing continues across
        ' buffers; lFrameToPeak gives the peak its time, buffer start plus n * 20 ms.
        If _CurrentReadFrame Mod lPeakSampleStep = 0 Then
          Dim lPeakTime As TimeSpan = lStartTime
          lPeakTime = lPeakTime + TimeSpan.FromMilliseconds(lFrameToPeak * PEAK_FREQ_MS)
          lPeakList.Add(New SmxTypes.SmxPeakValue(lPeakTime, _CurrentLeftPeak, _CurrentRightPeak, lLoopIndex))
          _CurrentLeftPeak = 0
          _CurrentRightPeak = 0
          lFrameToPeak += 1
        End If
      End If

      _CurrentReadFrame += 1
    Next

    If lPeakList IsNot Nothing Then AddPeaks(lPeakList)

  End Sub

#End Region

#Region "IDisposable Support"

  ''' <summary>
  ''' Set by the first Dispose call whether or not cleanup ran; OpenAsync refuses to open once it is
  ''' set.
  ''' </summary>
  Private disposedValue As Boolean ' To detect redundant calls

  Public Sub Dispose() Implements IDisposable.Dispose
    ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
    Dispose(True)
  End Sub

#End Region

End Class
