' Records audio from a WaveIn capture device through NAudio into a destination audio file,
' implementing the base recorder's record, pause, resume, close-and-save and abandon steps.
' DoRecordFileWork creates the file, starts a background writer task and a 50 ms position timer,
' and then opens the device. Captured 16-bit blocks pass from _BufferQueue into
' _WriteDataBufferList and are written to the file in blocks of about eight seconds. Pause and
' resume read the device's byte position to measure how far it has run ahead of the samples
' received so far. Closing stops the device, waits briefly for RecordingStopped, ends the writer
' loop, finalises the file and resets all counters; abandoning tears down the same pieces without
' finalising.
Imports System.Collections.Concurrent
Imports System.IO
Imports System.Threading
Imports GaldeLio.Common6
Imports GaldeLio.Common6.Exceptions
Imports GaldeLio.Multimedia6
Imports GaldeLio.Smx6
Imports GaldeLio.SmoothStream6.My.Resources
Imports NAudio.Wave

Partial Public Class AudioRecorder
    Inherits AudioRecorderBase


#Region "Private Fields"

    ''' <summary>
    ''' Set on resume to the number of 16-bit values the device had captured beyond
    ''' _TotalSamplesReceived at that moment; reset to 0 on close and abandon.
    ''' </summary>
    Private _PostResumeIgnoreSampleCount As Integer = 0 'compensates for the delay between pausing the WaveIn recorder and stopping the MediaRecording.MediaRecording can be up to the buffer length behind the WaveIn recording
    ''' <summary>
    ''' Set on pause to the same device-ahead count, measured at the pause call.
    ''' </summary>
    Private _PostPauseWriteSampleCount As Integer = 0   'compensates for the delay between resuming the WaveIn recorder and starting the MediaRecording.MediaRecording can be up to the buffer length behind the WaveIn recording
    ''' <summary>
    ''' Holds the device position halved, so it counts 16-bit values across all channels, not
    ''' frames.
    ''' </summary>
    Private _BaseCurrentSamplesAtLastResume As Integer   'stores the samples at the time of the resume. Used so current time position can be based on total recording time, rather than only recorded time

    ''' <summary>
    ''' _RecordedTime as it stood at the last pause; cleared to zero on close and abandon.
    ''' </summary>
    Private _TimeRecordedBeforeLastPause As TimeSpan

    'fixed initial parameters for PsqAudioRecorder engine
    Private _EngineType As EngineTypeEnum = EngineTypeEnum.PsqAudioRecorder

    Private _DeviceId As String 'this is the audio device capture id
    Private _DeviceSubIndex As Integer  'this is only used if there are two (or more!?) capture devices using the same hardware. We've only seen this on Windows 2000

    ''' <summary>
    ''' Declared WithEvents so RecordingStopped is handled below; created anew for each recording
    ''' and disposed and set to Nothing on close or abandon, which is what the Nothing checks in the
    ''' other methods test.
    ''' </summary>
    Private WithEvents _WaveInRecorder As WaveInEvent
    Private _TotalSamplesReceived As Long = 0    'this is used by GetExactCurrentPosition, and is just incremented for each packet of samples

    Private _PreviousBuffer() As Short
    Private _WriteAllFinalBuffers As Boolean = False
    ''' <summary>
    ''' Starts set so nothing blocks before the first recording; close resets it before stopping the
    ''' device, and the RecordingStopped handler sets it again.
    ''' </summary>
    Private _WaveInRecordingStopped As New ManualResetEventSlim(True)

    ''' <summary>
    ''' When True the position timer skips its update but keeps running.
    ''' </summary>
    Private _InhibitPositionTimer As Boolean

    ''' <summary>
    ''' Fires every 50 ms on a thread-pool thread, so its handler catches every exception itself.
    ''' </summary>
    Private WithEvents _PositionTimer As New Timers.Timer(50)

#End Region

#Region "File Writer Loop"

    'The FileWriterLoop moderates the writing of audio buffers to the file
    '  the number larger the more memory used, the smaller the more likely breakups due to insufficient data being in the write buffers
    Private Const WRITEBUFFER_NUMBER_SECONDS As Short = 8

    ''' <summary>
    ''' Holds captured blocks until the writer task moves them into _WriteDataBufferList; being
    ''' concurrent, it needs no lock between producers and the writer.
    ''' </summary>
    Private _BufferQueue As New ConcurrentQueue(Of AudioArrayBuffer)
    ''' <summary>
    ''' Accumulates samples between flushes; the writer task fills, copies and clears it under
    ''' _WriteDataLock.
    ''' </summary>
    Private ReadOnly _WriteDataBufferList As New List(Of Short)
    Private ReadOnly _WriteDataLock As New Object()
    ''' <summary>
    ''' Starts set so the writer's first pass runs at once; the writer resets it after each pass and
    ''' otherwise waits at most 100 ms for it.
    ''' </summary>
    Private ReadOnly _ProcessBuffersRequested As New ManualResetEventSlim(True) 'this will be set each time a buffer has been added to the BufferQueue
    ''' <summary>
    ''' For 44100 Hz stereo this is 8 * 44100 * 2 = 705600 values, about eight seconds of audio.
    ''' </summary>
    Private _WriteDataBufferToFileTriggerSampleCount As Integer = 0     'write to file when this many samples (which is = WRITEBUFFER_NUMBER_SECONDS * SampleRate * Channels)
    Private _AudioFile As CopyAudioFileNAudio

    Private _FileWriterCancellationTokenSource As CancellationTokenSource
    Private _FileWriterLoopTask As Task

