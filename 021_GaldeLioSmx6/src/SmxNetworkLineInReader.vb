' Reads PCM audio from either a URL-resolved source or a line-in capture endpoint through the
' Media Foundation source reader in asynchronous mode, and queues the decoded samples for a player
' to pull. A background MTA thread started by Init runs a state machine. While Disconnected it
' calls OpenSource, applying retry and read-timeout limits. While Connected it issues ReadSample
' requests, whose results arrive on Media Foundation threads through OnReadSample and are appended
' to _samples. For URL sources, OpenSource starts BeginCreateObjectFromURL and blocks on
' _OpenSourceWaitEvent until Invoke stores the media source; CreateSourceReader then configures
' the reader and marks the source Connected. Seeks, flushes and Close are coordinated with that
' thread through _seekTo, ConnectionState and ReadState, and Close joins the thread before
' releasing the COM objects it uses.
Imports System.ComponentModel
Imports System.Runtime.CompilerServices
Imports System.Runtime.InteropServices
Imports System.Threading
Imports GaldeLio.Smx6.COM
Imports GaldeLio.Smx6.MediaFoundation

''' <summary>
''' Implements the COM callback interfaces itself, so the COM-callable wrappers obtained in
''' EnsureCallbacks route Media Foundation completions and events back into this instance.
''' </summary>
Friend Class SmxNetworkLineInReader
    Implements IDisposable
    Implements ISmxSourceReader
    Implements IMFSourceReaderCallback
    Implements IMFSourceReaderCallback2
    Implements ISmxSourceStatistics
    Implements IMFAsyncCallback

    ''' <summary>
    ''' Copies the open parameters and prepares per-instance state but opens nothing; connecting
    ''' starts only after Init launches the read thread. The seek PROPVARIANT is pinned once here so
    ''' SeekInternal can pass a fixed address to SetCurrentPosition, and Close frees that handle.
    ''' </summary>
    Sub New(ByVal params As SmxSourceReaderOpenParams)
        _params = params

        _seekPropVar = New PropVariant()
        _seekPropVarHandle = GCHandle.Alloc(_seekPropVar, GCHandleType.Pinned)
        _seekPtr = _seekPropVarHandle.AddrOfPinnedObject
        _mediaSourcePropVar = New PropVariant()
        ' Assigned through the properties, so a zero or negative MaxQueueDuration in the
        ' parameters falls back to Smx.MaxQueueDuration.
        MaxQueueDuration = _params.MaxQueueDuration
        MinQueueDuration = _params.MinQueueDuration

        _isLineIn = (_params.SourceType = SmxTypes.AudioSourceTypeEnum.LineIn)

        ' Only URL-resolved sources wait on this event. Line-in never creates it, which is why
        ' Close checks the source type and Dispose uses a null-conditional call before disposing
        ' it.
        If Not _isLineIn Then
            _OpenSourceWaitEvent = New ManualResetEvent(True)
        End If

        ' Network statistics are prepared only for AudioStream; other source types never obtain a
        ' statistics store, so _useStats stays False for them.
        If params.SourceType = SmxTypes.AudioSourceTypeEnum.AudioStream Then
            InitStatistics()
        End If
    End Sub

    ''' <summary>
    ''' While this flag is set, ConnectAndReadThread skips issuing ReadSample, so queued audio
    ''' drains and no new audio is requested. For AudioStream this can end in the read-timeout
    ''' disconnect once the queue is at or below MinQueueDuration.
    ''' </summary>
    Public Sub StartFakeNoAudioBeingRead()
        _FakeNoAudioBeingRead = True
    End Sub

    Public Sub StopFakeNoAudioBeingRead()
        _FakeNoAudioBeingRead = False
    End Sub

    ''' <summary>
    ''' Longest gap allowed since the last sample arrived; HasReachedReadTimeout measures against
    ''' it.
    ''' </summary>
    Public Property ReadTimeout As TimeSpan = Smx.NetworkReadTimeout Implements ISmxSourceReader.ReadTimeout

    Private _MinQueueDuration As TimeSpan = TimeSpan.FromSeconds(0)
    Private _MaxQueueDuration As TimeSpan = Smx.MaxQueueDuration

    ''' <summary>
    ''' Low-water mark of the stream queue. GetSample stops handing out AudioStream samples once the
    ''' buffered total falls to or below it, and the read loop treats a queue at or below it,
    ''' combined with a read timeout, as a lost connection.
    ''' </summary>
    Public Property MinQueueDuration As TimeSpan
        Get
            Return _MinQueueDuration
        End Get
        Set(value As TimeSpan)
            If Not _MinQueueDuration.Equals(value) Then
                _MinQueueDuration = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' High-water mark of the queue. The read loop stops requesting stream samples at this queued
    ''' total, and OnSampleRead marks the buffer ready once it is reached. Zero or negative values
    ''' are replaced, so setting TimeSpan.Zero yields Smx.MaxQueueDuration.
    ''' </summary>
    Public Property MaxQueueDuration As TimeSpan
        Get
            Return _MaxQueueDuration
        End Get
        Set(value As TimeSpan)
            _MaxQueueDuration = value
            If _MaxQueueDuration <= TimeSpan.Zero Then
                _MaxQueueDuration = Smx.MaxQueueDuration
            End If
        End Set
    End Property

    ''' <summary>
    ''' Order matters. The output type, callback pointers and reader attributes must exist before
    ''' the read thread calls OpenSource and CreateSourceReader, which pass _pIMFAsyncCallbackPtr
    ''' and _pReaderAttributes. Start sets ReadState so the thread requests samples as soon as it is
    ''' connected. Repeated calls do not start a second thread.
    ''' </summary>
    Public Overloads Sub Init() Implements ISmxSourceReader.Init
        EnsureOutputMediaType()
        EnsureCallbacks()
        EnsureConnectionTask()
        Start()
    End Sub

    ''' <summary>
    ''' The thread is a background thread so it does not keep the process alive, and it runs in the
    ''' multithreaded apartment so the Media Foundation objects it creates are used from MTA.
    ''' </summary>
    Private Sub EnsureConnectionTask()
        If (_connectAndReadThread Is Nothing) Then
            _connectAndReadThread = New Thread(AddressOf ConnectAndReadThread) With {
                    .IsBackground = True
                    }
            _connectAndReadThread.SetApartmentState(ApartmentState.MTA)
            _connectAndReadThread.Start()
        End If
    End Sub

    ''' <summary>
    ''' Creating the reader attributes with MF_SOURCE_READER_ASYNC_CALLBACK makes every reader
    ''' created from them asynchronous: ReadSample returns at once and each result arrives in
    ''' OnReadSample. Each pointer returned by GetComInterfaceForObject holds a reference that Close
    ''' releases with Marshal.Release.
    ''' </summary>
    Private Sub EnsureCallbacks()
        If (_pSourceReaderCallbackPtr = IntPtr.Zero) Then
            Marshal.ThrowExceptionForHR(NativeMethods.MFCreateAttributes(_pReaderAttributes, 1), New IntPtr(-1))
            _pSourceReaderCallbackPtr = Marshal.GetComInterfaceForObject(Me, GetType(IMFSourceReaderCallback2))
            _pReaderAttributes.SetUnknown(Guids.MF_SOURCE_READER_ASYNC_CALLBACK, _pSourceReaderCallbackPtr)
        End If

        ' This pointer is passed to BeginCreateObjectFromURL, so URL resolution completes in
        ' Invoke.
        If (_pIMFAsyncCallbackPtr = IntPtr.Zero) Then
            _pIMFAsyncCallbackPtr = Marshal.GetComInterfaceForObject(Me, GetType(IMFAsyncCallback))
        End If
    End Sub

    Private _sourceReaderInterface As IMFSourceReader

    Private _pReaderAttributes As IMFAttributes = Nothing

    ''' <summary>
    ''' Builds a stereo 16-bit PCM audio type once and keeps it until Close releases it.
    ''' CreateSourceReader builds its own type with the same settings plus the sample rate.
    ''' </summary>
    Private Sub EnsureOutputMediaType()
        If (_outputMediaType Is Nothing) Then
            Marshal.ThrowExceptionForHR(NativeMethods.MFCreateMediaType(_outputMediaType), New IntPtr(-1))
            _outputMediaType.SetGUID(Guids.Attributes.MF_MT_MAJOR_TYPE, Guids.MediaTypes.MFMediaType_Audio)
            _outputMediaType.SetGUID(Guids.Attributes.MF_MT_SUBTYPE, Guids.AudioFormats.MFAudioFormat_PCM)
            _outputMediaType.SetUINT32(Guids.Attributes.MF_MT_AUDIO_NUM_CHANNELS, 2)
            _outputMediaType.SetUINT32(Guids.Attributes.MF_MT_AUDIO_BITS_PER_SAMPLE, 16)
        End If
    End Sub

    ''' <summary>
    ''' Attributes for MFCreateDeviceSource: they select an audio capture source and request
    ''' hardware timestamps through the QPC attribute. CreateDeviceReader adds the endpoint id on
    ''' each open.
    ''' </summary>
    Private Sub EnsureDeviceAttributes()
        If (_deviceAttributes Is Nothing) Then
            Marshal.ThrowExceptionForHR(NativeMethods.MFCreateAttributes(_deviceAttributes, 3), New IntPtr(-1))
            _deviceAttributes.SetGUID(Guids.Attributes.MF_DEVSOURCE_ATTRIBUTE_SOURCE_TYPE, Guids.Attributes.MF_DEVSOURCE_ATTRIBUTE_SOURCE_TYPE_AUDCAP_GUID)
            _deviceAttributes.SetUINT32(Guids.Attributes.MFT_HW_TIMESTAMP_WITH_QPC_Attribute, 1I)
        End If
    End Sub

    ''' <summary>
    ''' The memory property store is passed to BeginCreateObjectFromURL as configuration for the
    ''' created source. Network settings are applied only for AudioStream, and the store is reused
    ''' across reconnects until Close.
    ''' </summary>
    Private Sub EnsurePropertyStore()
        If (_pPropertyStore Is Nothing) Then
            Dim pPropertyStore As IntPtr
            ___BRDebug.Append2(DebugMode.Normal, "Creating Property Store")
            Marshal.ThrowExceptionForHR(NativeMethods.PSCreateMemoryPropertyStore(Guids.IID_IPropertyStore, pPropertyStore), New IntPtr(-1))
            _pPropertyStore = TryCast(Marshal.GetObjectForIUnknown(pPropertyStore), IPropertyStore)
            If _params.SourceType = SmxTypes.AudioSourceTypeEnum.AudioStream Then
                SetNetworkSourceProperties(_pPropertyStore)
            End If
        End If
    End Sub

    ''' <summary>
    ''' All values are stored as VT_I4. The source's own auto-reconnect limit is 0, which leaves
    ''' retries to ConnectAndReadThread and MaxConnectAttemptCount. For the Boolean settings,
    ''' CInt(True) is -1 in Visual Basic, so Math.Abs turns True into 1 while False stays 0.
    ''' </summary>
    Private Sub SetNetworkSourceProperties(ByVal store As IPropertyStore)
        ___BRDebug.Append2(DebugMode.Normal, "Setting network source properties")
        ___BRDebug.Append2(DebugMode.Normal, $"Auto-reconnect limit: {_params.OpenPlayerParams.MaxConnectAttemptCount}")
        SmxMethods.AddProperty(store, Guids.Attributes.MFNETSOURCE_AUTORECONNECTLIMIT, 0, VarEnum.VT_I4, 0I)
        ' The buffering time is passed as whole seconds through CInt, which rounds half to even,
        ' so 2.5 s becomes 2.
        ___BRDebug.Append2(DebugMode.Normal, $"Buffering time: {CInt(Smx.MFNETSOURCE_BUFFERINGTIME.TotalSeconds)}s")
        SmxMethods.AddProperty(store, Guids.Attributes.MFNETSOURCE_BUFFERINGTIME, 0, VarEnum.VT_I4, CInt(Smx.MFNETSOURCE_BUFFERINGTIME.TotalSeconds))
        ___BRDebug.Append2(DebugMode.Normal, $"Max Buffering time: {Smx.MFNETSOURCE_MAXBUFFERTIMEMS}ms")
        SmxMethods.AddProperty(store, Guids.Attributes.MFNETSOURCE_MAXBUFFERTIMEMS, 0, VarEnum.VT_I4, Smx.MFNETSOURCE_MAXBUFFERTIMEMS)
        SmxMethods.AddProperty(store, Guids.Attributes.MFNETSOURCE_ENABLE_PRIVATEMODE, 0, VarEnum.VT_I4, Math.Abs(CInt(Smx.MFNETSOURCE_ENABLE_PRIVATEMODE)))
        SmxMethods.AddProperty(store, Guids.Attributes.MFNETSOURCE_THINNINGENABLED, 0, VarEnum.VT_I4, Math.Abs(CInt(Smx.MFNETSOURCE_THINNINGENABLED)))
        SmxMethods.AddProperty(store, Guids.Attributes.MFNETSOURCE_CACHEENABLED, 0, VarEnum.VT_I4, Math.Abs(CInt(Smx.MFNETSOURCE_CACHEENABLED)))
    End Sub

    ''' <summary>
    ''' Created once and reused for every resolution attempt; OpenSource also needs it to call
    ''' CancelObjectCreation after a timeout.
    ''' </summary>
    Private Sub EnsureSourceResolver()
        If _SourceResolver Is Nothing Then
            Marshal.ThrowExceptionForHR(NativeMethods.MFCreateSourceResolver(_SourceResolver), New IntPtr(-1))
        End If
    End Sub

    ''' <summary>
    ''' Runs until the source ends, the connect limit is reached, a read timeout follows a
    ''' disconnect, or Close sets Closing or Closed. Each pass reads ConnectionState afresh because
    ''' other threads also change it: Close, and callbacks such as OnSampleRead that report a
    ''' disconnect.
    ''' </summary>
    Private Sub ConnectAndReadThread()
        ___BRDebug.EnterMethod2(DebugMode.Normal, "")

        Dim disconnectTestTimer As New ManualResetEventSlim(True)

        ' Tells the runtime host that this code depends on running on one operating-system thread
        ' while it creates and calls the reader's COM objects.
        Thread.BeginThreadAffinity()

        Do
            ' Only AudioStream paces the loop, with a 50 ms sleep on each pass.
            If _params.SourceType = SmxTypes.AudioSourceTypeEnum.AudioStream Then
                Thread.Sleep(50)
            End If

            Select Case ConnectionState
                Case ISmxSourceReader.ConnectionStateEnum.Disconnected
                    ' Once a connection has existed, a disconnect with no sample for longer than
                    ' ReadTimeout ends playback. A timeout disconnect from the Connected branch
                    ' therefore lands here on the next pass and ends with ReadTimeout instead of
                    ' reconnecting. A disconnect after end of stream reconnects only while
                    ' ReadTimeout has not passed since the last sample.
                    If _wasConnected AndAlso HasReachedReadTimeout() Then
                        IsEof = True
                        _params.Player.RaiseAudioEndReachedEvent(_params.Player.Position, Nothing, SmxTypes.AudioEndReachedReasonEnum.ReadTimeout)
                        Exit Do

                    ElseIf _connectAttempts = 0 Then
                        OpenSource(_params.OpenPlayerParams)
                    ElseIf _connectAttempts < _params.OpenPlayerParams.MaxConnectAttemptCount Then
                        If _lastSourceOpenAttemptUtc + _params.OpenPlayerParams.ConnectRetryDelay < DateTime.UtcNow Then
                            OpenSource(_params.OpenPlayerParams)
                        End If
                    ElseIf _connectAttempts = _params.OpenPlayerParams.MaxConnectAttemptCount Then
                        IsEof = True
                        _params.Player.RaiseAudioEndReachedEvent(_params.Player.Position, Nothing, SmxTypes.AudioEndReachedReasonEnum.MaxConnectAttemptsReached)
                        Exit Do
                    ElseIf _params.SourceType = SmxTypes.AudioSourceTypeEnum.LineIn Then
                        IsEof = True
                        _params.Player.RaiseAudioEndReachedEvent(_params.Player.Position, Nothing, SmxTypes.AudioEndReachedReasonEnum.MaxConnectAttemptsReached)
                    End If

                ' Another caller's OpenSource is in progress, so this pass waits for it to finish.
                Case ISmxSourceReader.ConnectionStateEnum.Connecting
                    Continue Do

                Case ISmxSourceReader.ConnectionStateEnum.Connected
                    ' Line-in end of stream sets IsEof; the loop then idles here until Close.
                    If IsEof Then
                        Continue Do
                    End If


                    ' A nearly empty queue with no sample within ReadTimeout is treated as a lost
                    ' connection; the Disconnected branch then ends playback on the next pass.
                    If _params.SourceType = SmxTypes.AudioSourceTypeEnum.AudioStream Then
                        If _samples.TotalDuration <= MinQueueDuration AndAlso HasReachedReadTimeout() Then
                            ConnectionState = ISmxSourceReader.ConnectionStateEnum.Disconnected
                            Continue Do
                        End If
                    End If

                    ' Stop or Close pauses the requests while the connection is kept.
                    If ReadState <> ISmxSourceReader.ReadStateEnum.Started Then
                        Continue Do
                    End If

                    ' A non-negative _seekTo is a pending request from Seek. Flushing first
                    ' discards queued and in-flight audio, and OnSampleRead drops late samples
                    ' until SeekInternal resets _seekTo to -1 s.
                    If _seekTo >= TimeSpan.Zero Then
                        Flush()
                        SeekInternal()
                    End If

                    If _FakeNoAudioBeingRead Then
                        Continue Do
                    End If

                    ' Line-in requests a sample on every pass with no cap. Streams request only
                    ' while the queued total is below MaxQueueDuration and fewer than 50 requests
                    ' are outstanding. Each request is counted here and uncounted in OnSampleRead.
                    If _params.SourceType = SmxTypes.AudioSourceTypeEnum.LineIn OrElse
                     (_samples.TotalDuration < MaxQueueDuration AndAlso
                      Interlocked.Read(_SamplesRequested) < 50) Then
                        Interlocked.Increment(_SamplesRequested)

                        ' In asynchronous mode the out pointers are zero and the sample comes back
                        ' through OnReadSample. An exception from the call is handled as a
                        ' disconnect.
                        Try
                            ' MF_SOURCE_READER_FIRST_AUDIO_STREAM
                            _sourceReaderInterface.ReadSample(&HFFFFFFFDUI, 0, IntPtr.Zero, IntPtr.Zero, IntPtr.Zero, IntPtr.Zero)
                        Catch ex As Exception
                            ___BRDebug.AppendException2(ex)
                            ConnectionState = ISmxSourceReader.ConnectionStateEnum.Disconnected
                        End Try
                    End If

                ' Close sets these states and then joins this thread before it releases the COM
                ' objects the loop uses.
                Case ISmxSourceReader.ConnectionStateEnum.Closing, ISmxSourceReader.ConnectionStateEnum.Closed
                    Exit Do
            End Select
        Loop

        ___BRDebug.ExitMethod2(DebugMode.Normal, "")
    End Sub

    ''' <summary>
    ''' Start of the current attempt, set by OnConnecting and used for the open duration reported in
    ''' OnConnected.
    ''' </summary>
    Private _connectStartTimeUtc As DateTime
    ''' <summary>
    ''' Start of the latest resolution; the retry delay and the connect-time log entry are measured
    ''' from it.
    ''' </summary>
    Private _lastSourceOpenAttemptUtc As DateTime

    ''' <summary>
    ''' Makes one connection attempt and returns once it has succeeded, failed or timed out.
    ''' Exceptions inside the Try are logged, and failures are left as Disconnected for the read
    ''' loop to retry. Setting Connecting first runs OnConnecting, which counts the attempt. Line-in
    ''' opens the capture device synchronously; other types resolve the URL asynchronously and block
    ''' for up to OpenTimeout waiting for Invoke.
    ''' </summary>
    Public Sub OpenSource(ByVal params As SmxOpenSourceParams) Implements ISmxSourceReader.OpenSource
        Dim opened As Boolean
        ConnectionState = ISmxSourceReader.ConnectionStateEnum.Connecting

        Dim sw = Stopwatch.StartNew()

        Dim cancelCookie As Object = Nothing

        Try

            If Not _isLineIn Then
                EnsurePropertyStore()
                EnsureSourceResolver()

                ' The event is reset before resolution starts so that a signal left by an earlier
                ' attempt cannot end this wait early.
                _OpenSourceWaitEvent.Reset()
            Else
                ' Metadata is never requested for line-in; OnEvent checks this flag before calling
                ' AcquireMetadataAsync.
                _params.OpenPlayerParams.ReadMetadata = False
            End If

            Select Case _params.SourceType
                Case SmxTypes.AudioSourceTypeEnum.LineIn
                    Try
                        ' On failure the player receives a fixed error code and IsEof is set.
                        ' Because opened stays False, the state then falls back to Disconnected.
                        CreateDeviceReader()
                        opened = True
                    Catch ex As Exception
                        IsEof = True
                        _params.Player.OnSourceError(-1072873823)
                    End Try
            End Select

            _lastSourceOpenAttemptUtc = DateTime.UtcNow
            If Not _isLineIn Then
                ' The property store configures the created source, cancelCookie receives a handle
                ' for cancellation, and _pIMFAsyncCallbackPtr routes completion to Invoke, which
                ' signals _OpenSourceWaitEvent on every path.
                _SourceResolver.BeginCreateObjectFromURL(_params.OpenPlayerParams.AudioSource, CUInt(SmxSourceResolverFlags.Flags), _pPropertyStore, cancelCookie, _pIMFAsyncCallbackPtr, IntPtr.Zero)

                ' True once Invoke signals, whether or not a media source was produced; False
                ' after OpenTimeout.
                opened = _OpenSourceWaitEvent.WaitOne(_params.OpenPlayerParams.OpenTimeout)

                If Not opened Then
                    If _SourceResolver IsNot Nothing Then
                        _SourceResolver.CancelObjectCreation(cancelCookie)

                        ___BRDebug.Append2(DebugMode.Normal, $"A ({_params.OpenPlayerParams.OpenTimeout.ToString()}) timeout occurred resolving {_params.OpenPlayerParams.AudioSource}")
                    End If
                End If
            End If

            ' Both conditions are needed because Invoke signals even when resolution fails, so
            ' opened alone does not prove that a media source exists.
            If opened AndAlso _MediaSource IsNot Nothing Then
                CreateSourceReader()
            Else
                ' Only a Connecting state is rolled back, so a Closing state set by Close in the
                ' meantime is left in place.
                If ConnectionState = ISmxSourceReader.ConnectionStateEnum.Connecting Then
                    ConnectionState = ISmxSourceReader.ConnectionStateEnum.Disconnected
                End If
            End If
        Catch ex As Exception
            ___BRDebug.Append2(DebugMode.Normal, "Failed to resolve source:")
            ___BRDebug.AppendException2(ex)
            If ConnectionState = ISmxSourceReader.ConnectionStateEnum.Connecting Then
                ConnectionState = ISmxSourceReader.ConnectionStateEnum.Disconnected
            End If
            Exit Sub
        Finally
            ' The cancel cookie is a COM object owned by this method and is released whether or
            ' not the attempt succeeded.
            If cancelCookie IsNot Nothing Then
                Marshal.ReleaseComObject(cancelCookie)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' SourceResolver
    ''' </summary>
    Private _SourceResolver As IMFSourceResolver

    ''' <summary>
    ''' Pointer to IMFAsyncCallback
    ''' </summary>
    Private _pIMFAsyncCallbackPtr As IntPtr

    ''' <summary>
    ''' Set by Invoke for URL sources or by CreateDeviceReader for line-in, then wrapped by
    ''' CreateSourceReader; CloseSource releases it on every disconnect.
    ''' </summary>
    Private _MediaSource As IMFMediaSource

    ''' <summary>
    ''' The _deviceAttributes.
    ''' </summary>
    Private _deviceAttributes As IMFAttributes

    ''' <summary>
    ''' The _pPropertyStore.
    ''' </summary>
    Private _pPropertyStore As IPropertyStore = Nothing

    ''' <summary>
    ''' The outputMediaType.
    ''' </summary>
    Private _outputMediaType As IMFMediaType = Nothing

    ''' <summary>
    ''' Pointer to the SourceReaderCallback.
    ''' </summary>
    Private _pSourceReaderCallbackPtr As IntPtr

    ''' <summary>
    ''' The _statisticsStore.
    ''' </summary>
    Private _statisticsStore As IPropertyStore

    ''' <summary>
    ''' Queue of samples shared between OnSampleRead, which runs on Media Foundation threads, and
    ''' the player's GetSample calls. Its TotalDuration drives both request throttling and buffer
    ''' readiness.
    ''' </summary>
    Private _samples As New SmxSampleCollection

    ''' <summary>
    ''' Next sample timestamp.
    ''' </summary>
    Private _nextSampleTimestamp As TimeSpan

    Private _connectAndReadThread As Thread

    ''' <summary>
    ''' The _bufferingStartTime.
    ''' </summary>
    Private _bufferingStartTimeUtc As Nullable(Of DateTime)

    Public ReadOnly Property BufferedDuration As TimeSpan Implements ISmxSourceReader.BufferedDuration
        Get
            Return _samples.TotalDuration
        End Get
    End Property

    ''' <summary>
    ''' Elapsed time since the last MEBufferingStarted event, or zero if no start time is recorded.
    ''' The start time is kept after MEBufferingStopped and is cleared only by CreateSourceReader
    ''' and Close, so the value keeps growing until then.
    ''' </summary>
    Public ReadOnly Property TimeBuffering As TimeSpan Implements ISmxSourceReader.TimeBuffering
        Get
            Return If(_bufferingStartTimeUtc.HasValue, DateTime.UtcNow - _bufferingStartTimeUtc.Value, TimeSpan.Zero)
        End Get
    End Property

    Private _totalTimeBuffering As TimeSpan

    ''' <summary>
    ''' Accumulated buffering time. CreateSourceReader adds TimeBuffering to it on each successful
    ''' connection, and Close resets it.
    ''' </summary>
    Public Property TotalTimeBuffering As TimeSpan
        Get
            Return _totalTimeBuffering
        End Get
        Set(value As TimeSpan)
            If value <> _totalTimeBuffering Then
                _totalTimeBuffering = value
            End If
        End Set
    End Property

    Private _bufferingState As ISmxSourceReader.BufferingStateEnum

    ''' <summary>
    ''' Driven by MEBufferingStarted and MEBufferingStopped in OnEvent; only a change into Buffering
    ''' records a start time.
    ''' </summary>
    Public Property BufferingState As ISmxSourceReader.BufferingStateEnum
        Get
            Return _bufferingState
        End Get
        Set(value As ISmxSourceReader.BufferingStateEnum)
            If value <> _bufferingState Then
                _bufferingState = value
                If _bufferingState = ISmxSourceReader.BufferingStateEnum.Buffering Then
                    _bufferingStartTimeUtc = DateTime.UtcNow
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Transition handlers run only on an actual change, and on the thread that sets the state,
    ''' which may be the read thread, a Media Foundation callback thread or a caller of Close.
    ''' Closing and Closed have no handler, so Close calls CloseSource itself.
    ''' </summary>
    Public Property ConnectionState As ISmxSourceReader.ConnectionStateEnum Implements ISmxSourceReader.ConnectionState
        Get
            Return _connectionState
        End Get
        Set(value As ISmxSourceReader.ConnectionStateEnum)
            If value <> _connectionState Then
                _connectionState = value
                Select Case _connectionState
                    Case ISmxSourceReader.ConnectionStateEnum.Connecting
                        OnConnecting()
                    Case ISmxSourceReader.ConnectionStateEnum.Connected
                        OnConnected()
                    Case ISmxSourceReader.ConnectionStateEnum.Disconnected
                        OnDisconnected()
                End Select
            End If
        End Set
    End Property

    Public Property ReadState As ISmxSourceReader.ReadStateEnum
        Get
            Return _readState
        End Get
        Set(value As ISmxSourceReader.ReadStateEnum)
            If value <> _readState Then
                _readState = value
            End If
        End Set
    End Property

    Private _CanPause As Boolean

    Public ReadOnly Property CanPause As Boolean Implements ISmxSourceReader.CanPause
        Get
            Return _CanPause
        End Get
    End Property

    Private _CanSeek As Boolean

    Public ReadOnly Property CanSeek As Boolean Implements ISmxSourceReader.CanSeek
        Get
            Return _CanSeek
        End Get
    End Property

    ''' <summary>
    ''' Duration of the last sample read. A callback without a sample records zero.
    ''' </summary>
    Private _sampleDuration As TimeSpan = TimeSpan.FromSeconds(1)

    Private _duration As TimeSpan
    Private _OpenSourceWaitEvent As ManualResetEvent
    ''' <summary>
    ''' Starts as Disconnected, so the first pass of the read loop calls OpenSource.
    ''' </summary>
    Private _connectionState As ISmxSourceReader.ConnectionStateEnum = ISmxSourceReader.ConnectionStateEnum.Disconnected
    Private _readState As ISmxSourceReader.ReadStateEnum = ISmxSourceReader.ReadStateEnum.Stopped

    Private _eof As Boolean

    Public Property IsEof As Boolean Implements ISmxSourceReader.IsEof
        Get
            Return _eof
        End Get
        Set(value As Boolean)
            If value <> _eof Then
                _eof = value
            End If
        End Set
    End Property

    Public Property Format As SmxTypes.WAVEFORMATEX Implements ISmxSourceReader.Format
        Get
            Return _format
        End Get
        Set(value As SmxTypes.WAVEFORMATEX)
            _format = value
        End Set
    End Property

    Public Property Duration As TimeSpan Implements ISmxSourceReader.Duration
        Get
            Return _duration
        End Get
        Set(value As TimeSpan)
            _duration = value
        End Set
    End Property

    Private _params As SmxSourceReaderOpenParams

    ''' <summary>
    ''' Attempts since the last successful connection: OnConnecting increments it, and
    ''' CreateSourceReader and Close reset it.
    ''' </summary>
    Private _connectAttempts As UShort

    ''' <summary>
    ''' Pending seek position; any negative value, here -1 s, means no seek is pending.
    ''' </summary>
    Private _seekTo As TimeSpan = TimeSpan.FromSeconds(-1)
    Private _seekPropVar As PropVariant
    Private _seekPtr As IntPtr
    Private _seekPropVarHandle As GCHandle
    Private _mediaSourcePropVar As PropVariant
    ''' <summary>
    ''' Lazy flag to reduce interface method variants (for Line In and Audio Stream)
    ''' </summary>
    Private ReadOnly _isLineIn As Boolean
    ''' <summary>
    ''' Set by OnConnected. It selects reconnect events over connect events and enables the
    ''' read-timeout end in the Disconnected branch.
    ''' </summary>
    Private _wasConnected As Boolean

    Private _statsKey As PropertyKey
    Private _statsProp As PropVariant
    Private _stats As NetworkSourceStatistics
    ''' <summary>
    ''' True only when CreateSourceReader obtained the network statistics service; OnDisconnected
    ''' and Close check it.
    ''' </summary>
    Private _useStats As Boolean

    Private _format As SmxTypes.WAVEFORMATEX

    ''' <summary>
    ''' Refreshed by OnSampleRead for each callback that carries a sample; HasReachedReadTimeout
    ''' measures from it.
    ''' </summary>
    Private _LastSampleArrivalUtc As DateTime

    ''' <summary>
    ''' Readiness flag for AudioStream samples. It is set when the queue reaches MaxQueueDuration
    ''' and cleared when it drains to MinQueueDuration, and both changes are made under
    ''' _BufferIsReadyLock.
    ''' </summary>
    Private _BufferIsReady As Boolean

    Private _BufferIsReadyLock As New Object

    ''' <summary>
    ''' Receives each sample duration in 100-ns units, the same unit as TimeSpan ticks.
    ''' </summary>
    Dim _SampleDurationLong As Long

    ''' <summary>
    ''' Number of outstanding ReadSample requests. It is changed with Interlocked because the read
    ''' thread increments it while completion callbacks on other threads decrement it.
    ''' </summary>
    Private _SamplesRequested As Long

    Private _FakeNoAudioBeingRead As Boolean

    ''' <summary>
    ''' True once ReadTimeout has passed since the last sample arrived. With a 10 s timeout and the
    ''' last sample at t = 0, it first returns True after t = 10 s.
    ''' </summary>
    <MethodImpl(MethodImplOptions.AggressiveInlining)>
    Private Function HasReachedReadTimeout() As Boolean
        Return _LastSampleArrivalUtc + ReadTimeout < DateTime.UtcNow
    End Function

    ''' <summary>
    ''' Releases the per-connection reader, media source and statistics store, and clears the
    ''' capabilities and duration. Objects reused across connections, such as the resolver and
    ''' property store, are kept for the next attempt.
    ''' </summary>
    Private Sub CloseSource()
        ___BRDebug.Append2(DebugMode.Normal, "Disconnected from source")
        _CanSeek = False
        _CanPause = False
        _duration = TimeSpan.Zero
        SmxMethods.FinalReleaseComObject(_statisticsStore, "_statisticsStore")
        SmxMethods.FinalReleaseComObject(_MediaSource, "_MediaSource")

        SmxMethods.FinalReleaseComObject(_sourceReaderInterface, "_sourceReaderInterface")
    End Sub

    ''' <summary>
    ''' For line-in, AudioSource holds the capture endpoint id. The created device source becomes
    ''' _MediaSource, and any failure reaches OpenSource as an exception.
    ''' </summary>
    Private Sub CreateDeviceReader()
        ' Create the attributes
        EnsureDeviceAttributes()


        _deviceAttributes.SetString(Guids.Attributes.MF_DEVSOURCE_ATTRIBUTE_SOURCE_TYPE_AUDCAP_ENDPOINT_ID, _params.OpenPlayerParams.AudioSource)

        ' Create the hardware source.
        Marshal.ThrowExceptionForHR(NativeMethods.MFCreateDeviceSource(_deviceAttributes, _MediaSource), New IntPtr(-1))
    End Sub

    ''' <summary>
    ''' Wraps _MediaSource in an asynchronous reader, selects only the first audio stream, requests
    ''' stereo 16-bit PCM at Smx.EngineSampleRate, and reads the negotiated format back into Format.
    ''' On success it resets the per-connection state and sets Connected, which runs OnConnected. On
    ''' failure it sets Disconnected and rethrows.
    ''' </summary>
    Public Function CreateSourceReader() As Integer
        ___BRDebug.EnterMethod2(DebugMode.Normal, "Creating reader from audio source")
        Dim hr = 1

        Dim mediaType As IMFMediaType = Nothing
        Dim decoderOutputType As IMFMediaType = Nothing

        ' With eager cleanup disabled, the wrappers created on this thread are freed by the
        ' explicit FinalReleaseComObject calls and by the cleanup call in Close.
        Thread.CurrentThread.DisableComObjectEagerCleanup()

        Try
            ' _pReaderAttributes carries the async callback, which makes this reader asynchronous.
            hr = NativeMethods.MFCreateSourceReaderFromMediaSource(_MediaSource, _pReaderAttributes, _sourceReaderInterface)
            Marshal.ThrowExceptionForHR(hr, New IntPtr(-1))

            ' Ensure the stream is selected.
            ' MF_SOURCE_READER_ALL_STREAMS
            _sourceReaderInterface.SetStreamSelection(&HFFFFFFFEUI, False)
            ' MF_SOURCE_READER_FIRST_AUDIO_STREAM
            _sourceReaderInterface.SetStreamSelection(&HFFFFFFFDUI, True)

            ' Ensure we're using real 16-bit PCM.
            _sourceReaderInterface.GetCurrentMediaType(&HFFFFFFFDUI, decoderOutputType)

            Dim lSamplerate As UInt32

            decoderOutputType.GetUINT32(Guids.Attributes.MF_MT_AUDIO_SAMPLES_PER_SECOND, lSamplerate)

            hr = NativeMethods.MFCreateMediaType(mediaType)
            mediaType.SetGUID(Guids.Attributes.MF_MT_MAJOR_TYPE, Guids.MediaTypes.MFMediaType_Audio)
            mediaType.SetGUID(Guids.Attributes.MF_MT_SUBTYPE, Guids.AudioFormats.MFAudioFormat_PCM)
            mediaType.SetUINT32(Guids.Attributes.MF_MT_AUDIO_NUM_CHANNELS, 2I)
            mediaType.SetUINT32(Guids.Attributes.MF_MT_AUDIO_BITS_PER_SAMPLE, 16I)
            mediaType.SetUINT32(Guids.Attributes.MF_MT_AUDIO_SAMPLES_PER_SECOND, CInt(Smx.EngineSampleRate))

            If _params.OpenPlayerParams.SourceType = SmxTypes.AudioSourceTypeEnum.LineIn Then
                ' Line-in also states the frame layout. Two channels of two bytes give a block
                ' alignment of 4, so at 48000 Hz the average rate is 192000 bytes per second.
                mediaType.SetUINT32(Guids.Attributes.MF_MT_AUDIO_BLOCK_ALIGNMENT, 4I)
                mediaType.SetUINT32(Guids.Attributes.MF_MT_AUDIO_AVG_BYTES_PER_SECOND, CInt(CLng(Smx.EngineSampleRate) * 4L))
            End If

            ' The requested type is applied to the first audio stream; the values actually in use
            ' are read back just below.
            _sourceReaderInterface.SetCurrentMediaType(&HFFFFFFFDUI, IntPtr.Zero, mediaType)

            ' Now get the actual stream parameters.
            SmxMethods.FinalReleaseComObject(decoderOutputType, "mediaType")
            ' The earlier type is released before this out parameter overwrites the variable, and
            ' the fresh type is released in Finally.
            _sourceReaderInterface.GetCurrentMediaType(&HFFFFFFFDUI, decoderOutputType)

            ' Set _duration.
            If _params.SourceType = SmxTypes.AudioSourceTypeEnum.AudioFile Then
                ' MF_SOURCE_READER_MEDIASOURCE
                _sourceReaderInterface.GetPresentationAttribute(&HFFFFFFFFUI, Guids.Attributes.MF_PD_DURATION, _mediaSourcePropVar)

                ' MF_PD_DURATION is in 100-ns units, the same unit as TimeSpan ticks, so no
                ' scaling is needed.
                _duration = TimeSpan.FromTicks(_mediaSourcePropVar.uhVal)

                COM.NativeMethods.PropVariantClear(_mediaSourcePropVar)
            End If

            ' Format reflects what the reader delivers after negotiation, not what was requested.
            decoderOutputType.GetUINT32(Guids.Attributes.MF_MT_AUDIO_NUM_CHANNELS, _format.nChannels)
            decoderOutputType.GetUINT32(Guids.Attributes.MF_MT_AUDIO_SAMPLES_PER_SECOND, _format.nSamplesPerSec)
            decoderOutputType.GetUINT32(Guids.Attributes.MF_MT_AUDIO_BLOCK_ALIGNMENT, _format.nBlockAlign)
            decoderOutputType.GetUINT32(Guids.Attributes.MF_MT_AUDIO_AVG_BYTES_PER_SECOND, _format.nAvgBytesPerSec)
            decoderOutputType.GetUINT32(Guids.Attributes.MF_MT_AUDIO_BITS_PER_SAMPLE, _format.wBitsPerSample)

            ' Capabilities are set only before the first successful connection.
            If Not _wasConnected Then
                Select Case _params.SourceType
                    Case SmxTypes.AudioSourceTypeEnum.AudioStream
                        hr = _sourceReaderInterface.GetPresentationAttribute(&HFFFFFFFFUI, Guids.Attributes.MF_SOURCE_READER_MEDIASOURCE_CHARACTERISTICS, _mediaSourcePropVar)

                        ' Get the stream characteristics.
                        If hr = ErrorCodes.S_OK Then
                            ' MFMEDIASOURCE_CAN_SEEK
                            _CanSeek = (_mediaSourcePropVar.ulVal And 2UL) = 2UL
                            ' MFMEDIASOURCE_CAN_PAUSE
                            _CanPause = (_mediaSourcePropVar.ulVal And 4UL) = 4UL
                        End If
                    Case SmxTypes.AudioSourceTypeEnum.LineIn
                        _CanSeek = False
                        _CanPause = True
                    Case SmxTypes.AudioSourceTypeEnum.AudioFile
                        _CanSeek = False
                        _CanPause = True
                End Select
            End If

            ' ask the media source for the property store service -> this would be cached by MF for performance

            If _params.SourceType = SmxTypes.AudioSourceTypeEnum.AudioStream Then
                ' This statistics store is what GetStatistics reads; _useStats records whether it
                ' was obtained.
                hr = NativeMethods.MFGetService(_MediaSource, Guids.MFNETSOURCE_STATISTICS_SERVICE, Guids.IID_IPropertyStore, _statisticsStore)
                _useStats = hr = ErrorCodes.S_OK
            End If

            ' Per-connection reset. Pending seeks are dropped, buffering time so far is added to
            ' the total, stale samples are discarded, and the attempt counter restarts so a later
            ' disconnect gets a fresh MaxConnectAttemptCount.
            _seekTo = TimeSpan.FromSeconds(-1)
            TotalTimeBuffering += TimeBuffering
            _bufferingStartTimeUtc = Nothing
            ClearSamples()
            _connectAttempts = 0
            ' Setting this a day ahead keeps HasReachedReadTimeout False until the first sample
            ' arrives.
            _LastSampleArrivalUtc = DateTime.UtcNow.AddDays(1)

            ConnectionState = ISmxSourceReader.ConnectionStateEnum.Connected
        Catch ex As Exception
            ConnectionState = ISmxSourceReader.ConnectionStateEnum.Disconnected
            Throw
        Finally
            SmxMethods.FinalReleaseComObject(decoderOutputType, "mediaType")
            SmxMethods.FinalReleaseComObject(mediaType, "mediaType")
            COM.NativeMethods.PropVariantClear(_mediaSourcePropVar)
            ___BRDebug.ExitMethod2(DebugMode.Normal, "")
        End Try

        ' Returns the last HRESULT stored in hr. For AudioStream that is the result of
        ' MFGetService, which may be a failure even though the reader is connected.
        Return hr
    End Function

    ''' <summary>
    ''' Runs on each transition into Connecting and counts that attempt. A source that was connected
    ''' before raises a reconnect event for every attempt. A first connection raises connect events
    ''' only while the count is within MaxConnectAttemptCount.
    ''' </summary>
    Private Sub OnConnecting()
        _connectStartTimeUtc = DateTime.UtcNow
        _connectAttempts += 1

        Dim msg = If(_wasConnected, "Reconnecting", "Connecting")
        ___BRDebug.EnterMethod2(DebugMode.Normal, $"{msg} to source {_params.OpenPlayerParams.AudioSource} ({_params.SourceType}) attempt {_connectAttempts} of {_params.OpenPlayerParams.MaxConnectAttemptCount}...")

        If _wasConnected Then
            _params.Player.RaiseReconnectStartedEvent(_connectAttempts)
        Else
            If _connectAttempts <= _params.OpenPlayerParams.MaxConnectAttemptCount Then
                _params.Player.RaiseConnectStartedEvent(_connectAttempts)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Reports the opened source to the player, together with the time since OnConnecting began
    ''' this attempt.
    ''' </summary>
    Private Sub OnConnected()
        _wasConnected = True
        _params.Player.OnMFSourceOpened(_MediaSource, DateTime.UtcNow - _connectStartTimeUtc)
        ___BRDebug.Append2(DebugMode.Normal, $"Connected to {_params.OpenPlayerParams.AudioSource}, took {(DateTime.UtcNow - _lastSourceOpenAttemptUtc).TotalMilliseconds}ms")
    End Sub

    ''' <summary>
    ''' Adds the last polled per-connection statistics to the totals and zeroes them before the
    ''' statistics store is released. The per-connection values are only as fresh as the last
    ''' GetStatistics call.
    ''' </summary>
    Private Sub OnDisconnected()
        If _useStats Then
            'Session stats
            With _stats
                .BytesReceivedTotal += .BytesReceived
#Disable Warning BC42016 ' Conversion from 'Decimal' to 'ULong' may lose precision.
                .LostPacketsTotal += .LostPackets
#Enable Warning BC42016 ' Conversion from 'Decimal' to 'ULong' may lose precision.
                .ReceivedPacketsTotal += .ReceivedPackets
            End With
            'Session stats

            'Last connect attempt stats
            _stats.BytesReceived = 0UL
            _stats.ReceivedPackets = 0I
            _stats.LostPackets = 0I
            'Last connect attempt stats
        End If

        CloseSource()
    End Sub

    ''' <summary>
    ''' The status code is not used; every failed read is handled as a disconnect.
    ''' </summary>
    Private Sub OnFailed(ByVal hr As Integer)
        ConnectionState = ISmxSourceReader.ConnectionStateEnum.Disconnected
    End Sub

    ''' <summary>
    ''' The key's format id is fixed here, and GetStatistics changes only its propertyId for each
    ''' read.
    ''' </summary>
    Private Sub InitStatistics()
        _statsKey = New PropertyKey()
        _statsKey.formatId = Guids.MFNETSOURCE_STATISTICS
        _stats = New NetworkSourceStatistics()
    End Sub

    ''' <summary>
    ''' Reads each counter from the statistics store into the shared _stats object, updates
    ''' BufferPercent, and returns that same instance, so callers see later updates through it.
    ''' Returns Nothing while no store has been obtained, for example before connecting or for
    ''' line-in.
    ''' </summary>
    Public Function GetStatistics() As NetworkSourceStatistics Implements ISmxSourceStatistics.GetStatistics
        If _statisticsStore Is Nothing Then
            Return Nothing
        End If

        ' MFNETSOURCE_RECVPACKETS_ID
        _statsKey.propertyId = 0
        _statisticsStore.GetValue(_statsKey, _statsProp)
        _stats.ReceivedPackets = _statsProp.intVal
        COM.NativeMethods.PropVariantClear(_statsProp)

        ' MFNETSOURCE_LOSTPACKETS_ID
        _statsKey.propertyId = 1
        _statisticsStore.GetValue(_statsKey, _statsProp)
        _stats.LostPackets = _statsProp.intVal
        COM.NativeMethods.PropVariantClear(_statsProp)

        ' MFNETSOURCE_AVGBANDWIDTHBPS_ID
        _statsKey.propertyId = 8
        _statisticsStore.GetValue(_statsKey, _statsProp)
        _stats.AverageBandwidth = _statsProp.intVal
        COM.NativeMethods.PropVariantClear(_statsProp)

        ' MFNETSOURCE_BYTESRECEIVED_ID
        _statsKey.propertyId = 9
        _statisticsStore.GetValue(_statsKey, _statsProp)

        ' The byte count is read through Value and converted, whereas the packet counts are read
        ' through intVal.
        _stats.BytesReceived = CULng(_statsProp.Value)

        COM.NativeMethods.PropVariantClear(_statsProp)

        ' MFNETSOURCE_BUFFERPROGRESS_ID
        _statsKey.propertyId = 17
        _statisticsStore.GetValue(_statsKey, _statsProp)
        _stats.BufferProgress = CInt(_statsProp.Value)
        _BufferPercent = _stats.BufferProgress

        Return _stats
    End Function

    Public Sub Start() Implements ISmxSourceReader.Start
        ReadState = ISmxSourceReader.ReadStateEnum.Started
    End Sub

    ''' <summary>
    ''' Stops new read requests and restarts the synthesized timestamps at zero; the connection and
    ''' the queued samples are kept.
    ''' </summary>
    Public Sub [Stop]() Implements ISmxSourceReader.Stop
        ReadState = ISmxSourceReader.ReadStateEnum.Stopped

        _nextSampleTimestamp = TimeSpan.Zero
    End Sub

    Private _BufferPercent As Integer

    Public ReadOnly Property BufferPercent As Integer
        Get
            Return _BufferPercent
        End Get
    End Property

    ''' <summary>
    ''' Line-in returns the next queued sample as soon as one exists. AudioStream applies
    ''' hysteresis: with Min 2 s and Max 10 s, nothing is returned until 10 s is queued, samples
    ''' then flow until the queue falls to 2 s, and flow stops until the queue refills to 10 s.
    ''' Other source types always get Nothing.
    ''' </summary>
    Public Function GetSample() As SmxSampleInfo Implements ISmxSourceReader.GetSample
        Dim result As SmxSampleInfo = Nothing

        If _params.SourceType = SmxTypes.AudioSourceTypeEnum.LineIn Then
            result = _samples.GetNext()
        ElseIf _params.SourceType = SmxTypes.AudioSourceTypeEnum.AudioStream Then
            Dim sample As SmxSampleInfo = Nothing

            SyncLock _BufferIsReadyLock
                If _BufferIsReady Then
                    sample = _samples.GetNext()

                    If _samples.TotalDuration <= MinQueueDuration Then
                        _BufferIsReady = False
                    End If
                End If
            End SyncLock

            result = sample
        End If

        Return result
    End Function

    ''' <summary>
    ''' Returns the head sample without removing it and without the readiness check that GetSample
    ''' applies.
    ''' </summary>
    Public Function PeekSample() As SmxSampleInfo Implements ISmxSourceReader.PeekSample
        Return _samples.PeekNext()
    End Function

    ''' <summary>
    ''' The local queue is cleared first so no stale sample is served while the reader flush runs.
    ''' </summary>
    Public Sub Flush() Implements ISmxSourceReader.Flush
        ClearSamples()
        FlushInternal()
    End Sub

    ''' <summary>
    ''' Runs the flush on a new MTA thread and joins it, so the caller blocks until Flush returns
    ''' and the call is made from the multithreaded apartment whatever the caller's apartment is.
    ''' Errors are only logged. In asynchronous mode the reader reports completion through OnFlush.
    ''' </summary>
    Private Sub FlushInternal()
        If _sourceReaderInterface IsNot Nothing Then
            Dim t = New Thread(Sub()
                                   Try
                                       _sourceReaderInterface.Flush(&HFFFFFFFDUI)
                                       ___BRDebug.Append2(DebugMode.Normal, "Flushed source reader")
                                   Catch ex As Exception
                                       ___BRDebug.Append2(___BRDebug.DebugMode, $"Failed to flush source reader wrapper: {ex.Message}")
                                   End Try
                               End Sub)
            t.SetApartmentState(ApartmentState.MTA)
            t.Start()
            t.Join()
        End If
    End Sub

    ''' <summary>
    ''' Called only from the read thread, after Flush. The target is written into _seekPropVar as
    ''' VT_I8 ticks, _seekPtr is passed, and Guid.Empty selects 100-ns time units. On success the
    ''' synthesized timestamps restart at the target and IsEof is cleared.
    ''' </summary>
    Private Sub SeekInternal()
        ___BRDebug.EnterMethod2(DebugMode.Normal, _seekTo.ToString)

        Try
            _seekPropVar.vt = VarEnum.VT_I8
            _seekPropVar.hVal = _seekTo.Ticks

            _sourceReaderInterface.SetCurrentPosition(Guid.Empty, _seekPtr)
            _nextSampleTimestamp = _seekTo
            IsEof = False
        Catch ex As Exception
            ___BRDebug.AppendException2(ex)
        Finally
            ' Cleared even on failure, so a failed seek is not retried and OnSampleRead resumes
            ' accepting samples.
            _seekTo = TimeSpan.FromSeconds(-1)
            ___BRDebug.ExitMethod2(DebugMode.Normal, "")
        End Try
    End Sub

    ''' <summary>
    ''' Only records the position; the read thread performs the seek on its next pass that is both
    ''' Connected and Started. Always returns True, and a negative position is treated as no pending
    ''' seek.
    ''' </summary>
    Public Function Seek(ByVal position As System.TimeSpan) As Boolean Implements ISmxSourceReader.Seek
        ___BRDebug.Append2(DebugMode.Normal, $"Setting seek position to {position}")
        _seekTo = position

        Return True
    End Function

    Public Sub ClearSamples() Implements ISmxSourceReader.ClearSamples
        _samples?.Clear()
    End Sub

    ''' <summary>
    ''' Runs once; later calls see Closing or Closed and do nothing. The read thread is stopped and
    ''' joined before any COM object it uses is released, and then every object and pointer is
    ''' released and the counters are reset. It ends with Closed and IsEof set.
    ''' </summary>
    Public Sub Close() Implements ISmxSourceReader.Close
        If ConnectionState = ISmxSourceReader.ConnectionStateEnum.Closing Then

        ElseIf ConnectionState = ISmxSourceReader.ConnectionStateEnum.Closed Then

        Else
            ___BRDebug.EnterMethod2(DebugMode.Normal, "")
            ReadState = ISmxSourceReader.ReadStateEnum.Stopped

            ConnectionState = ISmxSourceReader.ConnectionStateEnum.Closing

            ' Closing makes the loop exit on its next pass, and Join waits for that to happen.
            _connectAndReadThread?.Join()

            ' Frees the pinned handle taken in the constructor, after which SeekInternal must not
            ' run.
            _seekPropVarHandle.Free()
            _seekPtr = IntPtr.Zero
            COM.NativeMethods.PropVariantClear(_seekPropVar)
            _seekPropVar = Nothing
            COM.NativeMethods.PropVariantClear(_mediaSourcePropVar)
            _mediaSourcePropVar = Nothing

            CloseSource()
            SmxMethods.FinalReleaseComObject(_outputMediaType, "_outputMediaType")

            If (_deviceAttributes IsNot Nothing) Then
                SmxMethods.FinalReleaseComObject(_deviceAttributes, "_deviceAttributes")
            End If

            ' Releases the references taken by GetComInterfaceForObject in EnsureCallbacks.
            If (_pIMFAsyncCallbackPtr <> IntPtr.Zero) Then
                Marshal.Release(_pIMFAsyncCallbackPtr)
                _pIMFAsyncCallbackPtr = IntPtr.Zero
            End If

            If (_pSourceReaderCallbackPtr <> IntPtr.Zero) Then
                Marshal.Release(_pSourceReaderCallbackPtr)
                _pSourceReaderCallbackPtr = IntPtr.Zero
            End If

            SmxMethods.FinalReleaseComObject(_SourceResolver, "_SourceResolver")
            SmxMethods.FinalReleaseComObject(_pPropertyStore, "_pPropertyStore")
            SmxMethods.FinalReleaseComObject(_MediaSource, "_MediaSource")

            SmxMethods.FinalReleaseComObject(_sourceReaderInterface, "_sourceReaderInterface")

            SmxMethods.FinalReleaseComObject(_pReaderAttributes, "_pReaderAttributes")

            If _useStats Then
                SmxMethods.FinalReleaseComObject(_statisticsStore, "_statisticsStore")
                COM.NativeMethods.PropVariantClear(_statsProp)
                _statsProp = Nothing
            End If

            ' Frees the wrappers left behind because CreateSourceReader disabled eager cleanup.
            Marshal.CleanupUnusedObjectsInCurrentContext()

            If Not _isLineIn Then
                _OpenSourceWaitEvent.Dispose()
            End If

            _totalTimeBuffering = TimeSpan.Zero
            _statsKey = New PropertyKey()
            BufferingState = ISmxSourceReader.BufferingStateEnum.Idle
            _format = Nothing
            _bufferingStartTimeUtc = Nothing
            _connectAttempts = 0
            _connectStartTimeUtc = Nothing
            _lastSourceOpenAttemptUtc = Nothing
            _nextSampleTimestamp = TimeSpan.Zero
            _stats = New NetworkSourceStatistics()
            ConnectionState = ISmxSourceReader.ConnectionStateEnum.Closed
            IsEof = True

            ___BRDebug.ExitMethod2(DebugMode.Normal, "")
            ' Keeps this instance reachable until Close has finished, since native code held
            ' pointers to it until just before this point.
            GC.KeepAlive(Me)
        End If
    End Sub

    ''' <summary>
    ''' Returns the running timestamp and advances it by the sample's duration. With 20 ms samples
    ''' starting at zero, successive calls return 0, 20 and 40 ms. The reader's own llTimestamp is
    ''' not used.
    ''' </summary>
    Private Function GetActualSampleTimestamp(ByVal duration As TimeSpan) As TimeSpan
        Dim timestamp = _nextSampleTimestamp
        _nextSampleTimestamp = timestamp + duration
        Return timestamp
    End Function

    ''' <summary>
    ''' OnSampleRead is called to process every sample delivered by the source Reader Callback.
    ''' hrStatus - S_OK or an error code
    ''' dwStreamIndex - number of the stream
    ''' dwStreamFlags - flags that indicate stream conditions
    ''' llTimestamp - the time stamp of the sample
    ''' pSample - NULL or a pointer to an instance of the sample read
    ''' </summary>
    Private Sub OnSampleRead(ByVal hrStatus As Integer, ByVal dwStreamIndex As UInt32, ByVal dwStreamFlags As MF_SOURCE_READER_FLAG, ByVal llTimestamp As Long, ByVal pSample As IMFSample)
        ' Balances the increment made before ReadSample, whatever the outcome of the read.
        Interlocked.Decrement(_SamplesRequested)

        ' While a seek is pending, samples that were requested before the flush are discarded.
        If _seekTo >= TimeSpan.Zero Then
            Exit Sub
        End If


        ' For AudioStream, end of stream is handled as a disconnect so the read loop can
        ' reconnect. For line-in it sets IsEof, and the status is forced to success so the final
        ' callback, possibly without a sample, is still queued with its flags.
        If (dwStreamFlags And MF_SOURCE_READER_FLAG.MF_SOURCE_READERF_ENDOFSTREAM) = MF_SOURCE_READER_FLAG.MF_SOURCE_READERF_ENDOFSTREAM Then
            If Not IsEof Then
                ___BRDebug.Append2(DebugMode.Normal, "End of audio source detected")
            End If

            Select Case _params.SourceType
                Case SmxTypes.AudioSourceTypeEnum.AudioStream
                    ConnectionState = ISmxSourceReader.ConnectionStateEnum.Disconnected
                    Exit Sub
                Case SmxTypes.AudioSourceTypeEnum.LineIn
                    IsEof = True
            End Select
            hrStatus = ErrorCodes.S_OK
        End If


        If hrStatus = ErrorCodes.S_OK Then

            ' Only a callback that carries a sample refreshes the read-timeout clock and supplies
            ' a duration; a callback without one is queued with zero duration.
            If pSample IsNot Nothing Then
                _LastSampleArrivalUtc = DateTime.UtcNow

                pSample.GetSampleDuration(_SampleDurationLong)
                _sampleDuration = TimeSpan.FromTicks(_SampleDurationLong)
            Else
                _sampleDuration = TimeSpan.Zero
            End If

            Dim sample = New SmxSampleInfo(hrStatus, dwStreamFlags, pSample, GetActualSampleTimestamp(_sampleDuration), _sampleDuration)
            sample.DataType = SmxSampleInfo.DataTypeEnum.MFSample

            _samples.Add(sample)

            Select Case _params.SourceType
                Case SmxTypes.AudioSourceTypeEnum.AudioStream
                    SyncLock _BufferIsReadyLock
                        ' Reaching MaxQueueDuration releases the queue to GetSample. The lock
                        ' pairs with GetSample's check-and-clear of the same flag.
                        If _samples.TotalDuration >= MaxQueueDuration Then
                            _BufferIsReady = True
                        End If
                    End SyncLock

                Case SmxTypes.AudioSourceTypeEnum.LineIn
                    _BufferIsReady = True
            End Select
        ElseIf (hrStatus <> ErrorCodes.S_OK OrElse ((dwStreamFlags And MF_SOURCE_READER_FLAG.MF_SOURCE_READERF_ERROR) = MF_SOURCE_READER_FLAG.MF_SOURCE_READERF_ERROR)) Then
            SmxMethods.FinalReleaseComObject(pSample, "pSample")
            OnFailed(hrStatus)
        End If
    End Sub

    ''' <summary>
    ''' Media Foundation calls this on its worker thread when each ReadSample request completes.
    ''' </summary>
    Public Sub OnReadSample(ByVal hrStatus As Integer, ByVal dwStreamIndex As UInt32, ByVal dwStreamFlags As MF_SOURCE_READER_FLAG, ByVal llTimestamp As Long, ByVal pSample As IMFSample) Implements IMFSourceReaderCallback.OnReadSample, IMFSourceReaderCallback2.OnReadSample
        OnSampleRead(hrStatus, dwStreamIndex, dwStreamFlags, llTimestamp, pSample)
    End Sub

    ''' <summary>
    ''' Called when the reader's asynchronous flush completes. Clearing again drops anything queued
    ''' between Flush's own clear and this completion.
    ''' </summary>
    Public Sub OnFlush(ByVal dwStreamIndex As UInteger) Implements IMFSourceReaderCallback.OnFlush, IMFSourceReaderCallback2.OnFlush
        ClearSamples()
    End Sub

    ''' <summary>
    ''' OnEvent is the final method called when a media event occurs.
    ''' dwStreamIndex - the stream index associated with the event
    ''' pEvent - additional information about the event
    ''' </summary>
    Public Sub OnEvent(ByVal dwStreamIndex As UInteger, <MarshalAs(UnmanagedType.Interface), [In]> pEvent As IMFMediaEvent) Implements IMFSourceReaderCallback.OnEvent, IMFSourceReaderCallback2.OnEvent
        ' Errors while handling an event are logged rather than thrown, because this method is
        ' called from native code. The status text comes from the message Win32Exception looks up
        ' for the HRESULT.
        Dim eventType As MediaEventType
        Dim hrStatus As Integer = ErrorCodes.S_OK
        Dim statusMessage As String = ""

        Try
            pEvent.GetType(eventType)
            pEvent.GetStatus(hrStatus)

            If hrStatus <> ErrorCodes.S_OK Then
                statusMessage = New Win32Exception(hrStatus).Message
                ___BRDebug.Append2(DebugMode.Normal, $"Source Reader Event: 0x{hrStatus:X8} {statusMessage}")
            End If

            Select Case eventType
                ' MEError only notifies the player; the connection state is left to the read path.
                Case MediaEventType.MEError
                    ___BRDebug.EnterMethod2(DebugMode.Normal, $" Player ({_params.Player.PlayerNumber}) event: {eventType} status: 0x{hrStatus:X8} message: {statusMessage}")

                    _params.Player.RaiseConnectFailedEvent()

                Case MediaEventType.MEBufferingStarted
                    BufferingState = ISmxSourceReader.BufferingStateEnum.Buffering
                Case MediaEventType.MEBufferingStopped
                    BufferingState = ISmxSourceReader.BufferingStateEnum.Idle
                Case MediaEventType.MEConnectStart
                    ___BRDebug.EnterMethod2(DebugMode.Normal, $" Player ({_params.Player.PlayerNumber}) event: {eventType} status: 0x{hrStatus:X8} message: {statusMessage}")

                Case MediaEventType.MEConnectEnd
                    ___BRDebug.EnterMethod2(DebugMode.Normal, $" Player ({_params.Player.PlayerNumber}) event: {eventType} status: 0x{hrStatus:X8} message: {statusMessage}")

                Case MediaEventType.MESourceMetadataChanged
                    ___BRDebug.EnterMethod2(DebugMode.Normal, $" Player ({_params.Player.PlayerNumber}) event: {eventType} status: 0x{hrStatus:X8} message: {statusMessage}")
                    ' Metadata is fetched only when it is enabled both globally and for this open;
                    ' OpenSource turns it off for line-in.
                    If Smx.EnableMfStreamMetadata AndAlso _params.OpenPlayerParams.ReadMetadata Then
                        _params.Player.AcquireMetadataAsync()
                    End If


                Case MediaEventType.MESourceSeeked
                    ___BRDebug.EnterMethod2(DebugMode.Normal, $" Player ({_params.Player.PlayerNumber}) event: {eventType} status: 0x{hrStatus:X8} message: {statusMessage}")

                Case MediaEventType.MESourceStarted

            End Select
        Catch ex As Exception
            ___BRDebug.Append($"EXCEPTION: Source Reader Event: 0x{ex.HResult.ToString("X8")} {ex.Message}", DebugMode.Normal, CType(0, DebugIndent))
        End Try
    End Sub

    Private Sub IMFSourceReaderCallback2_OnStreamError(dwStreamIndex As UInteger, hrStatus As Integer) Implements IMFSourceReaderCallback2.OnStreamError
    End Sub

    Private Sub IMFSourceReaderCallback2_OnTransformChange() Implements IMFSourceReaderCallback2.OnTransformChange
    End Sub

