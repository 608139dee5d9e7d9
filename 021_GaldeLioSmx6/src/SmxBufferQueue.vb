''' <summary>
''' The player's queue of audio waiting for the render device. Buffers at the play rate and
''' sample rate of the output go straight into the queue; any other audio is first held as
''' unprocessed and time-stretched by PushAndPopNextStretchedBuffers. GetNext hands the front
''' buffer to the player for post-processing (gain, channel routing, peaks) once, the first time
''' it is rendered. The reader thread fills the queue while the player thread empties it, so each
''' call holds the queue's lock.
''' </summary>
Friend Class SmxBufferQueue
  Implements IDisposable

  Private ReadOnly _player As SmxPlayer
  Private ReadOnly _profile As SoundTouchProfile
  Private ReadOnly _bufferSize As TimeSpan
  Private ReadOnly _sourceFormat As SmxTypes.WAVEFORMATEX
  Private ReadOnly _outputFormat As SmxTypes.WAVEFORMATEX

  Private ReadOnly _queue As New LinkedList(Of AudioBuffer)
  Private ReadOnly _unprocessed As New Queue(Of AudioBuffer)
  Private ReadOnly _lock As New Object
  Private _position As TimeSpan

  ' Time stretcher state: frames waiting for the tempo stage, the overlap-add accumulator, and
  ' frames waiting for the resampling stage, each with its fractional read position.
  Private ReadOnly _tempoInput As New List(Of Integer)
  Private _tempoReadPosition As Double
  Private _overlapLeft As Double()
  Private _overlapRight As Double()
  Private ReadOnly _resampleInput As New List(Of Integer)
  Private _resampleReadPosition As Double

  Public Sub New(player As SmxPlayer,
                 profile As SoundTouchProfile,
                 bufferSize As TimeSpan,
                 sourceFormat As SmxTypes.WAVEFORMATEX,
                 outputFormat As SmxTypes.WAVEFORMATEX)
    _player = player
    _profile = profile
    _bufferSize = bufferSize
    _sourceFormat = sourceFormat
    _outputFormat = outputFormat
  End Sub

  ''' <summary>
  ''' Whether audio has to pass through the stretcher: the rate is not 1, or the source and output
  ''' sample rates differ.
  ''' </summary>
  Private ReadOnly Property NeedsProcessing As Boolean
    Get
      Return _profile.IsStretching OrElse
             (_sourceFormat.nSamplesPerSec <> 0 AndAlso _outputFormat.nSamplesPerSec <> 0 AndAlso
              _sourceFormat.nSamplesPerSec <> _outputFormat.nSamplesPerSec)
    End Get
  End Property

  ''' <summary>
  ''' The source time of all audio waiting to be played, stretched or not.
  ''' </summary>
  Public ReadOnly Property Queued As TimeSpan
    Get
      SyncLock _lock
        Dim lTotal As TimeSpan = TimeSpan.Zero
        For Each lBuffer In _queue
          lTotal += lBuffer.RealDuration
        Next
        For Each lBuffer In _unprocessed
          lTotal += lBuffer.RealDuration
        Next
        Return lTotal
      End SyncLock
    End Get
  End Property

  ''' <summary>
  ''' Source frames still to be played, including those waiting in the stretcher.
  ''' </summary>
  Public ReadOnly Property AvailableSamples As Long
    Get
      SyncLock _lock
        Dim lRate As Double = If(_sourceFormat.nSamplesPerSec > 0, _sourceFormat.nSamplesPerSec, Smx.EngineSampleRate)
        Dim lTotal As Long = UnprocessedSamples
        For Each lBuffer In _queue
          Dim lRemaining As Double = If(lBuffer.DataLength > 0, 1.0 - lBuffer.DataOffset / CDbl(lBuffer.DataLength), 0.0)
          lTotal += CLng(Math.Ceiling(lBuffer.RealDuration.TotalSeconds * lRate * lRemaining))
        Next
        Return lTotal
      End SyncLock
    End Get
  End Property

  ''' <summary>
  ''' Frames not yet through the stretcher.
  ''' </summary>
  Public ReadOnly Property UnprocessedSamples As Long
    Get
      SyncLock _lock
        Dim lTotal As Long = _tempoInput.Count + _resampleInput.Count
        For Each lBuffer In _unprocessed
          lTotal += lBuffer.DataLength
        Next
        Return lTotal
      End SyncLock
    End Get
  End Property

  Public Sub Add(buffer As AudioBuffer)
    If buffer Is Nothing Then Return
    SyncLock _lock
      If NeedsProcessing Then
        _unprocessed.Enqueue(buffer)
      Else
        _queue.AddLast(buffer)
      End If
    End SyncLock
  End Sub

  ''' <summary>
  ''' The front buffer without processing it, or Nothing.
  ''' </summary>
  Public Function PeekNext() As AudioBuffer
    SyncLock _lock
      Return _queue.First?.Value
    End SyncLock
  End Function

  ''' <summary>
  ''' The front buffer, post-processed by the player the first time it is handed out. It stays at
  ''' the front until RemoveFront, so a part-rendered buffer is handed out again.
  ''' </summary>
  Public Function GetNext() As AudioBuffer
    SyncLock _lock
      Dim lBuffer As AudioBuffer = _queue.First?.Value
      If lBuffer IsNot Nothing AndAlso Not lBuffer.IsPostProcessed Then
        Dim lOldData As Integer() = lBuffer.Data
        Dim lOldIsRented As Boolean = lBuffer.IsRented
        _player.PostProcessBuffer(lBuffer)
        If lOldIsRented AndAlso lOldData IsNot Nothing AndAlso Not ReferenceEquals(lOldData, lBuffer.Data) Then
          Buffers.ArrayPool(Of Integer).Shared.Return(lOldData)
          lBuffer.IsRented = False
        End If
        lBuffer.IsPostProcessed = True
      End If
      Return lBuffer
    End SyncLock
  End Function

  Public Sub GetBack(ByRef buffer As AudioBuffer)
    SyncLock _lock
      buffer = _queue.Last?.Value
    End SyncLock
  End Sub

  Public Sub RemoveFront()
    SyncLock _lock
      If _queue.First Is Nothing Then Return
      Dim lBuffer As AudioBuffer = _queue.First.Value
      _queue.RemoveFirst()
      _position = lBuffer.RealTimestamp + lBuffer.RealDuration
      lBuffer.ReleaseData()
    End SyncLock
  End Sub

  ''' <summary>
  ''' Drops the queued passes of a loop after the one being played: every buffer read in the loop
  ''' with a later iteration.
  ''' </summary>
  Public Sub DumpLoop(loopIndex As Integer, currentIteration As UInteger)
    SyncLock _lock
      Dim lNode As LinkedListNode(Of AudioBuffer) = _queue.First
      While lNode IsNot Nothing
        Dim lNext As LinkedListNode(Of AudioBuffer) = lNode.Next
        If IsLaterPass(lNode.Value, loopIndex, currentIteration) Then
          lNode.Value.ReleaseData()
          _queue.Remove(lNode)
        End If
        lNode = lNext
      End While

      Dim lKeep As New List(Of AudioBuffer)
      While _unprocessed.Count > 0
        Dim lBuffer As AudioBuffer = _unprocessed.Dequeue()
        If IsLaterPass(lBuffer, loopIndex, currentIteration) Then
          lBuffer.ReleaseData()
        Else
          lKeep.Add(lBuffer)
        End If
      End While
      lKeep.ForEach(Sub(b) _unprocessed.Enqueue(b))
    End SyncLock
  End Sub

  Private Shared Function IsLaterPass(buffer As AudioBuffer, loopIndex As Integer, currentIteration As UInteger) As Boolean
    Return buffer.LoopIndex = loopIndex AndAlso buffer.LoopIteration > currentIteration
  End Function

  ''' <summary>
  ''' Sets the source time the queue starts from, after a seek; the stretcher starts afresh.
  ''' </summary>
  Public Sub SetPosition(position As TimeSpan)
    SyncLock _lock
      _position = position
      ResetStretcher()
    End SyncLock
  End Sub

  ''' <summary>
  ''' At the end of the source: the audio still held by the stretcher is queued.
  ''' </summary>
  Public Sub Flush()
    SyncLock _lock
      PushAndPopNextStretchedBuffers()
      Dim lTail As New List(Of Integer)
      If _overlapLeft IsNot Nothing Then
        For i As Integer = 0 To _overlapLeft.Length \ 2 - 1
          lTail.Add(ToFrame(_overlapLeft(i), _overlapRight(i)))
        Next
      End If
      Dim lOutput As New List(Of Integer)
      Resample(lTail, lOutput)
      ' The last frames have no neighbour to interpolate towards, so they are held. The small
      ' margin keeps a read position that rounding left just short of the end from adding a frame.
      Dim lStep As Double = ResampleStep
      While _resampleReadPosition + 0.000001 < _resampleInput.Count
        lOutput.Add(_resampleInput(CInt(Math.Floor(_resampleReadPosition))))
        _resampleReadPosition += lStep
      End While
      If lOutput.Count > 0 Then
        Dim lFrames As Integer = lOutput.Count
        Dim lDuration As TimeSpan = TimeSpan.FromTicks(CLng(lFrames * CDbl(SmxTypes.ONE_REFERENCE_TIME_IN_SECS) / OutputRate))
        _queue.AddLast(New AudioBuffer(lDuration, _position, 1.0F, -1, -1, lOutput.ToArray, lFrames, False, Date.UtcNow))
      End If
      ResetStretcher()
    End SyncLock
  End Sub

  ''' <summary>
  ''' Passes the unprocessed buffers through the stretcher; what each gives out is queued as a
  ''' buffer carrying that input's source time and loop.
  ''' </summary>
  Public Sub PushAndPopNextStretchedBuffers()
    SyncLock _lock
      While _unprocessed.Count > 0
        Dim lInput As AudioBuffer = _unprocessed.Dequeue()
        Dim lOutput As New List(Of Integer)
        Stretch(lInput.Data, lInput.DataLength, lOutput)
        If lOutput.Count > 0 Then
          _queue.AddLast(New AudioBuffer(lInput.RealDuration, lInput.RealTimestamp, lInput.Rate, lInput.LoopIteration, lInput.LoopIndex,
                                         lOutput.ToArray, lOutput.Count, False, lInput.AddedToBufferDateStamp))
        End If
        lInput.ReleaseData()
      End While
    End SyncLock
  End Sub

  Public Sub Clear()
    SyncLock _lock
      For Each lBuffer In _queue
        lBuffer.ReleaseData()
      Next
      _queue.Clear()
      For Each lBuffer In _unprocessed
        lBuffer.ReleaseData()
      Next
      _unprocessed.Clear()
      ResetStretcher()
    End SyncLock
  End Sub

