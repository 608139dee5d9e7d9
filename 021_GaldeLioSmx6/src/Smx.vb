Option Explicit On
Imports System.Runtime.InteropServices
Imports GaldeLio.Smx6.MediaFoundation
Imports Microsoft.Win32

''' <summary>
''' Provides a managed interface to the functionality in the Native Smx5 library.
''' </summary>
Public Class Smx
    ''' <summary>
    ''' Defines the event log application source to identify messages in the Win32 event log.
    ''' </summary>
    Friend Const EventLogId = 350

    Public Shared Property EnableEventLogging As Boolean = True

#Region "Properties"

    Public Const MinLoopRepeats As UInteger = 1
    Public Const MaxPlayers As UInteger = 64
    Public Const MaxDevices As UInteger = 200

    ''' <summary>
    ''' A shared instance of the multimedia device enumerator class.
    ''' </summary>
    Friend Shared Property MMDeviceEnumerator As IMMDeviceEnumerator
    ''' <summary>
    ''' Returns the playback sample rate for the engine, as set during library initialisation. Currently only 
    ''' 44100 and 48000 are supported values. This will be used both as the <b>SourceSampleRate</b> and the 
    ''' <b>TargetSampleRate</b> for the engine.
    ''' </summary>
    Friend Shared Property EngineSampleRate As UInteger = 44100

    Public Shared Property MaxLoopRepeats As UInteger = 1000000
    Public Shared Property OpenTimeout As TimeSpan = TimeSpan.FromSeconds(20)
    ''' <summary>
    ''' see SRS-SMX-957 (to handle timing quirk of breaking out early between sections).
    ''' </summary>
    Public Shared Property MinLoopDuration As TimeSpan = TimeSpan.FromSeconds(1)
    Public Shared Property MaxLoopDuration As TimeSpan = TimeSpan.FromHours(1)
    Public Shared Property MinLoopStart As TimeSpan = TimeSpan.Zero
    ''' <summary>
    ''' TimeSpan is a value type, so this copies MinLoopDuration once at type initialisation. A
    ''' later change to MinLoopDuration, including the registry override, does not carry over to
    ''' this property.
    ''' </summary>
    Public Shared Property MinLoopEndBeforeAudioEnd As TimeSpan = MinLoopDuration
    Public Shared Property MaxSeekBeforeAudioEnd As TimeSpan = TimeSpan.FromSeconds(0.5)
    Public Shared Property MaxLoops As Integer = 32
    Public Shared Property MaxQueueDuration As TimeSpan = TimeSpan.FromSeconds(8)
    Public Shared Property MinNetworkQueueDuration As TimeSpan = TimeSpan.FromSeconds(4)
    Friend Shared Property SilenceFlushDuration As TimeSpan = TimeSpan.FromMilliseconds(50)
    Friend Shared Property PostRenderWait As TimeSpan = TimeSpan.Zero

    Friend Shared Property NetworkReadTimeout As TimeSpan = TimeSpan.FromSeconds(16)

    Private Shared _AudioClientBufferSize As TimeSpan = TimeSpan.FromSeconds(1)
    ''' <summary>
    ''' There is no validation, so any TimeSpan, including zero or negative, is stored as given.
    ''' </summary>
    Public Shared Property AudioClientBufferSize As TimeSpan
        Get
            Return _AudioClientBufferSize
        End Get
        Set(value As TimeSpan)
            _AudioClientBufferSize = value
        End Set
    End Property

    Friend Shared Property UseMMCSS As Boolean = True
    Friend Shared Property MMCSSClassName As String = "Audio"

    Friend Shared Property StarvationThreshold As TimeSpan = TimeSpan.FromSeconds(20)

    Public Shared Property EnableMfStreamMetadata As Boolean = True

    Friend Shared Property MFNETSOURCE_AUTORECONNECTLIMIT As Integer = 5
    ''' <summary>
    ''' This is copied from MaxQueueDuration (8 s) at type initialisation. A registry override of
    ''' MaxQueueDuration does not change it; it needs its own override.
    ''' </summary>
    Friend Shared Property MFNETSOURCE_BUFFERINGTIME As TimeSpan = MaxQueueDuration
    ''' <summary>
    ''' 0.5 minutes gives 30000 ms.
    ''' </summary>
    Friend Shared Property MFNETSOURCE_MAXBUFFERTIMEMS As Integer = CInt(TimeSpan.FromMinutes(0.5).TotalMilliseconds)
    Friend Shared Property MFNETSOURCE_ENABLE_PRIVATEMODE As Boolean = True
    Friend Shared Property MFNETSOURCE_THINNINGENABLED As Boolean = False
    Friend Shared Property MFNETSOURCE_CACHEENABLED As Boolean = False