#Region "IMFAsyncCallback"

    ''' <summary>
    ''' Returning E_NOTIMPL tells Media Foundation to use its default flags and work queue for
    ''' Invoke.
    ''' </summary>
    Private Function GetParameters(ByRef pdwFlags As UIntPtr, ByRef pdwQueue As UIntPtr) As Integer Implements IMFAsyncCallback.GetParameters
        pdwFlags = UIntPtr.Zero
        pdwQueue = UIntPtr.Zero
        ' E_NOTIMPL
        Return &H80004001
    End Function

    ''' <summary>
    ''' Completion of BeginCreateObjectFromURL, run on a Media Foundation thread. Any failure is
    ''' logged and leaves _MediaSource as it was. On every path, Finally signals
    ''' _OpenSourceWaitEvent so OpenSource stops waiting.
    ''' </summary>
    Private Sub Invoke(pAsyncResult As IMFAsyncResult) Implements IMFAsyncCallback.Invoke
        ___BRDebug.EnterMethod2(___BRDebug.DebugMode, $"({_params.Player.PlayerNumber})")

        If pAsyncResult Is Nothing Then
            ___BRDebug.ExitMethod2(DebugMode.Normal, "No async result")
            Exit Sub
        End If

        Try
            ' A failed resolution status becomes an exception here, so the Catch block logs it.
            Marshal.ThrowExceptionForHR(pAsyncResult.GetStatus(), New IntPtr(-1))

            If _SourceResolver IsNot Nothing Then

                Dim objType As Integer
                Dim source As Object = Nothing

                Marshal.ThrowExceptionForHR(_SourceResolver.EndCreateObjectFromURL(pAsyncResult, objType, source), New IntPtr(-1))

                ' MF_OBJECT_MEDIASOURCE
                If objType = 0 Then
                    ___BRDebug.Append2(DebugMode.Normal, "Created Media Source from audio source")

                    ' The cast object becomes the media source that CreateSourceReader wraps;
                    ' other object types are ignored.
                    _MediaSource = DirectCast(source, IMFMediaSource)
                End If
            End If
        Catch ex As Exception
            Dim exWin32 = New Win32Exception(ex.HResult)
            ___BRDebug.Append2(___BRDebug.DebugMode, $"ERROR: IMFAsyncCallback::Invoke: Failed to connect to source ({_params.OpenPlayerParams.AudioSource}): {exWin32.Message}")
        Finally
            SmxMethods.FinalReleaseComObject(pAsyncResult, "pAsyncResult")
            ' Signalled last, after the media source is stored, so OpenSource sees that source
            ' once its wait returns.
            _OpenSourceWaitEvent.Set()
        End Try

        ___BRDebug.ExitMethod2(___BRDebug.DebugMode, $"({_params.Player.PlayerNumber})")
    End Sub

#End Region

#Region "IDisposable Support"

    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' Close does the release work, and then the samples collection and the wait event are
        ' disposed. The event is Nothing for line-in, which is why the call is null-conditional.
        If Not Me.disposedValue Then
            If disposing Then
                Close()
                _samples?.Dispose()

                _OpenSourceWaitEvent?.Dispose()
            End If
        End If
        Me.disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
    End Sub
#End Region

End Class
