#Region " Imports "

Imports System.IO
Imports GaldeLio.Common6.Extensions
Imports GaldeLio.Common6.Metrics
Imports GaldeLio.Multimedia6

#End Region ' Imports

Public MustInherit Class AudioRecorderBase
#Region " Variables "
    Protected ReadOnly _MetricsWatcher As New ObjectWatcher(Me)
    Friend ReadOnly _DebugWriter As New SSDebugWriter(Me, 0)
#End Region ' Variables

#Region " Events "
    ''' <summary>
    ''' Event raised when the status is changed
    ''' </summary>
    ''' <param name="sender">The recorder that changed status</param>
    ''' <param name="newStatus">The new status</param>
    ''' <param name="previousStatus">The old status</param>
    Public Event StatusChanged(sender As AudioRecorderBase, newStatus As StatusEnum, previousStatus As StatusEnum)

    ''' <summary>
    ''' Event raised when a recording has been saved.
    ''' </summary>
    ''' <param name="sender">Reference to the recorder which has saved the file</param>
    ''' <param name="e">Arguments</param>
    ''' <remarks>
    '''     This event is raised once the recording has been closed and copied to its final location.
    ''' </remarks>
    Public Event RecordingSaved(sender As AudioRecorderBase, e As RecordingSavedEventArgs)
#End Region ' Events

#Region " Constructor "
    Public Sub New()
        ' The configured preroll replaces the field default of 0.05 seconds.
        LevelTriggerPreRoll = SmoothStreamSettings.Current.RecordingLevelTriggerPreRoll
    End Sub
#End Region ' Constructor