#Region " Stretcher "

  Private ReadOnly Property OutputRate As Double
    Get
      Return If(_outputFormat.nSamplesPerSec > 0, CDbl(_outputFormat.nSamplesPerSec), Smx.EngineSampleRate)
    End Get
  End Property

  Private ReadOnly Property SourceRate As Double
    Get
      Return If(_sourceFormat.nSamplesPerSec > 0, CDbl(_sourceFormat.nSamplesPerSec), OutputRate)
    End Get
  End Property

  Private Sub ResetStretcher()
    _tempoInput.Clear()
    _tempoReadPosition = 0
    _overlapLeft = Nothing
    _overlapRight = Nothing
    _resampleInput.Clear()
    _resampleReadPosition = 0
  End Sub

  ''' <summary>
  ''' With the pitch kept, the tempo stage changes the speed by overlap-adding windowed segments
  ''' of the source; the resampling stage then converts to the output sample rate, taking the
  ''' rate along when the pitch follows it.
  ''' </summary>
  Private Sub Stretch(data As Integer(), dataLength As Integer, output As List(Of Integer))
    If data Is Nothing OrElse dataLength <= 0 Then Return
    Dim lFrames As New List(Of Integer)(dataLength)
    For i As Integer = 0 To dataLength - 1
      lFrames.Add(data(i))
    Next
    If _profile.PreservePitch AndAlso _profile.IsStretching Then
      Dim lTempoOutput As New List(Of Integer)
      ChangeTempo(lFrames, lTempoOutput)
      Resample(lTempoOutput, output)
    Else
      Resample(lFrames, output)
    End If
  End Sub

  ''' <summary>
  ''' Overlap-add with 40 ms Hann windows at half overlap: each window is read from the source a
  ''' rate's worth of hops further on, and written one hop further on, so the speed changes and
  ''' the pitch does not.
  ''' </summary>
  Private Sub ChangeTempo(input As List(Of Integer), output As List(Of Integer))
    _tempoInput.AddRange(input)
    Dim lWindow As Integer = Math.Max(64, CInt(SourceRate * 0.04) \ 2 * 2)
    Dim lHopOut As Integer = lWindow \ 2
    Dim lHopIn As Double = lHopOut * _profile.Rate
    If _overlapLeft Is Nothing Then
      _overlapLeft = New Double(lWindow - 1) {}
      _overlapRight = New Double(lWindow - 1) {}
    End If

    While CInt(Math.Floor(_tempoReadPosition)) + lWindow <= _tempoInput.Count
      Dim lStart As Integer = CInt(Math.Floor(_tempoReadPosition))
      For k As Integer = 0 To lWindow - 1
        Dim lWeight As Double = 0.5 - 0.5 * Math.Cos(2 * Math.PI * k / lWindow)
        Dim lSample As New SmxTypes.Sample32(_tempoInput(lStart + k))
        _overlapLeft(k) += lSample.Left * lWeight
        _overlapRight(k) += lSample.Right * lWeight
      Next
      For k As Integer = 0 To lHopOut - 1
        output.Add(ToFrame(_overlapLeft(k), _overlapRight(k)))
      Next
      Array.Copy(_overlapLeft, lHopOut, _overlapLeft, 0, lWindow - lHopOut)
      Array.Copy(_overlapRight, lHopOut, _overlapRight, 0, lWindow - lHopOut)
      Array.Clear(_overlapLeft, lWindow - lHopOut, lHopOut)
      Array.Clear(_overlapRight, lWindow - lHopOut, lHopOut)
      _tempoReadPosition += lHopIn
    End While

    Dim lConsumed As Integer = Math.Min(CInt(Math.Floor(_tempoReadPosition)), _tempoInput.Count)
    _tempoInput.RemoveRange(0, lConsumed)
    _tempoReadPosition -= lConsumed
  End Sub

  ''' <summary>
  ''' Linear interpolation at a step of source frames per output frame: the sample-rate ratio,
  ''' times the rate when the pitch is not kept. With the anti-alias filter, a step above one
  ''' frame averages the frames it passes over.
  ''' </summary>
  Private Sub Resample(input As List(Of Integer), output As List(Of Integer))
    Dim lStep As Double = ResampleStep
    If lStep.Equals(1.0) AndAlso _resampleInput.Count = 0 Then
      output.AddRange(input)
      Return
    End If

    _resampleInput.AddRange(input)
    While CInt(Math.Floor(_resampleReadPosition)) + 1 < _resampleInput.Count
      Dim lIndex As Integer = CInt(Math.Floor(_resampleReadPosition))
      Dim lFraction As Double = _resampleReadPosition - lIndex
      Dim lA As New SmxTypes.Sample32(_resampleInput(lIndex))
      Dim lB As New SmxTypes.Sample32(_resampleInput(lIndex + 1))
      Dim lLeft As Double = lA.Left + (lB.Left - lA.Left) * lFraction
      Dim lRight As Double = lA.Right + (lB.Right - lA.Right) * lFraction
      If _profile.UseAntiAliasFilter AndAlso lStep > 1 Then
        Dim lLast As Integer = Math.Min(_resampleInput.Count - 1, CInt(Math.Floor(_resampleReadPosition + lStep)))
        Dim lCount As Integer = 1
        For j As Integer = lIndex + 1 To lLast
          Dim lS As New SmxTypes.Sample32(_resampleInput(j))
          lLeft += lS.Left
          lRight += lS.Right
          lCount += 1
        Next
        lLeft /= lCount
        lRight /= lCount
      End If
      output.Add(ToFrame(lLeft, lRight))
      _resampleReadPosition += lStep
    End While

    Dim lConsumed As Integer = Math.Min(CInt(Math.Floor(_resampleReadPosition)), _resampleInput.Count)
    _resampleInput.RemoveRange(0, lConsumed)
    _resampleReadPosition -= lConsumed
  End Sub

  ''' <summary>
  ''' Source frames per output frame in the resampling stage.
  ''' </summary>
  Private ReadOnly Property ResampleStep As Double
    Get
      Dim lStep As Double = SourceRate / OutputRate
      If Not _profile.PreservePitch Then lStep *= _profile.Rate
      Return lStep
    End Get
  End Property

  Private Shared Function ToFrame(left As Double, right As Double) As Integer
    Dim lSample As New SmxTypes.Sample32(0)
    lSample.Left = SmxMethods.ClampShort(CInt(Math.Round(left)))
    lSample.Right = SmxMethods.ClampShort(CInt(Math.Round(right)))
    Return lSample.Sample
  End Function

#End Region

  Public Sub Dispose() Implements IDisposable.Dispose
    Clear()
  End Sub

End Class