#End Region

    ''' <summary>
    ''' Initialises the Native Smx5 library and prepares it for playback or capture. Unless explicitly 
    ''' initialised using a sample rate of 48,000Hz, it is initialised by default for a 44,100Hz playback 
    ''' engine.
    ''' </summary>
    ''' <returns></returns>
    Public Shared Function InitialiseLibrary(ByVal debugMode As DebugMode, Optional ByVal sampleRate As UInteger = 44100) As Integer
        ' An unsupported rate throws before any state changes, so EngineSampleRate and the debug
        ' settings stay as they were.
        Select Case sampleRate
            Case 44100, 48000
                EngineSampleRate = sampleRate
            Case Else
                Throw New ArgumentException("Smx only supports running at 44.1KHz or 48KHz.")
        End Select

        ' Any mode other than Configuration or Verbose switches logging off instead of
        ' initialising it.
        Select Case debugMode
            Case DebugMode.Configuration
                Call ___BRDebug.InitDebug("", Environment.GetCommandLineArgs().ToList(), DebugMode.Configuration, Nothing, False)
            Case DebugMode.Verbose
                Call ___BRDebug.InitDebug("", Environment.GetCommandLineArgs().ToList(), DebugMode.Verbose, Nothing, False)
            Case Else
                ___BRDebug.DebugMode = DebugMode.None
        End Select

        ' The sample rate and debug mode above are applied even on a repeated call. Only the Media
        ' Foundation startup, the overrides and device enumeration are skipped, and 0 is returned.
        If IsInitialised Then Return 0

        Call ___BRDebug.EnterMethod()
        ' A failure before MFStartup returns leaves hr at -1, so the Finally block marks the
        ' library as not initialised.
        Dim hr As Integer = -1
        Try
            ' MF_VERSION, MFSTARTUP_FULL
            hr = NativeMethods.MFStartup(&H20070, 0UI)
            Marshal.ThrowExceptionForHR(hr)

            ' One enumerator is shared for the library's lifetime. It is created here and released
            ' in TerminateLibrary.
            MMDeviceEnumerator = CType(New MediaFoundation.MMDeviceEnumerator, IMMDeviceEnumerator)
            ReadOverrides()
        Catch ex As Exception
            ' The exception is rethrown after logging, but the Finally block still runs first.
            ' A step that fails after MFStartup shuts Media Foundation down again and resets hr,
            ' so no devices are enumerated.
            Call ___BRDebug.AppendException2(ex)
            If hr = 0 Then
                NativeMethods.MFShutdown()
                hr = -1
            End If
            Throw
        Finally
            ' hr is 0 only when MFStartup succeeded and every later step completed, so the flag
            ' stays False when an exception propagates.
            _isInitialised = hr = 0
            If _isInitialised Then

                '' Enumerate our devices
                Try
                    SmxDeviceEnumerator.EnumerateDevices(DeviceTypeEnum.Render)
                Catch ex As Exception
                    Call ___BRDebug.AppendException2(ex)
                End Try
                Try
                    SmxDeviceEnumerator.EnumerateDevices(DeviceTypeEnum.Capture)
                Catch ex As Exception
                    Call ___BRDebug.AppendException2(ex)
                End Try

            End If
            Call ___BRDebug.ExitMethod()
        End Try

        ' This is the raw MFStartup result (0 on success). It is not one of the Errors codes,
        ' where success is SMX5_OK = 1000.
        Return hr
    End Function

    ''' <summary>
    ''' Release any resources held by the native library and restores the state of the audio engine. Typically 
    ''' this should only need to be called once when the host application wants to unregister the plug-in. 
    ''' Upon return, the library will be ready to reinitialise using the <b>InitialiseLibrary</b> method of this 
    ''' class at a later date should it be required.
    ''' </summary>
    ''' <returns></returns>
    Public Shared Function TerminateLibrary() As Integer
        ' If the library was never initialised, this returns 0 without calling MFShutdown.
        If Not IsInitialised Then Return 0

        Call ___BRDebug.EnterMethod()

        ' hr starts non-zero so that an exception thrown before MFShutdown runs leaves the library
        ' marked as initialised.
        Dim hr As Integer = 1
        Try
            ' Release system level resources
            SmxMethods.FinalReleaseComObject(MMDeviceEnumerator, NameOf(MMDeviceEnumerator))

            hr = NativeMethods.MFShutdown()
            Marshal.ThrowExceptionForHR(hr)
        Catch ex As Exception
            Call ___BRDebug.AppendException2(ex)
            Throw
        Finally
            ' The flag clears only when MFShutdown returned 0. Any other result, or an exception
            ' before the call, keeps IsInitialised True.
            _isInitialised = hr <> 0
            Call ___BRDebug.ExitMethod()
        End Try

        Return hr
    End Function

    Private Shared _isInitialised As Boolean = False

    Public Shared ReadOnly Property IsInitialised As Boolean
        Get
            Return _isInitialised
        End Get
    End Property

    ''' <summary>
    ''' Allows a set of variables to be set via registry values of 
    ''' HKEY_LOCAL_MACHINE\Software\GaldeLio\Smx5. If any values have been provided that match any of those
    ''' for which an override is possible, it is converted to the correct type and the variable is set with this
    ''' new value. The resulting configuration is written to the debug log.
    ''' </summary>
    Private Shared Sub ReadOverrides()
        Call ___BRDebug.EnterMethod()

        Try
            ' The key is opened read-only. When it is absent, every setting keeps its current
            ' value and the configuration is still logged.
            Using regKey As RegistryKey = My.Computer.Registry.LocalMachine.OpenSubKey("SOFTWARE\GaldeLio\Smx5", False)
                If regKey IsNot Nothing Then
                    ' load timespan overrides
                    Dim timeSpanVal As TimeSpan

                    ' get timespan overrides
                    Dim maxLoopDurationString As String = regKey.GetValue(NameOf(MaxLoopDuration), MaxLoopDuration).ToString()
                    ' TimeSpan.TryParse sets its output to TimeSpan.Zero when parsing fails, so the
                    ' value is only taken on success and an unreadable registry value keeps the
                    ' default. The same holds for every TimeSpan override below.
                    If TimeSpan.TryParse(maxLoopDurationString, timeSpanVal) Then MaxLoopDuration = timeSpanVal

                    ' get MaxLoops override
                    Dim MaxLoopsString As String = CStr(regKey.GetValue(NameOf(MaxLoops), MaxLoops))
                    Dim maxLoopsVal As Integer
                    ' Integer.TryParse sets its output to 0 on failure, so the value is only taken
                    ' on success and an unparsable value keeps the default. The same holds for the
                    ' Integer overrides below.
                    If Integer.TryParse(MaxLoopsString, maxLoopsVal) Then MaxLoops = maxLoopsVal

                    ' get MaxLoopRepeats override
                    Dim maxLoopRepeatsString As String = CStr(regKey.GetValue(NameOf(MaxLoopRepeats), MaxLoopRepeats))
                    maxLoopsVal = CInt(MaxLoopRepeats)
                    If Not Integer.TryParse(maxLoopRepeatsString, maxLoopsVal) Then maxLoopsVal = CInt(MaxLoopRepeats)
                    ' A negative registry value makes CUInt throw OverflowException. The outer
                    ' Catch then skips every override after this one and the configuration log as
                    ' well. Values above Integer.MaxValue fail the parse and keep the default.
                    MaxLoopRepeats = CUInt(maxLoopsVal)

                    ' get timespan overrides
                    Dim maxQueueDurationString As String = regKey.GetValue(NameOf(MaxQueueDuration), MaxQueueDuration).ToString()
                    If TimeSpan.TryParse(maxQueueDurationString, timeSpanVal) Then MaxQueueDuration = timeSpanVal

                    'MinNetworkQueueDuration
                    Dim mnqdString As String = regKey.GetValue(NameOf(MinNetworkQueueDuration), MinNetworkQueueDuration).ToString()
                    If TimeSpan.TryParse(mnqdString, timeSpanVal) Then MinNetworkQueueDuration = timeSpanVal

                    ' get timespan overrides
                    Dim MinLoopDurationString As String = regKey.GetValue(NameOf(MinLoopDuration), MinLoopDuration).ToString()
                    If TimeSpan.TryParse(MinLoopDurationString, timeSpanVal) Then MinLoopDuration = timeSpanVal

                    Dim strMinLoopEndBeforeAudioEnd As String = regKey.GetValue(NameOf(MinLoopEndBeforeAudioEnd), MinLoopEndBeforeAudioEnd).ToString()
                    If TimeSpan.TryParse(strMinLoopEndBeforeAudioEnd, timeSpanVal) Then MinLoopEndBeforeAudioEnd = timeSpanVal

                    Dim strMinLoopStart As String = regKey.GetValue(NameOf(MinLoopStart), MinLoopStart).ToString()
                    If TimeSpan.TryParse(strMinLoopStart, timeSpanVal) Then MinLoopStart = timeSpanVal

                    Dim strMaxSeekBeforeAudioEnd As String = regKey.GetValue(NameOf(MaxSeekBeforeAudioEnd), MaxSeekBeforeAudioEnd).ToString()
                    If TimeSpan.TryParse(strMaxSeekBeforeAudioEnd, timeSpanVal) Then MaxSeekBeforeAudioEnd = timeSpanVal

                    Dim openTimeoutString As String = regKey.GetValue(NameOf(OpenTimeout), OpenTimeout).ToString()
                    If TimeSpan.TryParse(openTimeoutString, timeSpanVal) Then OpenTimeout = timeSpanVal

                    ' get timout overrides
                    Dim silenceFlushDurationString As String = regKey.GetValue(NameOf(SilenceFlushDuration), SilenceFlushDuration).ToString()
                    If TimeSpan.TryParse(silenceFlushDurationString, timeSpanVal) Then SilenceFlushDuration = timeSpanVal

                    ' get timout overrides
                    Dim postRenderWaitDurationString As String = regKey.GetValue(NameOf(PostRenderWait), PostRenderWait).ToString()
                    If TimeSpan.TryParse(postRenderWaitDurationString, timeSpanVal) Then PostRenderWait = timeSpanVal

                    'AudioClientBufferDuration
                    Dim audioClientBufferDurationString As String = regKey.GetValue(NameOf(AudioClientBufferSize), AudioClientBufferSize).ToString()
                    If TimeSpan.TryParse(audioClientBufferDurationString, timeSpanVal) Then AudioClientBufferSize = timeSpanVal

                    Dim useMMCSSValString As String = CStr(regKey.GetValue(NameOf(UseMMCSS), UseMMCSS))
                    Dim useMMCSSVal As Boolean
                    ' Boolean.TryParse sets its output to False on failure, so the value is only
                    ' taken on success and an unparsable string keeps the default.
                    If Boolean.TryParse(useMMCSSValString, useMMCSSVal) Then UseMMCSS = useMMCSSVal

                    ' This is used as read, with no parsing. Whatever string the registry holds
                    ' replaces the class name.
                    MMCSSClassName = CStr(regKey.GetValue(NameOf(MMCSSClassName), MMCSSClassName))

                    Dim strStarvationThreshold As String = regKey.GetValue(NameOf(StarvationThreshold), StarvationThreshold).ToString()
                    If TimeSpan.TryParse(strStarvationThreshold, timeSpanVal) Then StarvationThreshold = timeSpanVal

                    Dim strEnableMfStreamMetadata As String = CStr(regKey.GetValue(NameOf(EnableMfStreamMetadata), EnableMfStreamMetadata))
                    Dim EnableMfStreamMetadataVal As Boolean
                    If Boolean.TryParse(strEnableMfStreamMetadata, EnableMfStreamMetadataVal) Then EnableMfStreamMetadata = EnableMfStreamMetadataVal

                    'MFNETSOURCE_AUTORECONNECTLIMIT
                    Dim Str_MFNETSOURCE_AUTORECONNECTLIMIT As String = CStr(regKey.GetValue(NameOf(MFNETSOURCE_AUTORECONNECTLIMIT), MFNETSOURCE_AUTORECONNECTLIMIT))
                    Dim Int_MFNETSOURCE_AUTORECONNECTLIMIT As Integer
                    If Integer.TryParse(Str_MFNETSOURCE_AUTORECONNECTLIMIT, Int_MFNETSOURCE_AUTORECONNECTLIMIT) Then MFNETSOURCE_AUTORECONNECTLIMIT = Int_MFNETSOURCE_AUTORECONNECTLIMIT

                    'MFNETSOURCE_BUFFERINGTIME
                    Dim Str_MFNETSOURCE_BUFFERINGTIME As String = regKey.GetValue(NameOf(MFNETSOURCE_BUFFERINGTIME), MFNETSOURCE_BUFFERINGTIME).ToString()
                    If TimeSpan.TryParse(Str_MFNETSOURCE_BUFFERINGTIME, timeSpanVal) Then MFNETSOURCE_BUFFERINGTIME = timeSpanVal

                    'MFNETSOURCE_MAXBUFFERTIMEMS
                    Dim Str_MFNETSOURCE_MAXBUFFERTIMEMS As String = CStr(regKey.GetValue(NameOf(MFNETSOURCE_MAXBUFFERTIMEMS), MFNETSOURCE_MAXBUFFERTIMEMS))
                    Dim Int_MFNETSOURCE_MAXBUFFERTIMEMS As Integer
                    If Integer.TryParse(Str_MFNETSOURCE_MAXBUFFERTIMEMS, Int_MFNETSOURCE_MAXBUFFERTIMEMS) Then MFNETSOURCE_MAXBUFFERTIMEMS = Int_MFNETSOURCE_MAXBUFFERTIMEMS

                    'MFNETSOURCE_ENABLE_PRIVATEMODE
                    Dim Str_MFNETSOURCE_ENABLE_PRIVATEMODE As String = CStr(regKey.GetValue(NameOf(MFNETSOURCE_ENABLE_PRIVATEMODE), MFNETSOURCE_ENABLE_PRIVATEMODE))
                    Dim Bool_MFNETSOURCE_ENABLE_PRIVATEMODE As Boolean
                    If Boolean.TryParse(Str_MFNETSOURCE_ENABLE_PRIVATEMODE, Bool_MFNETSOURCE_ENABLE_PRIVATEMODE) Then MFNETSOURCE_ENABLE_PRIVATEMODE = Bool_MFNETSOURCE_ENABLE_PRIVATEMODE

                    'MFNETSOURCE_THINNINGENABLED
                    Dim Str_MFNETSOURCE_THINNINGENABLED As String = CStr(regKey.GetValue(NameOf(MFNETSOURCE_THINNINGENABLED), MFNETSOURCE_THINNINGENABLED))
                    Dim Bool_MFNETSOURCE_THINNINGENABLED As Boolean
                    If Boolean.TryParse(Str_MFNETSOURCE_THINNINGENABLED, Bool_MFNETSOURCE_THINNINGENABLED) Then MFNETSOURCE_THINNINGENABLED = Bool_MFNETSOURCE_THINNINGENABLED

                    ' last but not least...
                    Dim NetworkReadTimeoutString As String = regKey.GetValue(NameOf(NetworkReadTimeout), NetworkReadTimeout).ToString()
                    If TimeSpan.TryParse(NetworkReadTimeoutString, timeSpanVal) Then NetworkReadTimeout = timeSpanVal
                End If
            End Using

            ' This is built from the final values, so the log shows the effective configuration
            ' whether or not overrides were found.
            Dim ListStringsFromProperties As New List(Of String)
            With ListStringsFromProperties
                .Add($"MaxLoopDuration: {MaxLoopDuration.ToString()}")
                .Add($"MaxLoops: {MaxLoops}")
                .Add($"MaxLoopRepeats: {MaxLoopRepeats}")
                .Add($"MaxQueueDuration: {MaxQueueDuration.ToString()}")
                .Add($"MinNetworkQueueDuration: {MinNetworkQueueDuration.ToString()}")
                .Add($"MinLoopDuration: {MinLoopDuration.ToString()}")
                .Add($"MinLoopEndBeforeAudioEnd: {MinLoopEndBeforeAudioEnd.ToString()}")
                .Add($"MinLoopStart: {MinLoopStart.ToString()}")
                .Add($"MaxSeekBeforeAudioEnd: {MaxSeekBeforeAudioEnd.ToString()}")
                .Add($"OpenTimeout: {OpenTimeout.ToString()}")
                .Add($"SilenceFlushDuration: {SilenceFlushDuration.ToString()}")
                .Add($"PostRenderWait: {PostRenderWait.ToString()}")
                .Add($"AudioClientBufferSize: {AudioClientBufferSize.ToString()}")
                .Add($"UseMMCSS: {UseMMCSS}")
                .Add($"MMCSSClassName: {MMCSSClassName}")
                .Add($"StarvationThreshold: {StarvationThreshold.ToString()}")
                .Add($"EnableMfStreamMetadata: {EnableMfStreamMetadata}")
                .Add($"MFNETSOURCE_AUTORECONNECTLIMIT: {MFNETSOURCE_AUTORECONNECTLIMIT}")
                .Add($"MFNETSOURCE_BUFFERINGTIME: {MFNETSOURCE_BUFFERINGTIME.ToString()}")
                .Add($"MFNETSOURCE_MAXBUFFERTIMEMS: {MFNETSOURCE_MAXBUFFERTIMEMS}")
                .Add($"MFNETSOURCE_ENABLE_PRIVATEMODE: {MFNETSOURCE_ENABLE_PRIVATEMODE}")
                .Add($"MFNETSOURCE_THINNINGENABLED: {MFNETSOURCE_THINNINGENABLED}")
                .Add($"NetworkReadTimeout: {NetworkReadTimeout.ToString()}")
            End With
            Call ___BRDebug.Append2(DebugMode.Configuration, "Configuration: " & Join(ListStringsFromProperties.ToArray, Environment.NewLine))
        Catch ex As Exception
            Call ___BRDebug.AppendException2(ex)
        Finally
            Call ___BRDebug.ExitMethod()
        End Try

    End Sub

    ''' <summary>
    ''' Library error codes are SMX5_E_BASE plus an offset, so SMX5_OK is 1000, not 0.
    ''' SMX5_E_TIMEOUT does not follow the base.
    ''' </summary>
    Public Class Errors
        Private Const SMX5_E_BASE As Integer = 1000
        Public Const SMX5_OK As Integer = SMX5_E_BASE + 0
        Public Const SMX5_E_NOT_UNLOCKED As Integer = SMX5_E_BASE + 1

        ''' <summary>
        ''' A player configuration change was attempted but ignored because we are in "Safe Mode".
        ''' </summary>
        Public Const SMX5_E_INVALID_IN_SAFEMODE As Integer = SMX5_E_BASE + 2
        Public Const SMX5_E_UNEXPECTED As Integer = SMX5_E_BASE + 3
        Public Const SMX5_E_MF_E_BAD_STARTUP_VERSION As Integer = SMX5_E_BASE + 4
        Public Const SMX5_E_INVALID_KEY As Integer = SMX5_E_BASE + 5
        Public Const SMX5_E_INVALID_PATH As Integer = SMX5_E_BASE + 6
        Public Const SMX5_E_NO_MORE_PLAYERS As Integer = SMX5_E_BASE + 7
        Public Const SMX5_E_INVALID_PLAYER As Integer = SMX5_E_BASE + 8
        Public Const SMX5_E_PLAYER_NOT_INITIALISED As Integer = SMX5_E_BASE + 9
        Public Const SMX5_E_ALREADY_INITIALISED As Integer = SMX5_E_BASE + 10
        Public Const SMX5_E_INVALID_STATE As Integer = SMX5_E_BASE + 11
        Public Const SMX5_E_PLAYER_TERMINATED As Integer = SMX5_E_BASE + 12
        Public Const SMX5_E_PLAYER_CLOSED As Integer = SMX5_E_BASE + 13
        Public Const SMX5_E_PLAYER_CUED As Integer = SMX5_E_BASE + 14
        Public Const SMX5_E_PLAYER_STOPPED As Integer = SMX5_E_BASE + 15
        Public Const SMX5_E_PLAYER_PAUSED As Integer = SMX5_E_BASE + 16
        Public Const SMX5_E_LIBRARY_NOT_INITIALISED As Integer = SMX5_E_BASE + 17
        Public Const SMX5_E_NO_DEVICES As Integer = SMX5_E_BASE + 18
        Public Const SMX5_E_INVALID_DEVICE As Integer = SMX5_E_BASE + 19
        Public Const SMX5_E_DEVICE_STATE_INVALID As Integer = SMX5_E_BASE + 20
        Public Const SMX5_E_CHANNELS_NOT_AVAILABLE As Integer = SMX5_E_BASE + 22
        Public Const SMX5_E_HARDWARE_FORMAT As Integer = SMX5_E_BASE + 23
        Public Const SMX5_E_UNSUPPORTED_ARRAY_FORMAT As Integer = SMX5_E_BASE + 24
        Public Const SMX5_E_NO_DATA As Integer = SMX5_E_BASE + 25
        Public Const SMX5_E_BUFFER_TOO_SMALL As Integer = SMX5_E_BASE + 26
        Public Const SMX5_E_TOO_MANY_LOOPS As Integer = SMX5_E_BASE + 27
        Public Const SMX5_E_LOOP_DURATION_TOO_SMALL As Integer = SMX5_E_BASE + 28
        Public Const SMX5_E_LOOP_DURATION_TOO_LONG As Integer = SMX5_E_BASE + 29
        Public Const SMX5_E_LOOP_INVALID_CONTEXT As Integer = SMX5_E_BASE + 30
        Public Const SMX5_E_LOOP_OVERLAP_NOT_ALLOWED As Integer = SMX5_E_BASE + 31
        Public Const SMX5_E_LOOP_PARAM_OUT_OF_BOUNDS As Integer = SMX5_E_BASE + 32
        Public Const SMX5_E_BAD_POSITION As Integer = SMX5_E_BASE + 33
        Public Const SMX5_E_INVALID_SOURCE_TYPE As Integer = SMX5_E_BASE + 34
        Public Const SMX5_E_NOT_IN_LOOP As Integer = SMX5_E_BASE + 35
        Public Const SMX5_E_NOT_SEEKABLE As Integer = SMX5_E_BASE + 36
        Public Const SMX5_E_NOT_PAUSEABLE As Integer = SMX5_E_BASE + 37
        Public Const SMX5_E_LOOP_ALREADY_ENABLED As Integer = SMX5_E_BASE + 38
        Public Const SMX5_E_LOOP_ALREADY_DISABLED As Integer = SMX5_E_BASE + 39
        Public Const SMX5_E_EXIT_LOOP_TOO_LATE As Integer = SMX5_E_BASE + 40
        Public Const SMX5_E_LOOP_TOO_FEW_ITERATIONS As Integer = SMX5_E_BASE + 41
        Public Const SMX5_E_LOOP_TOO_MANY_ITERATIONS As Integer = SMX5_E_BASE + 42
        ''' <summary>
        ''' This value sits outside the SMX5_E_BASE range, so a range check on the base will not
        ''' classify it.
        ''' </summary>
        Public Const SMX5_E_TIMEOUT As Integer = 258
    End Class

    Public Enum DeviceTypeEnum As Integer
        Render = 0
        Capture = 1
        Playback = Render
    End Enum

    ''' <summary>
    ''' None means no exit has been requested. ExitAtNextEnd lets the current pass finish, and
    ''' ExitNow leaves straight away.
    ''' </summary>
    Public Enum ExitLoopEnum As Integer
        None = 0
        ExitAtNextEnd = 1
        ExitNow = 2
        JumpToLoopPos = ExitAtNextEnd
        JumpToLoopEnd = ExitNow
    End Enum

    Public Enum LoopExitedType As Integer
        None = 0
        PlayedToEnd = 1
        ExitedEarly = 2
        Disabled = 3
    End Enum

    Public Delegate Sub OnBufferingEndedEventHandler(sender As Object, e As SmxBufferingEndedEventArgs)
    Public Delegate Sub OnBufferingStartedEventHandler(sender As Object, e As SmxBufferingStartedEventArgs)
    Public Delegate Sub OnConnectEndedEventHandler(sender As Object, e As SmxConnectEndedEventArgs)
    Public Delegate Sub OnConnectFailedEventHandler(sender As Object, e As SmxConnectFailedEventArgs)
    Public Delegate Sub OnConnectStartedEventHandler(sender As Object, e As SmxConnectStartedEventArgs)
    Public Delegate Sub OnLoopEndedEventHandler(sender As Object, e As SmxLoopEndedEventArgs)
    Public Delegate Sub OnLoopStartedEventHandler(sender As Object, e As SmxLoopStartedEventArgs)
    Public Delegate Sub OnMetadataChangedEventHandler(sender As Object, e As EventArgs)
    Public Delegate Sub OnPlayerAudioEndReachedEventHandler(sender As Object, e As SmxPlayerAudioEndReachedEventArgs)
    Public Delegate Sub OnPlayerClosedEventHandler(sender As Object, e As SmxPlayerClosedEventArgs)
    Public Delegate Sub OnPlayerCuedEventHandler(sender As Object, e As SmxPlayerCuedEventArgs)
    Public Delegate Sub OnPlayerOpenedEventHandler(sender As Object, e As SmxPlayerOpenedEventArgs)
    Public Delegate Sub OnPlayerPausedEventHandler(sender As Object, e As SmxPlayerPausedEventArgs)
    Public Delegate Sub OnPlayerSeekedEventHandler(sender As Object, e As SmxPlayerSeekedEventArgs)
    Public Delegate Sub OnPlayerStartedEventHandler(sender As Object, e As SmxPlayerStartedEventArgs)
    Public Delegate Sub OnPlayerStoppedEventHandler(sender As Object, e As SmxPlayerStoppedEventArgs)
    Public Delegate Sub OnReconnectEndedStartedEventHandler(sender As Object, e As SmxReconnectEndedEventArgs)
    Public Delegate Sub OnReconnectStartedEventHandler(sender As Object, e As SmxReconnectStartedEventArgs)

    ''' <summary>
    ''' The transitional states (Closing, Opening, Cuing, Pausing, Seeking) sit between the settled
    ''' states they lead to.
    ''' </summary>
    Public Enum PlayerStateEnum As Integer
        Closed = 0
        Closing = 1
        Opening = 2
        Opened = 3
        Cuing = 4
        Cued = 5
        Playing = 6
        Pausing = 7
        Paused = 8
        Seeking = 9
        Uninitialized = 10
    End Enum

End Class