#Region " Properties "
    ''' <summary>
    ''' Returns what type of internal engine is used to provide the audio recording functions (readonly)
    ''' </summary>
    ''' <value>The engine type</value>
    ''' <remarks></remarks>
    Public MustOverride ReadOnly Property EngineType() As EngineTypeEnum

    ''' <summary>
    ''' The current status of the recorder
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public Property Status() As StatusEnum
        Get
            Return _Status
        End Get
        Protected Set(value As StatusEnum)
            ' Handlers run synchronously inside the setter. They see the new value already
            ' stored and may change the status again before the caller continues.
            If Not _Status.Equals(value) Then
                Dim oldStatus As StatusEnum = _Status

                _Status = value

                RaiseEvent StatusChanged(Me, value, oldStatus)
            End If
        End Set
    End Property
    Protected _Status As StatusEnum

    ''' <summary>
    ''' Reference value for this recorder item
    ''' </summary>
    ''' <remarks>For debug purposes only</remarks>
    Public Property RecorderReference() As Integer
        Get
            Return _RecorderReference
        End Get
        Set
            ' The debug writer is updated only when the reference actually changes.
            If Not _RecorderReference.Equals(Value) Then
                _RecorderReference = Value

                _DebugWriter.SetReference(Value)
            End If
        End Set
    End Property
    Private _RecorderReference As Integer

    ''' <summary>
    ''' Controls whether messages are displayed to the user automatically on error
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public Property SilentMode() As Boolean
        Get
            Return _SilentMode
        End Get
        Set
            If Not _SilentMode.Equals(Value) Then
                _SilentMode = Value
            End If
        End Set
    End Property
    Protected _SilentMode As Boolean

#Region " Device properties "
    ''' <summary>
    ''' Identifies the current audio Device UID
    ''' </summary>
    ''' <value>The uid of the current audio device</value>
    ''' <remarks></remarks>
    Public Property DeviceUid() As String
        Get
            Return _DeviceUid
        End Get
        Protected Set(Value As String)
            If _DeviceUid Is Nothing OrElse Not _DeviceUid.Equals(Value) Then
                _DeviceUid = Value
            End If
        End Set
    End Property
    Private _DeviceUid As String

    ''' <summary>
    ''' Selects the audio device to record from
    ''' </summary>
    ''' <param name="value">The uid of the audio device</param>
    ''' <param name="silent">True to suppress messages to the user</param>
    ''' <returns>True if successful</returns>
    Public MustOverride Function SetDeviceUid(value As String, silent As Boolean) As Boolean

    ''' <summary>
    ''' Identifies the current sample rate of the audio device
    ''' </summary>
    ''' <value>The sample rate in Hz</value>
    ''' <remarks></remarks>
    Public Property DeviceSampleRate As AudioFormat.SamplerateEnum
        Get
            Return _DeviceSampleRate
        End Get
        Set
            If Not _DeviceSampleRate.Equals(Value) Then
                _DeviceSampleRate = Value
            End If
        End Set
    End Property
    Private _DeviceSampleRate As AudioFormat.SamplerateEnum = SmoothStreamSettings.Current.SampleRate

    ''' <summary>
    ''' Identifies the number of channels of the audio device - 1 or 2
    ''' </summary>
    ''' <value>The number of channels</value>
    ''' <remarks></remarks>
    Public Property DeviceNumberChannels() As AudioFormat.ChannelsEnum
        Get
            Return _DeviceNumberChannels
        End Get
        Set
            If Not _DeviceNumberChannels.Equals(Value) Then
                _DeviceNumberChannels = Value
            End If
        End Set
    End Property
    Private _DeviceNumberChannels As AudioFormat.ChannelsEnum = SmoothStreamSettings.Current.Channels

    ''' <summary>
    ''' The size of each data packet requested from the audio device
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public Property BufferLength() As TimeSpan
        Get
            Return _BufferLength
        End Get
        Set(value As TimeSpan)
            If Not _BufferLength.Equals(value) Then
                _BufferLength = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Default packet size requested from the device is 100 ms.
    ''' </summary>
    Private _BufferLength As TimeSpan = TimeSpan.FromMilliseconds(100)

    ''' <summary>
    ''' How much sooner than the moment the level trigger is reached the recording should
    ''' start (sometimes called preroll)
    ''' </summary>
    ''' <value>The preroll time</value>
    ''' <remarks></remarks>
    Public Property LevelTriggerPreRoll() As TimeSpan
        Get
            Return _LevelTriggerPreRoll
        End Get
        Set
            If Not _LevelTriggerPreRoll.Equals(Value) Then
                _LevelTriggerPreRoll = Value
            End If
        End Set
    End Property
    Private _LevelTriggerPreRoll As TimeSpan = TimeSpan.FromSeconds(0.05F)
#End Region ' Device properties

#Region " Destination properties "
    ''' <summary>
    ''' Bumped on every open, close and abandon. It is only compared for equality, to notice
    ''' that a recording ended while an event was being raised.
    ''' </summary>
    Protected _OpenedFileCounter As Integer

    ''' <summary>
    ''' The filename to which the recording is being saved to.
    ''' </summary>
    ''' <value></value>
    ''' <remarks>
    '''     The final location is provided via the RecordingSaved event.
    ''' </remarks>
    Public Property DestinationFilename() As String
        Get
            Return _DestinationFilename
        End Get
        Protected Set(Value As String)
            If _DestinationFilename Is Nothing OrElse Not _DestinationFilename.Equals(Value) Then
                _DestinationFilename = Value
            End If
        End Set
    End Property
    Private _DestinationFilename As String

    ''' <summary>
    ''' The filename actually being used to write the recording. This is a temporary
    ''' file elsewhere if RecordingTemporaryPath is set, otherwise it is the
    ''' same as the DestinationFilename
    ''' </summary>
    ''' <remarks></remarks>
    Protected _RecordingFilename As String

    ''' <summary>
    ''' The time at which the latest recording was begun in UTC time.
    ''' </summary>
    ''' <value>The time RecordFile was called</value>
    ''' <remarks>
    '''     Set when RecordFile is called and cleared when the recording is closed.
    ''' </remarks>
    Public Property RecordingBegunUtc() As DateTime
        Get
            Return _RecordingBegunUtc
        End Get
        Protected Set(Value As DateTime)
            If Not _RecordingBegunUtc.Equals(Value) Then
                _RecordingBegunUtc = Value
            End If
        End Set
    End Property
    Private _RecordingBegunUtc As DateTime

    ''' <summary>
    ''' The time at which the latest recording was actually started recording in UTC time.
    ''' </summary>
    ''' <value>The time that recording actually started</value>
    ''' <remarks>
    '''     This value is set when recording actually starts and is always a time in the past or
    '''     cleared (if it hasn't started yet).
    ''' </remarks>
    Public Property RecordingStartedUtc() As DateTime
        Get
            Return _RecordingStartedUtc
        End Get
        Protected Set(Value As DateTime)
            If Not _RecordingStartedUtc.Equals(Value) Then
                _RecordingStartedUtc = Value
            End If
        End Set
    End Property
    Private _RecordingStartedUtc As DateTime

    ''' <summary>
    ''' The maximum time to record for
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public Property MaximumLength As TimeSpan
        Get
            Return _MaximumLength
        End Get
        Set
            If Not _MaximumLength.Equals(Value) Then
                _MaximumLength = Value
            End If
        End Set
    End Property
    Private _MaximumLength As TimeSpan

    ''' <summary>
    ''' The percent level which is expected before recording should begin.
    ''' </summary>
    ''' <value></value>
    ''' <remarks>Set to -1 when recording starts immediately.</remarks>
    Public Property LevelTriggerPercent As Single
        Get
            Return _LevelTriggerPercent
        End Get
        Private Set
            If Not _LevelTriggerPercent.Equals(Value) Then
                _LevelTriggerPercent = Value
            End If
        End Set
    End Property
    ''' <summary>
    ''' -1 means recording starts without waiting for a level.
    ''' </summary>
    Protected _LevelTriggerPercent As Single = -1.0

    ''' <summary>
    ''' Whether a peak file is being written alongside the recording. The peak file will be
    ''' automatically deleted if the recording fails.
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public Property WritePeakFile() As Boolean
        Get
            Return _WritePeakFile
        End Get
        Private Set(Value As Boolean)
            If Not _WritePeakFile.Equals(Value) Then
                _WritePeakFile = Value
            End If
        End Set
    End Property
    Protected _WritePeakFile As Boolean

    ''' <summary>
    ''' Points to the current peakfile being written (if any). Closed and nulled when recording is finished
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public Property PeakFile() As PeakFile
        Get
            Return _PeakFile
        End Get
        Private Set(Value As PeakFile)
            If _PeakFile Is Nothing OrElse Not _PeakFile.Equals(Value) Then
                _PeakFile = Value
            End If
        End Set
    End Property
    Protected _PeakFile As PeakFile

#End Region ' Destination properties

#Region " Recording properties "
    Private _SamplesRecorded As Int64
    Public Property SamplesRecorded() As Int64
        Get
            Return _SamplesRecorded
        End Get
        Protected Set
            If Not _SamplesRecorded.Equals(Value) Then
                _SamplesRecorded = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' How much time has been recorded so far
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public Property RecordedTime() As TimeSpan
        Get
            Return _RecordedTime
        End Get
        ' Possibly needs mangling from derived class
        Protected Set
            If Not _RecordedTime.Equals(Value) Then
                _RecordedTime = Value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Starts at -1 second so the first update, even at zero, differs and raises a position
    ''' event.
    ''' </summary>
    Private _LastRecordedTime As TimeSpan = TimeSpan.FromSeconds(-1)
    ' Possibly needs mangling from derived class
    Protected _RecordedTime As TimeSpan

    ''' <summary>
    ''' Identifies the length of audio remaining until the recording reaches the time 
    ''' limit: MaximumLength
    ''' </summary>
    ''' <value>The time left to record</value>
    ''' <remarks></remarks>
    Public Property RemainingTime() As TimeSpan
        Get
            Return _RemainingTime
        End Get
        ' Possibly needs mangling from derived class
        Protected Set
            If Not _RemainingTime.Equals(Value) Then
                _RemainingTime = Value
            End If
        End Set
    End Property
    Private _RemainingTime As TimeSpan

    ''' <summary>
    ''' The percentage of the maximum length recorded so far, from 0 to 100.
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public Property PercentRecorded() As Double
        Get
            Return _PercentRecorded
        End Get
        Private Set
            If Not _PercentRecorded.Equals(Value) Then
                _PercentRecorded = Value
            End If
        End Set
    End Property
    Private _PercentRecorded As Double


    ''' <summary>
    ''' Returns the exact current position within the recording, down to the milisecond.
    ''' </summary>
    ''' <returns>Time in current position</returns>
    ''' <remarks>
    '''     This may not be 100% accurate with the PositionChanged / RecordedTime
    '''     properties until recording is finished and stopped.
    ''' </remarks>
    Public MustOverride Function GetExactCurrentPosition() As TimeSpan
#End Region ' Recording properties

#End Region ' Properties

#Region " Methods "
    ' Engine specific work, implemented by the derived recorders.
    Protected MustOverride Function DoRecordFileWork(params As RecordFileParams) As RecordFileReturnEnum
    Protected MustOverride Function DoResumeRecordingWork() As Boolean
    Protected MustOverride Function DoPauseRecordingWork() As Boolean
    Protected MustOverride Function DoCloseAndSaveRecordingWork(writeLastAudio As Boolean) As Boolean
    Protected MustOverride Sub DoAbandonRecordingWork()

    ''' <summary>
    ''' Reserves the recording device for audio recording and begins recording according to the start mode.
    ''' </summary>
    ''' <param name="params">The parameters for recording.</param>
    ''' <returns>Ok if successful, otherwise the reason for the failure.</returns>
    ''' <remarks>
    '''     The arguments are described in the RecordFileParams type. The status property includes the
    '''     new status of the recording.
    ''' </remarks>
    Public Function RecordFile(params As RecordFileParams) As RecordFileReturnEnum
        _DebugWriter.EnterMethod2(DebugMode.Method, "")

        ' Make sure we've been called in the right way.
        If params Is Nothing Then
            _DebugWriter.ExitMethod2(DebugMode.Method, "No params")
            Return RecordFileReturnEnum.NoParams
        ElseIf Status <> StatusEnum.Closed Then
            _DebugWriter.ExitMethod2(DebugMode.Method, "AlreadyInUse")
            Return RecordFileReturnEnum.AlreadyInUse
        End If

        ' Now set up default dictionaries to pass on to metrics
        Dim metrics As New Dictionary(Of String, String)
        Dim valueMetrics As New Dictionary(Of String, Double)

        With params
            If .DestinationFormat Is Nothing Then
                _DebugWriter.ExitMethod2(DebugMode.Method, "no audio format")
                Return RecordFileReturnEnum.NoAudioFormat
            End If

            ' Setup metrics
            .DestinationFormat.FillMetricsDictionaries(metrics, valueMetrics)

            metrics.Add("startMode", .StartMode.ToString())
            valueMetrics.Add("levelTriggerPercent", .LevelTriggerPercent)
            ' CInt(True) is -1 in VB, so this metric is -1 when a peak file was requested and
            ' 0 when not.
            valueMetrics.Add("writePeakFile", CInt(.WritePeakFile))
            valueMetrics.Add("requestedMaximumLength", .MaximumLength.TotalMilliseconds)

            ' Tidy up params
            If Not String.IsNullOrEmpty(.RecordingTemporaryPath) Then
                ' The temporary folder is created, or its creation checked, before the
                ' filename is validated.
                If Not SharedMethods.CreateDirectory(.RecordingTemporaryPath, SilentMode) Then
                    _DebugWriter.ExitMethod2(DebugMode.Method, "can't access temporary path")
                    Return RecordFileReturnEnum.InvalidTemporaryPath
                End If
            End If

            If String.IsNullOrWhiteSpace(.Filename) Then
                _DebugWriter.ExitMethod2(DebugMode.Method, "no filename")
                Return RecordFileReturnEnum.NoFilename
            End If

            With .DestinationFormat
                Select Case .FormatType
                    ' Only these three format types are accepted. The empty Case just lets
                    ' them through.
                    Case AudioFormat.FormatTypeEnum.Wav

                    Case Else
                        _DebugWriter.ExitMethod2(DebugMode.Method, $"invalid FormatType {.FormatType.ToString()}")
                        Return RecordFileReturnEnum.InvalidDestinationFormat
                End Select
                If Not MultimediaMethods.CheckSampleRate(.SampleRate) Then
                    _DebugWriter.ExitMethod2(DebugMode.Method, $"invalid sampleRate {.SampleRate.ToString()}")
                    Return RecordFileReturnEnum.InvalidDestinationFormat
                ElseIf Not MultimediaMethods.CheckNumberChannels(.Channels) Then
                    _DebugWriter.ExitMethod2(DebugMode.Method, $"invalid numberChannels {.Channels.ToString()}")
                    Return RecordFileReturnEnum.InvalidDestinationFormat
                End If
            End With

        End With

        ' Increment the opened file counter
        If _OpenedFileCounter > &H40000000 Then _OpenedFileCounter = 0
        _OpenedFileCounter += 1

        RecordingBegunUtc = Date.UtcNow
        RecordingStartedUtc = Nothing

        DestinationFilename = params.Filename

        ' VB string comparison treats Nothing as "", so both a missing and an empty temporary
        ' path record straight into the destination file.
        If params.RecordingTemporaryPath > "" Then
            ' Keeps the destination's extension on the temporary file.
            _RecordingFilename = GetTempFilename(params.RecordingTemporaryPath, Path.GetExtension(params.Filename))
        Else
            _RecordingFilename = params.Filename
        End If

        ' Make sure maximum recording length fits in the file.
        Dim newMaximumLength = params.MaximumLength

        ' Caps the data at 2136997887 bytes. For example, at 192000 bytes per second (48 kHz,
        ' 16-bit stereo) the default 10 hours would need 6912000000 bytes. That is cut to
        ' 2136997887 / 192000 ≈ 11130 seconds, about 3 h 5 min.
        If CLng(newMaximumLength.TotalSeconds * params.DestinationFormat.BytesPerSecond) >= 2136997887L Then
            newMaximumLength = TimeSpan.FromSeconds(2136997887L / params.DestinationFormat.BytesPerSecond)
        End If

        ' When no drive information is returned, the disk check and the disk metrics are
        ' skipped, and only the file-size cap applies.
        Dim driveSpace = GeneralEx.GetDriveSpace(Path.GetDirectoryName(_RecordingFilename))

        If driveSpace IsNot Nothing Then
            valueMetrics.Add("freeDiskSpace", driveSpace.FreeSpace)
            valueMetrics.Add("usedDiskSpace", driveSpace.GetUsedSpace())
            valueMetrics.Add("totalDiskSpace", driveSpace.TotalSpace)
            ' Max length for available space
            Dim maxLength = CLng((driveSpace.FreeSpace - 104857600D) / params.DestinationFormat.BytesPerSecond)

            ' Fails when the free space barely exceeds the reserve or falls below it. This
            ' happens before the status changes or any engine work starts, so nothing needs
            ' abandoning.
            If maxLength <= 0 Then
                ReportError($"starting to record into the file '{_RecordingFilename}", $"there is only {driveSpace.FreeSpace.ToString("N0")} bytes left free", SilentMode)
                _DebugWriter.ExitMethod2(DebugMode.Method, "not enough disk space")
                Return RecordFileReturnEnum.OutOfDiskSpace
            ElseIf maxLength < newMaximumLength.TotalSeconds Then
                newMaximumLength = TimeSpan.FromSeconds(maxLength)
            End If
        End If

        valueMetrics.Add("actualMaximumLength", newMaximumLength.TotalMilliseconds)

        MaximumLength = newMaximumLength
        RecordedTime = TimeSpan.Zero
        RemainingTime = newMaximumLength

        ' Create peak file
        If params.WritePeakFile Then
            Dim peak As New PeakFile
            Dim peakFilename As String = ""

            If params.RecordingTemporaryPath > "" Then
                ' The peak file goes beside the temporary recording.
                peakFilename = PeakFile.GetPeakFilename(_RecordingFilename)
            End If

            ' If the peak file cannot be created the recording still goes ahead, without a
            ' peak file.
            If peak.CreateRealtimePeakFile(_DestinationFilename, params.DestinationFormat, "", peakFilename) = PeakFile.PeakFileErrorEnum.Ok Then
                PeakFile = peak
                WritePeakFile = True
            End If
        Else
            PeakFile = Nothing
            WritePeakFile = False
        End If

        ' -1 marks "no level trigger" for this recording. The other start modes take the
        ' requested percent.
        If params.StartMode = RecordFileParams.StartModeEnum.Immediately Then
            LevelTriggerPercent = -1
        Else
            LevelTriggerPercent = params.LevelTriggerPercent
        End If

        ' Tracked before the engine runs, so failed opens are counted too.
        _MetricsWatcher.TrackEvent("RecordFile", metrics, valueMetrics)

        ' Open is set before the engine work. Whatever status the engine leaves is overwritten
        ' on success by the state for the start mode.
        Status = StatusEnum.Open

        ' Call the derived method, which is free to change status again.
        Dim returnValue = DoRecordFileWork(params)

        If returnValue = RecordFileReturnEnum.Ok Then
            Select Case params.StartMode
                Case RecordFileParams.StartModeEnum.Immediately
                    ' Only an immediate start has a start time now. The other modes get it
                    ' from the first successful ResumeRecording.
                    RecordingStartedUtc = Date.UtcNow
                    Status = StatusEnum.Recording
                Case RecordFileParams.StartModeEnum.LevelTrigger
                    Status = StatusEnum.WaitingForLevel
                Case RecordFileParams.StartModeEnum.WaitForResume
                    Status = StatusEnum.Paused
            End Select

            _DebugWriter.ExitMethod2(DebugMode.Method, "Success")

            Return RecordFileReturnEnum.Ok
        Else
            ' AbandonRecording deletes any partly created recording and peak file, sets Closed
            ' and bumps the counter.
            AbandonRecording()

            _DebugWriter.ExitMethod2(DebugMode.Method, "Failed")

            Return returnValue
        End If
    End Function

    ''' <summary>
    ''' Tells the recorder to begin waiting for a level trigger if it isn't already
    ''' </summary>
    Public Function WaitForLevel() As Boolean
        _DebugWriter.EnterMethod2(DebugMode.Method, "")

        ' Must be currently paused or still recording so that the system knows how to treat the situation
        _MetricsWatcher.TrackEvent("WaitForLevel")

        ' Only Paused moves to WaitingForLevel. Recording and WaitingForLevel are treated as
        ' done, and any other status is left unchanged. No engine work is called; only the
        ' status changes.
        Select Case _Status
            Case StatusEnum.Recording
                _DebugWriter.ExitMethod2(DebugMode.Method, "Already recording")

                Return True

            Case StatusEnum.WaitingForLevel
                _DebugWriter.ExitMethod2(DebugMode.Method, "Already waiting for level")

                Return True

            Case StatusEnum.Paused
                ' OK
            Case Else
                _DebugWriter.ExitMethod2(DebugMode.Method, "Cannot switch to Waiting For Level from " & _Status.ToString())
                Return False
        End Select

        ' The recorder is waiting for the level to be high enough so we know what to do if this is turned off later
        Status = StatusEnum.WaitingForLevel

        _DebugWriter.ExitMethod2(DebugMode.Method, "Success")

        Return True
    End Function

    ''' <summary>
    ''' Causes the recorder to actually start recording whether it has been commanded to do so by the level trigger
    ''' or by the direct recording option. If already recording, this will do nothing.
    ''' </summary>
    ''' <returns>True if successful or false if failed.</returns>
    ''' <remarks></remarks>
    Public Function ResumeRecording() As Boolean
        _DebugWriter.EnterMethod2(DebugMode.Method, "")

        _MetricsWatcher.TrackEvent("ResumeRecording")

        ' Must be currently paused so that the system knows how to treat the situation
        If _Status = StatusEnum.Recording Then
            _DebugWriter.ExitMethod2(DebugMode.Method, "Already recording")

            Return True
        ElseIf Not _Status = StatusEnum.Paused And Not _Status = StatusEnum.WaitingForLevel Then
            _DebugWriter.ExitMethod2(DebugMode.Method, "Not paused/waiting For level")

            Return False
        ElseIf DoResumeRecordingWork() Then

            ' The status changes only after the engine has succeeded. A failed resume leaves
            ' the previous state.
            Status = StatusEnum.Recording

            ' A DateTime compared with Nothing tests for DateTime.MinValue. Only the first
            ' resume sets the start time, so pausing and resuming keep the original start.
            If RecordingStartedUtc = Nothing Then
                RecordingStartedUtc = Date.UtcNow
            End If

            _DebugWriter.ExitMethod2(DebugMode.Method, "Success")

            Return True
        Else
            _DebugWriter.ExitMethod2(DebugMode.Method, "Failed")

            Return False
        End If
    End Function

    ''' <summary>
    ''' Pauses the recording ready to be resumed at another point later on without reducing
    ''' the total time available for recording if there is a limit.
    ''' </summary>
    ''' <remarks>
    ''' -   Returns true if successful.
    ''' -   If the recording was already paused, this does nothing and returns true
    ''' -   Returns FALSE if there's a problem with the recorder or the recorder is
    '''     in an invalid state (ie: not Recording or Paused)
    ''' </remarks>
    Public Function PauseRecording() As Boolean
        _DebugWriter.EnterMethod2(DebugMode.Method, "")

        _MetricsWatcher.TrackEvent("PauseRecording")

        ' We don't know how to pause this if we're not recording or paused already.
        If _Status = StatusEnum.Paused Then
            _DebugWriter.ExitMethod2(DebugMode.Method, "Already paused")

            Return True
        ElseIf Not _Status = StatusEnum.Recording Then
            _DebugWriter.ExitMethod2(DebugMode.Method, "Not recording")

            Return False
        ElseIf DoPauseRecordingWork() Then

            ' Paused is set only after the engine has paused. Time spent paused does not count
            ' toward MaximumLength, because the limit is measured on recorded time.
            Status = StatusEnum.Paused

            _DebugWriter.ExitMethod2(DebugMode.Method, "Success")
            Return True
        Else
            _DebugWriter.ExitMethod2(DebugMode.Method, "Failed")

            Return False
        End If
    End Function

    ''' <summary>
    ''' This will close and then save the current recording.
    ''' </summary>
    ''' <param name="params">Options for closing the recording. If Nothing, the defaults are used.</param>
    ''' <returns>True if successful or false if failed.</returns>
    ''' <remarks></remarks>
    Public Function CloseAndSaveRecording(params As CloseRecordingParams) As Boolean
        _DebugWriter.EnterMethod2(DebugMode.Method, "")

        If params Is Nothing Then
            params = New CloseRecordingParams
        End If

        _MetricsWatcher.TrackEvent("CloseAndSaveRecording")

        If _Status = StatusEnum.Closed Then
            _DebugWriter.ExitMethod2(DebugMode.Method, "Already closed")

            Return True
        ElseIf _Status = StatusEnum.Closing Then
            _DebugWriter.ExitMethod2(DebugMode.Method, "Already closing")

            Return True
        Else
            ' Only a recorder that was actually Recording may write its last buffered audio.
            ' Paused or waiting recordings close without it.
            Dim allowLastAudio = _Status = StatusEnum.Recording

            ' Closing is set before any work. A re-entrant call then returns True at once, and
            ' UpdateAudioTimes raises no position events during the close.
            Status = StatusEnum.Closing

            ' Captured before the properties are cleared below. Filename is the destination
            ' name, not the temporary one.
            Dim recInfo As RecordingInformation = GetRecordingInformation()
            Dim success As Boolean

            success = DoCloseAndSaveRecordingWork(allowLastAudio)

            ' We can now close the peak file
            If _PeakFile IsNot Nothing Then
                Dim closeParams As New PeakFile.CloseRealTimePeakFileParams

                ' A failed close deletes the peak file along with the failed recording.
                If Not success Then
                    closeParams.DeletePeakFile = True
                End If

                closeParams.ClearTemporaryAttribute = params.ClearTemporaryAttributes

                _PeakFile.CloseRealTimePeakFile(closeParams)
            End If

            If success Then
                ' The temporary file is deleted only after the copy has returned, so the
                ' recording is never lost between the two steps.
                If _RecordingFilename <> _DestinationFilename Then
                    ' Copy file to final location
                    Try
                        File.Copy(_RecordingFilename, _DestinationFilename)
                        Try
                            ' A failed delete is ignored because the copy is already at its
                            ' final location.
                            GeneralEx.DFSDelete(_RecordingFilename)
                        Catch ex As Exception
                            ' never mind - not worried about failing to delete the source file
                        End Try
                    Catch ex As Exception
                        ' The copy error is reported with messages not suppressed. success
                        ' becomes False, so the audio stays in the temporary file and
                        ' RecordingSaved is not raised.
                        ReportError($"moving the temporary file '{_RecordingFilename}' to '{_DestinationFilename}'", ex, False)
                        success = False
                    End Try
                End If
            End If

            If success Then
                If _PeakFile IsNot Nothing Then
                    PeakFile.UpdatePeakFileHeader(recInfo.Filename, "")
                End If

                ' Applied to the final names, after the copy.
                If params.ClearTemporaryAttributes Then
                    GeneralEx.ClearTemporaryFileAttribute(recInfo.Filename)

                    If _PeakFile IsNot Nothing Then
                        GeneralEx.ClearTemporaryFileAttribute(PeakFile.GetPeakFilename(recInfo.Filename))
                    End If
                End If

                ' Raised only on success, after the file has reached its final location and
                ' before the properties are cleared.
                RaiseEvent RecordingSaved(Me, New RecordingSavedEventArgs(recInfo))
            End If

            ' Clear all the recording properties
            Levels = Nothing

            ' Tells any caller still inside UpdateAudioTimes, or inside an event handler, that
            ' this recording has ended.
            If _OpenedFileCounter > &H40000000 Then _OpenedFileCounter = 0
            _OpenedFileCounter += 1

            RecordingBegunUtc = Nothing
            RecordingStartedUtc = Nothing

            _RecordingFilename = ""
            DestinationFilename = ""

            ' A zero MaximumLength makes UpdateAudioTimes report 0 percent and zero remaining
            ' time.
            MaximumLength = Nothing
            RecordedTime = Nothing
            RemainingTime = Nothing
            PeakFile = Nothing
            WritePeakFile = False

            ' Must clear position changed event
            UpdateAudioTimes(TimeSpan.Zero, False)

            ' Closed is set last, so StatusChanged handlers see every property already cleared
            ' and may start a new recording.
            Status = StatusEnum.Closed

            If success Then
                _DebugWriter.ExitMethod2(DebugMode.Method, "Success")
                Return True
            End If

            _DebugWriter.ExitMethod2(DebugMode.Method, "Failed")
            Return False
        End If
    End Function

    ''' <summary>
    ''' Stops recording, and discards the temporary recording.
    ''' </summary>
    ''' <remarks>
    ''' Unlike <see cref="CloseAndSaveRecording">CloseAndSaveRecording</see>, this function simply throws
    ''' away the recording and its peak file.
    ''' </remarks>
    Public Function AbandonRecording() As Boolean
        _DebugWriter.EnterMethod2(DebugMode.Method, "")

        ' Let the engine abandon the recording.
        DoAbandonRecordingWork()

        ' Delete existing recording and peak files.
        If _RecordingFilename > "" Then
            Try
                If CheckFileExists(_RecordingFilename) Then
                    _DebugWriter.Append($"Deleting {_RecordingFilename}")

                    GeneralEx.DFSDelete(_RecordingFilename)
                End If
            Catch ex As Exception
                ' A delete failure is reported but does not stop the reset below.
                _DebugWriter.ReportError($"removing the recording file '{_RecordingFilename}'", ex, SilentMode)
            End Try
        End If

        If _PeakFile IsNot Nothing Then
            _DebugWriter.Append("Close and delete Peakfile")

            _PeakFile.CloseRealTimePeakFile(New PeakFile.CloseRealTimePeakFileParams(True))
            PeakFile = Nothing
        End If

        _DebugWriter.Append("Clearing variables")

        ' Clear the recording information. 
        RecordedTime = TimeSpan.Zero
        RemainingTime = TimeSpan.Zero

        RecordingBegunUtc = Nothing
        RecordingStartedUtc = Nothing

        _RecordingFilename = ""
        DestinationFilename = ""

        WritePeakFile = False

        ' Set before the counter bump. UpdateAudioTimes checks both, so either one signals
        ' that the recording ended.
        Status = StatusEnum.Closed

        If _OpenedFileCounter > &H40000000 Then _OpenedFileCounter = 0
        _OpenedFileCounter += 1

        _DebugWriter.ExitMethod2(DebugMode.Method, "")

        Return True
    End Function

    Protected Sub UpdateAudioTimes(recordedTs As TimeSpan, fromTimer As Boolean)
        ' Snapshot of the file counter. RecordFile, CloseAndSaveRecording and AbandonRecording
        ' each bump it, so a different value after an event is raised means a handler ended
        ' this recording, and possibly opened another, while the event ran.
        Dim oldOpenedFileCounter = _OpenedFileCounter

        Dim recorded As TimeSpan = recordedTs
        RecordedTime = recorded

        ' These have no meaning if max length is not set
        If _MaximumLength > TimeSpan.Zero Then
            ' Clamped to 0–100. For example, 90 seconds recorded against a 600-second maximum
            ' gives 15 percent and 510 seconds remaining.
            PercentRecorded = ModGeneral.ToRange(100 * (recorded.TotalSeconds / _MaximumLength.TotalSeconds), 0, 100)

            ' Never negative, even when an update overshoots the maximum.
            RemainingTime = ModGeneral.Max(_MaximumLength - recorded, TimeSpan.Zero)
        Else
            PercentRecorded = 0
            RemainingTime = TimeSpan.Zero
        End If

        ' Position events are suppressed while Closing, so the reset that
        ' CloseAndSaveRecording makes near its end does not reach listeners.
        If _Status <> StatusEnum.Closing And _RecordedTime <> _LastRecordedTime Then

            ' Raise position event.

            _DebugWriter.Append(DebugMode.Event_In, "RaiseEvent AudioPositionChanged")
            RaiseEvent PositionChangedEvent(Me, New PositionChangedEventArgs(_RecordedTime, _RemainingTime, _PercentRecorded))

            ' A handler may have closed the recorder, or closed it and started a new
            ' recording. Either way the rest of this update belongs to a recording that no
            ' longer exists, so the limit check below must not run against it.
            If oldOpenedFileCounter <> _OpenedFileCounter Or Status = StatusEnum.Closed Then
                ' The recorder has been closed by a handler of the event raised above.
                Return
            End If

            ' Updated only after the event was raised and the recorder survived it. An update
            ' with the same time, or one made while Closing, raises nothing.
            _LastRecordedTime = _RecordedTime
        End If

        ' Has the recorder reached the maximum limit yet? If so, pause the recorder and ask the smoothstream interface
        ' whether to save the file or not.
        If _Status = StatusEnum.Recording And _RecordedTime >= _MaximumLength Then
            PauseRecording()

            _DebugWriter.Append($"Reached Max Length ({_MaximumLength.ToString()}), Raising PreviewSaveRecordingEvent")

            Dim args As New PreviewSaveRecordingEventArgs(False, GetRecordingInformation())

            RaiseEvent PreviewSaveRecording(Me, args)

            ' If a PreviewSaveRecording handler already closed or abandoned the recording, the
            ' counter has moved and nothing more must be done. Otherwise Cancel chooses
            ' between discarding and saving.
            If oldOpenedFileCounter = _OpenedFileCounter Then
                ' Not already closed, so either close or abandon recording
                If args.Cancel Then
                    _DebugWriter.Append("cancelled, calling AbandonRecording")

                    AbandonRecording()
                Else
                    _DebugWriter.Append("not cancelled, calling CloseAndSaveRecording")

                    CloseAndSaveRecording(Nothing)
                End If
            Else
                ' The PreviewSave event closed, nothing else to do really
                _DebugWriter.Append("File changed, no further action")
            End If
        End If
    End Sub

#End Region ' Methods

#Region " Enhanced version of Levels "
    ''' <summary>
    ''' Raised when audio levels change. 
    ''' </summary>
    ''' <remarks>Do not rely on the Levels property being set in a handler for this 
    ''' event. For the same reasons, don't attempt to modify it without locking it first.</remarks>
    Public Event LevelsChanged(sender As AudioRecorderBase, e As LevelChangedEventArgs)

    Private _Levels As LevelsStructure
    Public Property Levels As LevelsStructure
        Get
            Return _Levels
        End Get
        Protected Set
            ' LevelsChanged is raised only when the structure's value differs.
            If Not _Levels.Equals(Value) Then
                _Levels = Value

                RaiseEvent LevelsChanged(Me, New LevelChangedEventArgs(_Levels))
            End If
        End Set
    End Property
#End Region

#Region " Status Enumeration "
    ''' <summary>
    ''' The shown code only compares these with = and &lt;&gt;, so their numeric values and
    ''' order are not relied on here.
    ''' </summary>
    Public Enum StatusEnum
        Closed = 0
        Closing = 1
        Open = &H10
        Paused = &H15
        WaitingForLevel = &H16
        Recording = &H1000
        Problem = &HFFFF
    End Enum
#End Region ' Status Enumeration 

#Region " EngineType enumeration "
    Public Enum EngineTypeEnum
        PsqAudioRecorder = 0
    End Enum
#End Region ' EngineType enumeration 

#Region " RecordingInformation type "
    ''' <summary>
    ''' This structure contains details about the recording which is raised via the RecordingSaved
    ''' and PreviewSaveRecording events.
    ''' </summary>
    ''' <remarks></remarks>
    Public Structure RecordingInformation
        Public RecordedTime As TimeSpan
        Public Filename As String
        Public RecordingBegunUtc As DateTime
        Public RecordingStartedUtc As DateTime
    End Structure
#End Region ' RecordingInformation type 

#Region " RecordFile Error Return enumeration "
    Public Enum RecordFileReturnEnum
        Ok
        AlreadyInUse
        NoParams
        NoFilename
        NoAudioFormat
        InvalidTemporaryPath
        OutOfDiskSpace
        InvalidDestinationFormat
        InvalidDeviceNumber
        InvalidDeviceFormat
        FailedToOpenDevice
        FailedToOpenFile
    End Enum
#End Region ' RecordFile Error Return enumeration

#Region " RecordFileParams type "
    ''' <summary>
    ''' Identifies the various parameters needed by the recording systems when performing
    ''' recordFile.
    ''' </summary>
    ''' <remarks></remarks>
    Public Class RecordFileParams
        Public Filename As String
        Public DestinationFormat As AudioFormat
        ''' <summary>
        ''' An upper request only. RecordFile shortens it to the file-size cap and to the free
        ''' disk space.
        ''' </summary>
        Public MaximumLength As TimeSpan = TimeSpan.FromHours(10)
        Public RecordingTemporaryPath As String
        Public Enum StartModeEnum
            ''' <summary>
            ''' Start Recording immediately.
            ''' </summary>
            Immediately = 0

            ''' <summary>
            ''' Recording will be initially paused until a level is reached at which point it will automatically
            ''' become active again.
            ''' </summary>
            LevelTrigger = &H10

            ' Recording will initially be paused until instructed otherwise.
            WaitForResume = &H20
            ' The segue editor's name: paused until the marker (the resume) is given.
            WaitForMarker = WaitForResume
            ' The Schedule program's names: start now, or at the level trigger.
            Immediate = Immediately
            AudioLevel = LevelTrigger
        End Enum
        Public StartMode As StartModeEnum = StartModeEnum.Immediately
        ''' <summary>
        ''' Ignored when StartMode is Immediately. RecordFile then stores -1 instead.
        ''' </summary>
        Public LevelTriggerPercent As Single = -1
        Public WritePeakFile As Boolean = False
    End Class
#End Region

#Region " RecordingSavedEventArgs type "
    ''' <summary>
    ''' Arguments for the RecordingSaved event.
    ''' </summary>
    ''' <remarks></remarks>
    Public Class RecordingSavedEventArgs
        Public Info As RecordingInformation

        ''' <summary>
        ''' Private so the args are always built with recording information.
        ''' </summary>
        Private Sub New()
        End Sub

        ''' <summary>
        ''' Friend, so only this assembly raises RecordingSaved with its own information.
        ''' </summary>
        Friend Sub New(info As RecordingInformation)
            Me.Info = info
        End Sub
    End Class
#End Region ' RecordingSavedEventArgs type

#Region " CloseRecordingParams type "
    Public Class CloseRecordingParams
        Public ClearTemporaryAttributes As Boolean = True
    End Class
#End Region

#Region " PositionChangedEventArgs type "
    ''' <summary>
    ''' Provides information about the position of the recording.
    ''' </summary>
    ''' <remarks>
    ''' This event is not raised while the recording is closing.
    ''' </remarks>
    <Runtime.Serialization.DataContract>
    Public Class PositionChangedEventArgs
        Inherits EventArgs

        ''' <summary>
        ''' How much time has been recorded so far.
        ''' </summary>
        ''' <remarks></remarks>
        <Runtime.Serialization.DataMember(EmitDefaultValue:=False)>
        Public Property RecordedTimeActual As TimeSpan

        ''' <summary>
        ''' How much recording time left before hitting the maximum.
        ''' </summary>
        ''' <remarks></remarks>
        <Runtime.Serialization.DataMember(EmitDefaultValue:=False)>
        Public Property RemainingTimeActual As TimeSpan

        ''' <summary>
        ''' The percentage of the maximum length recorded so far.
        ''' </summary>
        ''' <remarks></remarks>
        <Runtime.Serialization.DataMember(EmitDefaultValue:=False)>
        Public Property OverallPercentRecordedActual As Double

        Public Sub New()
        End Sub

        Public Sub New(recorded As TimeSpan, remaining As TimeSpan, overallPercent As Double)
            Me.RecordedTimeActual = recorded
            Me.RemainingTimeActual = remaining
            Me.OverallPercentRecordedActual = overallPercent
        End Sub
    End Class
#End Region ' PositionChangedEventArgs type

#Region " PositionChangedEventEventHandler delegate "
    ''' <summary>
    ''' Event raised when position details are available
    ''' </summary>
    ''' <param name="sender">The sender of this event</param>
    ''' <param name="e">Actual position data</param>
    ''' <remarks></remarks>
    Public Event PositionChangedEvent(sender As AudioRecorderBase, e As PositionChangedEventArgs)

#End Region ' PositionChangedEventEventHandler delegate

#Region " RecorderErrorEventArgs "
    ''' <summary>
    ''' This event is raised when there is an error with the recorder.
    ''' </summary>
    ''' <param name="sender">The audio recorder which has thrown the error</param>
    ''' <param name="e">The error details</param>
    ''' <remarks></remarks>
    Public Event RecorderError(sender As AudioRecorderBase, e As RecorderErrorEventArgs)

    ''' <summary>
    ''' VB events can only be raised by the declaring class, so derived recorders use this to
    ''' raise RecorderError.
    ''' </summary>
    Protected Sub TriggerRecorderErrorEvent(sender As AudioRecorderBase, e As RecorderErrorEventArgs)
        RaiseEvent RecorderError(sender, e)
    End Sub

    ''' <summary>
    ''' Holds the arguments to be fed to the error handler
    ''' </summary>
    ''' <remarks></remarks>
    Public NotInheritable Class RecorderErrorEventArgs
        Inherits EventArgs
        Public ErrorCode As Integer
        Public Description As String

        Public Sub New(ErrorCode As Integer, Description As String)
            Me.ErrorCode = ErrorCode
            Me.Description = Description
        End Sub
    End Class
#End Region ' RecorderErrorEventArgs

#Region " PreviewSaveRecordingEventArgs "
    ''' <summary>
    ''' A structure copy, so later changes to the recorder's properties do not alter information
    ''' already handed to events.
    ''' </summary>
    Private Function GetRecordingInformation() As RecordingInformation
        Return New RecordingInformation With {
            .RecordedTime = RecordedTime,
            .Filename = DestinationFilename,
            .RecordingBegunUtc = RecordingBegunUtc,
            .RecordingStartedUtc = RecordingStartedUtc
                  }
    End Function

    ''' <summary>
    ''' Event raised when the recorder is asking for permission to save the recording rather than
    ''' immediately saving it. This allows the smooth stream interface to display the appropriate interface
    ''' to the user
    ''' </summary>
    ''' <param name="sender">The recorder raising the event.</param>
    ''' <param name="e">Arguments including the important 'cancel' flag.</param>
    ''' <remarks></remarks>
    Public Event PreviewSaveRecording(sender As AudioRecorderBase, e As PreviewSaveRecordingEventArgs)

    Public Class PreviewSaveRecordingEventArgs
        Inherits ComponentModel.CancelEventArgs

        Public Info As RecordingInformation

        ''' <summary>
        ''' Private so the args always carry recording information.
        ''' </summary>
        Private Sub New()
        End Sub

        Public Sub New(cancel As Boolean, info As RecordingInformation)
            MyBase.New(cancel)

            Me.Info = info
        End Sub
    End Class
#End Region ' PreviewSaveRecordingEventArgs
End Class
