Imports GaldeLio.Multimedia6
Imports NAudio.Wave

Partial Public Class AudioRecorder

  ''' <summary>
  ''' The position of the recording: the time recorded before the last pause, plus, while
  ''' recording, what the device has captured since the last resume. The device's own position is
  ''' read where it can be, else the samples delivered so far.
  ''' </summary>
  Public Overrides Function GetExactCurrentPosition() As TimeSpan
    If _Status <> StatusEnum.Recording Then Return _TimeRecordedBeforeLastPause

    Dim valuesPerSecond As Double = CInt(DeviceSampleRate) * CInt(DeviceNumberChannels)
    If _WaveInRecorder IsNot Nothing Then
      valuesPerSecond = _WaveInRecorder.WaveFormat.SampleRate * _WaveInRecorder.WaveFormat.Channels
    End If
    If valuesPerSecond <= 0 Then Return _TimeRecordedBeforeLastPause

    Dim presentSample As Long = _TotalSamplesReceived
    Try
      If _WaveInRecorder IsNot Nothing Then presentSample = _WaveInRecorder.GetPosition \ 2
    Catch ex As Exception
      ' The delivered count stands in when the device cannot report its position.
    End Try

    Dim sinceResume As Long = Math.Max(0L, presentSample - _BaseCurrentSamplesAtLastResume)
    Return _TimeRecordedBeforeLastPause + TimeSpan.FromSeconds(sinceResume / valuesPerSecond)
  End Function

  Private Sub _WaveInRecorder_DataAvailable(sender As Object, e As WaveInEventArgs) Handles _WaveInRecorder.DataAvailable
    If e.BytesRecorded <= 0 Then Return
    Dim samples(e.BytesRecorded \ 2 - 1) As Short
    Buffer.BlockCopy(e.Buffer, 0, samples, 0, samples.Length * 2)
    ProcessCapturedSamples(samples)
  End Sub

  ''' <summary>
  ''' Handles one block of interleaved 16-bit samples from the device. Levels are always
  ''' reported. While recording the block is queued for the file, less any samples captured
  ''' before the last resume; after a pause the samples captured before it are still written.
  ''' While waiting for the level, a block holding a sample at or above the trigger level starts
  ''' the recording, with the pre-roll taken from the previous block.
  ''' </summary>
  Friend Sub ProcessCapturedSamples(samples As Short())
    _TotalSamplesReceived += samples.Length
    Dim channels As Integer = If(_WaveInRecorder?.WaveFormat.Channels, CInt(DeviceNumberChannels))
    If channels < 1 Then channels = 1

    Levels = MeasureLevels(samples, channels)

    Select Case _Status
      Case StatusEnum.Recording
        Dim skip As Integer = Math.Min(_PostResumeIgnoreSampleCount, samples.Length)
        _PostResumeIgnoreSampleCount -= skip
        QueueSamples(samples, skip, samples.Length - skip)

      Case StatusEnum.Paused
        Dim take As Integer = Math.Min(_PostPauseWriteSampleCount, samples.Length)
        _PostPauseWriteSampleCount -= take
        QueueSamples(samples, 0, take)

      Case StatusEnum.WaitingForLevel
        If LevelTriggerPercent >= 0 AndAlso MaxPercent(samples) >= LevelTriggerPercent Then
          If ResumeRecording() Then
            ' The trigger block and its pre-roll are written whole, so nothing of them is skipped.
            _PostResumeIgnoreSampleCount = 0
            If _PreviousBuffer IsNot Nothing Then
              Dim rate As Integer = If(_WaveInRecorder?.WaveFormat.SampleRate, CInt(DeviceSampleRate))
              Dim preRoll As Integer = CInt(Math.Min(_PreviousBuffer.Length, LevelTriggerPreRoll.TotalSeconds * rate * channels))
              preRoll -= preRoll Mod channels
              QueueSamples(_PreviousBuffer, _PreviousBuffer.Length - preRoll, preRoll)
            End If
            QueueSamples(samples, 0, samples.Length)
          End If
        End If
    End Select

    _PreviousBuffer = samples
  End Sub

  Private Sub QueueSamples(samples As Short(), offset As Integer, count As Integer)
    If count <= 0 Then Return
    Dim data(count - 1) As Short
    Array.Copy(samples, offset, data, 0, count)
    _BufferQueue.Enqueue(New AudioArrayBuffer With {.Data = data})
    _ProcessBuffersRequested.Set()
  End Sub

  ''' <summary>
  ''' The highest level of the left and right channels as percentages of full scale; a mono block
  ''' reports the same level for both.
  ''' </summary>
  Private Shared Function MeasureLevels(samples As Short(), channels As Integer) As LevelsStructure
    Dim left As Integer = 0
    Dim right As Integer = 0
    For i As Integer = 0 To samples.Length - 1
      Dim value As Integer = Math.Abs(CInt(samples(i)))
      If channels = 1 OrElse i Mod channels = 0 Then
        left = Math.Max(left, value)
        If channels = 1 Then right = left
      Else
        right = Math.Max(right, value)
      End If
    Next
    Return New LevelsStructure(Math.Min(100, left * 100.0 / Short.MaxValue), Math.Min(100, right * 100.0 / Short.MaxValue))
  End Function

  Private Shared Function MaxPercent(samples As Short()) As Double
    Dim peak As Integer = 0
    For Each sample In samples
      peak = Math.Max(peak, Math.Abs(CInt(sample)))
    Next
    Return peak * 100.0 / Short.MaxValue
  End Function

End Class
