''' <summary>
''' A piece of audio queued for the render device: 16-bit stereo frames held one per Int32 until
''' the player post-processes them into the device layout. RealTimestamp and RealDuration are in
''' source time; LoopIndex and LoopIteration tell which loop, and which pass of it, the audio was
''' read in (-1 when none).
''' </summary>
Friend Class AudioBuffer

  Public Sub New(duration As TimeSpan,
                 timestamp As TimeSpan,
                 rate As Single,
                 loopIteration As Integer,
                 loopIndex As Integer,
                 data As Integer(),
                 dataLength As Integer,
                 isRented As Boolean,
                 addedToBufferDateStamp As Date)
    RealDuration = duration
    RealTimestamp = timestamp
    Me.Rate = If(rate > 0, rate, 1.0F)
    Me.LoopIteration = loopIteration
    Me.LoopIndex = loopIndex
    Me.Data = data
    Me.DataLength = dataLength
    Me.IsRented = isRented
    Me.AddedToBufferDateStamp = addedToBufferDateStamp
  End Sub

  Public ReadOnly Property RealDuration As TimeSpan
  Public ReadOnly Property RealTimestamp As TimeSpan
  Public ReadOnly Property Rate As Single
  Public ReadOnly Property LoopIteration As Integer
  Public ReadOnly Property LoopIndex As Integer
  Public ReadOnly Property AddedToBufferDateStamp As Date

  ''' <summary>
  ''' How long the buffer plays for: its source duration divided by the rate.
  ''' </summary>
  Public ReadOnly Property Duration As TimeSpan
    Get
      Return TimeSpan.FromTicks(CLng(RealDuration.Ticks / Rate))
    End Get
  End Property

  Public Property Data As Integer()
  ''' <summary>Int32s of Data in use.</summary>
  Public Property DataLength As Integer
  ''' <summary>Int32s of Data already copied to the device.</summary>
  Public Property DataOffset As Integer
  ''' <summary>Data was rented from the shared Int32 pool and goes back to it.</summary>
  Public Property IsRented As Boolean
  Public Property IsPostProcessed As Boolean

  ''' <summary>
  ''' Hands a rented array back to its pool; the buffer holds no data afterwards.
  ''' </summary>
  Public Sub ReleaseData()
    If IsRented AndAlso Data IsNot Nothing Then
      Buffers.ArrayPool(Of Integer).Shared.Return(Data)
    End If
    IsRented = False
    Data = Nothing
  End Sub

End Class