#Region "Private Structures"

    ''' <summary>
    ''' Wraps one captured block of 16-bit values so it can travel through the queue.
    ''' </summary>
    Private Structure AudioArrayBuffer
        Public Data() As Short
    End Structure

#End Region

#End Region

#Region "Special Imports"

    ''' <summary>
    ''' Passing the first array element ByRef hands the native routine a pointer into the array, so
    ''' BufLen must not exceed the array's length.
    ''' </summary>
    Private Declare Ansi Function psAudioScanBufferForMaxLevel Lib "psAudio.dll" Alias "AudioScanBufferForMaxLevel" (ByRef firstBufferElement As Short, ByVal BufLen As Integer, ByVal NumberChannels As Short, ByRef pMaxLeftLevel As Single, ByRef pMaxRightLevel As Single, ByVal volStep As Short) As Single

    Private Declare Ansi Function AudioScanBufferForSampleAboveThreshold Lib "psAudio.dll" (ByRef firstBufferElement As Short, ByVal BufLen As Integer,
            ByVal Channels As Short, ByVal TriggerLevel As Single, ByVal volStep As Short, ByVal getLastSample As Boolean) As Integer

#End Region

#Region "Overrides"

    ''' <summary>
    ''' Opens a new recording: validates the device, resets counters, creates the NAudio capture
    ''' object and destination file, starts the writer loop and position timer, and only then starts
    ''' capture, so buffers arriving right after StartRecording already have a writer and a file to
    ''' go to.
    ''' </summary>
    Protected Overrides Function DoRecordFileWork(params As RecordFileParams) As RecordFileReturnEnum
        _DebugWriter.EnterMethod2()

        If params Is Nothing Then
            _DebugWriter.ExitMethod2(, "No params")
            Return RecordFileReturnEnum.NoParams
        End If

        Dim WaveInDeviceNumber = GetWaveInDeviceIdFromCaptureUid(_DeviceId)

        ' Accepts -1 as well as 0 to DeviceCount - 1; NAudio treats device number -1 as the
        ' default wave mapper.
        If Not IsInRange(WaveInDeviceNumber, -1, WaveInEvent.DeviceCount - 1) Then
            _DebugWriter.ExitMethod2(, $"invalid devicenumber {WaveInDeviceNumber}")
            Return RecordFileReturnEnum.InvalidDeviceNumber
        End If

        _TotalSamplesReceived = 0
        _WriteDataBufferList.Clear()

        _PreviousBuffer = Nothing

        ' WaveFormat(rate, channels) gives 16-bit PCM, which is why byte positions are halved
        ' elsewhere to count sample values; eight driver buffers of BufferLength each are used.
        _WaveInRecorder = New WaveInEvent() With {.DeviceNumber = WaveInDeviceNumber, .WaveFormat = New WaveFormat(DeviceSampleRate, DeviceNumberChannels), .NumberOfBuffers = WRITEBUFFER_NUMBER_SECONDS, .BufferMilliseconds = BufferLength.TotalMilliseconds}

        _WriteDataBufferToFileTriggerSampleCount = WRITEBUFFER_NUMBER_SECONDS * _WaveInRecorder.WaveFormat.SampleRate * _WaveInRecorder.WaveFormat.Channels

        Dim audioFile = New CopyAudioFileNAudio(False)
        Dim copyAudioFileParams = New CopyAudioFileDestFileParams() With {.DestFileAttributes = FileAttributes.Temporary, .DestinationFormat = params.DestinationFormat}
        audioFile.CreateDestinationFile(_RecordingFilename, copyAudioFileParams, False)

        ' Eight seconds matches the flush trigger; only a positive MaximumLength is forwarded,
        ' otherwise Nothing is passed.
        audioFile.BeginAddSamples(_WaveInRecorder.WaveFormat, TimeSpan.FromSeconds(WRITEBUFFER_NUMBER_SECONDS), If(params.MaximumLength > TimeSpan.Zero, params.MaximumLength, Nothing))

        ' Stored only after creation has succeeded, so the writer loop and teardown see either a
        ' ready file or Nothing.
        _AudioFile = audioFile

        _DebugWriter.Append("setting temp attribute")
        SetTemporaryFileAttribute(_RecordingFilename)

        StartFileWriterLoop()
        _PositionTimer.AutoReset = True
        _PositionTimer.Start()

        With _WaveInRecorder
            Try
                .StartRecording()
            Catch ex As Exception
                ' The file, writer task and timer are already running here, so a failed start
                ' calls AbandonRecording before reporting the error and returning
                ' FailedToOpenDevice.
                AbandonRecording()
                TriggerRecorderErrorEvent(Me, New RecorderErrorEventArgs(ex.HResult, ex.Message))
                _DebugWriter.ReportError($"opening the recording device (ID: {.DeviceNumber})", ex, SilentMode)
                _DebugWriter.ExitMethod2(, "failed to open device")
                Return RecordFileReturnEnum.FailedToOpenDevice
            End Try
        End With

        _DebugWriter.ExitMethod2(, "Success")
        Return RecordFileReturnEnum.Ok

    End Function

    ''' <summary>
    ''' Measures how far the device has run ahead of the samples received, so that gap can be
    ''' skipped after resuming; a failed position read is reported silently and the method still
    ''' returns True.
    ''' </summary>
    Protected Overrides Function DoResumeRecordingWork() As Boolean
        _DebugWriter.EnterMethod2()
        If _WaveInRecorder Is Nothing Then
            _DebugWriter.ExitMethod2(, "No WaveInRecorder object")
            Return False
        End If

        'with PSqAudioRecorder, RecordFile must have re-opened the Recording device, so now we reasonably can mark the current time to ignore samples from
        'the recording device will be playing at the time of the call, so just absorb those samples and ignore them when we restart the recording.

        With _WaveInRecorder
            Try
                ' GetPosition is in bytes, and halving gives 16-bit values across all channels.
                ' For example, 400000 bytes gives 200000, and with 190000 received the ignore
                ' count becomes 10000; Math.Max keeps it at 0 when the device reports fewer than
                ' were received.
                Dim PresentSample = .GetPosition / 2
                'get the difference in samples
                Dim PresentSampleDiff = Math.Max(0, PresentSample - _TotalSamplesReceived)

                _BaseCurrentSamplesAtLastResume = PresentSample

                _DebugWriter.Append($"BaseCurrentSamplesAtLastResume:{_BaseCurrentSamplesAtLastResume.ToString()}")

                _PostResumeIgnoreSampleCount = PresentSampleDiff
            Catch ex As Exception
                ReportError("reading the current position from the WaveIn Device", ex, True)
                'carry on
            End Try
        End With

        _DebugWriter.ExitMethod2(, "Success")
        Return True
    End Function

    ''' <summary>
    ''' Records the time recorded so far and how many values the device has captured beyond those
    ''' received; as on resume, a failed read leaves the previous count unchanged and still returns
    ''' True.
    ''' </summary>
    Protected Overrides Function DoPauseRecordingWork() As Boolean
        _DebugWriter.EnterMethod2()
        If _WaveInRecorder Is Nothing Then
            _DebugWriter.ExitMethod2(, "No WaveInRecorder object")
            Return False
        End If

        _TimeRecordedBeforeLastPause = _RecordedTime
        _DebugWriter.Append($"TimeRecordedBeforeLastPause:{_TimeRecordedBeforeLastPause.ToString()}")

        With _WaveInRecorder
            Try
                Dim position = .GetPosition
                'get the difference in samples
                Dim positionDiff = Math.Max(0, (position / 2) - _TotalSamplesReceived)
                _PostPauseWriteSampleCount = positionDiff
            Catch ex As Exception
                ReportError("reading the current position from the WaveIn Device", ex, True)
                'carry on
            End Try
        End With

        _DebugWriter.ExitMethod2(, "Success")
        Return True

    End Function

    ''' <summary>
    ''' Stops capture, lets the last buffers drain into the file, finalises the file and resets all
    ''' recording state. Cleanup runs even when finishing the file fails, and that failure is
    ''' reported by returning False only afterwards.
    ''' </summary>
    Protected Overrides Function DoCloseAndSaveRecordingWork(writeLastAudio As Boolean) As Boolean
        _DebugWriter.EnterMethod2()
        If _WaveInRecorder Is Nothing Then
            _DebugWriter.ExitMethod2(, "No WaveInRecorder object")
            Return False
        End If

        ' Held only for the duration of the close and set back to False once the file is closed.
        _WriteAllFinalBuffers = writeLastAudio

        ' Reset before StopRecording so the wait below blocks until this stop's RecordingStopped
        ' event, not an earlier one.
        _WaveInRecordingStopped.Reset()

        Try
            _DebugWriter.Append("Stopping AudioRecorder")
            _WaveInRecorder.StopRecording()

            'reset the levels
            Levels = Nothing
        Catch ex As Exception
            _DebugWriter.ReportError("stopping recording", ex, SilentMode)
            ' A failed stop hands teardown to AbandonRecording and returns False without
            ' finalising the file.
            AbandonRecording()
            _DebugWriter.ExitMethod2(, "Failed to stop")
            Return False
        End Try

        ' Waits up to one second for RecordingStopped so the device's final buffers arrive before
        ' the writer loop ends; the result is ignored, so a slow device only delays the close.
        _WaveInRecordingStopped.Wait(1000)

        ' Cancels the writer loop and blocks until its last pass, which can flush a partial block,
        ' has returned.
        FinishFileWriterLoop()


        Dim finishFailed As Boolean = False
        If _AudioFile IsNot Nothing Then
            Try
                ' Any failure here is recorded so the rest of the teardown still runs.
                _AudioFile.FinishDestAudioFile()
            Catch ex As Exception
                _DebugWriter.ReportError("finishing the AudioFile", ex, SilentMode)
                finishFailed = True
                'drop through to dispose call
            End Try

            Try
                ' Dispose finishes the file again, so after a failed finish it may throw too.
                _AudioFile.Dispose()
            Catch
            End Try
        End If

        ' The timer handler also stops itself once _WaveInRecorder is Nothing, but it is stopped
        ' here before that field is cleared.
        _PositionTimer.Stop()
        _WriteAllFinalBuffers = False

        _WaveInRecorder?.Dispose()
        _WaveInRecorder = Nothing

        _AudioFile = Nothing

        ' Counters are reset so the next recording starts from zero.
        _PostPauseWriteSampleCount = 0
        _PostResumeIgnoreSampleCount = 0
        _TotalSamplesReceived = 0

        _WriteDataBufferList.Clear()
        _PreviousBuffer = Nothing
        _BaseCurrentSamplesAtLastResume = 0
        _TimeRecordedBeforeLastPause = TimeSpan.Zero
        If finishFailed Then
            _DebugWriter.ExitMethod2(, "Failed to finish file")
            Return False
        End If
        _DebugWriter.ExitMethod2(, "Success")
        Return True

    End Function

    ''' <summary>
    ''' Tears down without finalising: stops the timer first so it no longer reads the device, stops
    ''' and disposes the device, ends the writer loop, then abandons and disposes the file. Unlike
    ''' closing, it does not wait for RecordingStopped, and each stage is skipped when its object
    ''' was never created.
    ''' </summary>
    Protected Overrides Sub DoAbandonRecordingWork()
        _DebugWriter.EnterMethod2()

        _PositionTimer.Stop()

        If _WaveInRecorder IsNot Nothing Then
            _DebugWriter.Append("Tearing down AudioRecorder")

            With _WaveInRecorder
                Try
                    _DebugWriter.Append("Calling StopDevice")

                    .StopRecording()

                    'reset the levels
                    Levels = Nothing
                Catch ex As Exception
                    _DebugWriter.ReportError("stopping the AudioRecorder", ex, True)
                    'silent mode, as we are closing, so an error will be irrelevant
                End Try

                ' Disposed even when StopRecording threw, so the device handle is still released.
                .Dispose()

            End With

            Me._WaveInRecorder = Nothing
        End If


        ' FinishFileWriterLoop returns early when no loop exists, so this also works after a
        ' failed start or an earlier close.
        FinishFileWriterLoop()

        If _AudioFile IsNot Nothing Then
            _DebugWriter.Append("Tearing down AudioFile")
            With _AudioFile
                Try
                    _DebugWriter.Append("Calling CloseFile")
                    ' AbandonDestAudioFile is called instead of FinishDestAudioFile, so the
                    ' recording is not finalised.
                    .AbandonDestAudioFile()
                Catch ex As Exception
                    _DebugWriter.ReportError("closing the AudioFile", ex, SilentMode)
                    'carry on
                End Try
            End With

            _AudioFile.Dispose()

            _AudioFile = Nothing
        End If

        _DebugWriter.Append("Clearing Recorder Internal variables")
        _PostPauseWriteSampleCount = 0
        _PostResumeIgnoreSampleCount = 0
        _TotalSamplesReceived = 0
        _BaseCurrentSamplesAtLastResume = 0
        _TimeRecordedBeforeLastPause = TimeSpan.Zero
        _WriteDataBufferList.Clear()
        _PreviousBuffer = Nothing
        _DebugWriter.ExitMethod2()
    End Sub

    Public Overrides ReadOnly Property EngineType As EngineTypeEnum
        Get
            Return _EngineType
        End Get
    End Property

    ''' <summary>
    ''' Accepts a device UID of the form id or id|subindex. Val reads the leading number of the part
    ''' after the bar, so a non-numeric or missing part gives sub-index 0. A non-empty id must match
    ''' the Id of an enumerated capture device; otherwise the error is reported and False is
    ''' returned with nothing stored. Blank input stores Nothing as the id and succeeds. Example:
    ''' 'abc|2' stores _DeviceId 'abc' and _DeviceSubIndex 2.
    ''' </summary>
    Public Overrides Function SetDeviceUid(value As String, silentMode As Boolean) As Boolean
        _DebugWriter.EnterMethod2(, $"value:{value}")

        Dim DeviceName As String = ""
        Dim DeviceSubIndex As Integer = 0

        If Not String.IsNullOrWhiteSpace(value) Then
            Dim values As String() = value.Split("|")
            DeviceName = values(0)

            If values.Count > 1 Then
                DeviceSubIndex = Val(values(1))
            Else
                'default will be 0
            End If

            ' The string comparison DeviceName > "" is true for any non-empty name, so an input
            ' such as '|1' skips the lookup.
            If (DeviceName > "") AndAlso (SmxDeviceEnumerator.CaptureDevices.Where(Function(device) device.Id.Equals(DeviceName)).FirstOrDefault Is Nothing) Then
                ReportError($"{String.Format(ErrFindingCaptureDeviceText, DeviceName)}{vbNewLine}{vbNewLine}{ErrDeviceNotFoundExplanationText}", "", silentMode)

                _DebugWriter.ExitMethod2(, "Exit SetDeviceUid as invalid SMX capture Device Id specified", CStr(5), CStr(2))
                Return False
            End If
        Else
            DeviceName = Nothing
        End If

        DeviceUid = value

        _DeviceId = DeviceName
        _DeviceSubIndex = DeviceSubIndex
        _DebugWriter.ExitMethod2()
        Return True

    End Function


    ''' <summary>
    ''' Wakes the close path waiting on _WaveInRecordingStopped once the device has stopped
    ''' delivering data.
    ''' </summary>
    Private Sub _WaveInRecorder_RecordingStopped(sender As Object, e As StoppedEventArgs) Handles _WaveInRecorder.RecordingStopped
        _WaveInRecordingStopped.Set()
    End Sub

    ''' <summary>
    ''' Polls the exact position every 50 ms and pushes it through UpdateAudioTimes only when it
    ''' differs from RecordedTime; exceptions are swallowed because nothing on the timer thread
    ''' could handle them.
    ''' </summary>
    Private Sub _PositionTimer_Elapsed(sender As Object, e As Timers.ElapsedEventArgs) Handles _PositionTimer.Elapsed
        If _WaveInRecorder Is Nothing Then
            _PositionTimer.Stop()
        ElseIf Not _InhibitPositionTimer Then
            Try
                Dim presentTime = GetExactCurrentPosition()

                If RecordedTime <> presentTime Then
                    UpdateAudioTimes(presentTime, True)
                End If
            Catch ex As Exception
                'ignore 
            End Try
        End If

    End Sub

#End Region

#Region "Privates"

    ''' <summary>
    ''' Creates a fresh token source and a task that loops until cancelled: each pass waits up to
    ''' 100 ms for the signal, drains the queue into the write list (also feeding the realtime peak
    ''' file when enabled), and flushes to the file once the trigger count is reached.
    ''' </summary>
    Private Sub StartFileWriterLoop()
        _DebugWriter.Append("StartFileWriterLoop")

        _FileWriterCancellationTokenSource = New CancellationTokenSource()

        Dim cancellationToken = _FileWriterCancellationTokenSource.Token

        _FileWriterLoopTask = New Task(Sub()
                                           _DebugWriter.Append("DoFileWriterLoop Start")
                                           While Not cancellationToken.IsCancellationRequested
                                               Try
                                                   ' Cancellation during the wait throws
                                                   ' OperationCanceledException, which ends the loop at
                                                   ' once without a further flush.
                                                   _ProcessBuffersRequested.Wait(100, cancellationToken)
                                               Catch ex As OperationCanceledException
                                                   Exit While
                                               Catch ex As Exception
                                                   ' Ignore
                                               End Try

                                               Try
                                                   Dim c As Integer = 0
                                                   Dim Buff As New AudioArrayBuffer

                                                   ' Each dequeued block is added under the lock so a
                                                   ' flush never copies a half-appended block.
                                                   Do While _BufferQueue.TryDequeue(Buff)
                                                       c += 1
                                                       SyncLock _WriteDataLock
                                                           _WriteDataBufferList.AddRange(Buff.Data)
                                                           If _WritePeakFile Then
                                                               _PeakFile.WriteRealtimePeakFile(Buff.Data)
                                                           End If
                                                       End SyncLock

                                                   Loop
                                               Catch ex As Exception
                                                   'left to catch up soon
                                               End Try

                                               ' Or evaluates both sides; a pass that sees
                                               ' cancellation here writes out whatever has
                                               ' accumulated, even below the trigger count.
                                               If _WriteDataBufferList.Count >= _WriteDataBufferToFileTriggerSampleCount Or cancellationToken.IsCancellationRequested Then
                                                   'need to write to file

                                                   Dim NumberSamples As Integer = _WriteDataBufferList.Count

                                                   If NumberSamples > 0 Then
                                                       _DebugWriter.Append($"Copying {NumberSamples} bytes from Write Buffer to local variable")

                                                       ' The list is copied to an array and cleared inside
                                                       ' the lock, then written outside it so disk I/O does
                                                       ' not hold the lock. Clearing happens in Finally, so
                                                       ' a failed copy drops that block rather than
                                                       ' retrying it.
                                                       Dim WriteDataArray(0 To NumberSamples - 1) As Short

                                                       Dim Success As Boolean = False
                                                       SyncLock _WriteDataLock
                                                           Try
                                                               _WriteDataBufferList.CopyTo(WriteDataArray, 0)
                                                               Success = True
                                                           Catch ex As Exception
                                                           Finally
                                                               _WriteDataBufferList.Clear()
                                                           End Try
                                                       End SyncLock

                                                       If Success Then
                                                           _DebugWriter.Append($"Flushing to disk '{ToInvariantString(NumberSamples)}'")
                                                           _AudioFile.AddSamples(WriteDataArray)
                                                       End If
                                                   End If
                                               End If

                                               'clear the signal
                                               _ProcessBuffersRequested.Reset()
                                           End While

                                           _DebugWriter.Append("DoFileWriterLoop Finish")

                                       End Sub)

        Try
            ' Start schedules the loop on the thread pool.
            _FileWriterLoopTask.Start()
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Ends the writer task: setting the signal wakes its wait, cancelling stops further passes,
    ''' and GetResult blocks until the task has returned. Both fields are then cleared, so a second
    ''' call from close or abandon returns at the guard.
    ''' </summary>
    Private Sub FinishFileWriterLoop()
        _DebugWriter.EnterMethod2()
        If _FileWriterCancellationTokenSource Is Nothing OrElse _FileWriterLoopTask Is Nothing Then
            _DebugWriter.ExitMethod2(, "No file writer to finish")
            Exit Sub
        End If
        _ProcessBuffersRequested.Set()
        _FileWriterCancellationTokenSource.Cancel()

        _FileWriterLoopTask.GetAwaiter.GetResult()
        _FileWriterLoopTask = Nothing
        _FileWriterCancellationTokenSource = Nothing
        _DebugWriter.ExitMethod2()
    End Sub

#End Region

End Class
