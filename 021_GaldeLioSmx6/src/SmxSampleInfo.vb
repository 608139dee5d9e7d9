Imports GaldeLio.Smx6.MediaFoundation

''' <summary>
''' Flags of a sample, with the values of the source reader's MF_SOURCE_READER_FLAG.
''' </summary>
<Flags>
Public Enum SmxSampleFlags As Integer
  None = 0
  [Error] = MF_SOURCE_READER_FLAG.MF_SOURCE_READERF_ERROR
  EndOfStream = MF_SOURCE_READER_FLAG.MF_SOURCE_READERF_ENDOFSTREAM
  StreamTick = MF_SOURCE_READER_FLAG.MF_SOURCE_READERF_STREAMTICK
End Enum

''' <summary>
''' One piece of audio read from a source: a Media Foundation sample, or a byte or short array of
''' 16-bit PCM. A rented array goes back to its pool once the player has copied it.
''' </summary>
Public Class SmxSampleInfo

  Public Enum DataTypeEnum As Integer
    MFSample = 0
    ByteArray = 1
    ShortArray = 2
  End Enum

  Public Sub New()
  End Sub

  Public Sub New(hResult As Integer,
                 streamFlags As MF_SOURCE_READER_FLAG,
                 sample As IMFSample,
                 timestamp As TimeSpan,
                 duration As TimeSpan)
    Me.HResult = hResult
    Me.StreamFlags = streamFlags
    Me.MFSample = sample
    Me.Timestamp = timestamp
    Me.Duration = duration
  End Sub

  Public Property HResult As Integer
  Public Property StreamFlags As MF_SOURCE_READER_FLAG
  Public Property MFSample As IMFSample
  Public Property Timestamp As TimeSpan
  Public Property Duration As TimeSpan

  Public Property ByteArray As Byte()
  Public Property ByteCount As UInteger
  Public Property ByteArrayIsRented As Boolean
  Public Property ShortArray As Short()
  Public Property ShortCount As UInteger
  Public Property ShortArrayIsRented As Boolean

  Private _dataType As DataTypeEnum?

  ''' <summary>
  ''' Unless set, the type follows the data held: a short array, else a byte array, else a Media
  ''' Foundation sample.
  ''' </summary>
  Public Property DataType As DataTypeEnum
    Get
      If _dataType.HasValue Then Return _dataType.Value
      If ShortArray IsNot Nothing Then Return DataTypeEnum.ShortArray
      If ByteArray IsNot Nothing Then Return DataTypeEnum.ByteArray
      Return DataTypeEnum.MFSample
    End Get
    Set(value As DataTypeEnum)
      _dataType = value
    End Set
  End Property

  ''' <summary>
  ''' Releases what the sample holds: the Media Foundation sample and any rented array.
  ''' </summary>
  Friend Sub Release()
    SmxMethods.FinalReleaseComObject(_MFSample, "sample")
    If ByteArrayIsRented AndAlso ByteArray IsNot Nothing Then Buffers.ArrayPool(Of Byte).Shared.Return(ByteArray)
    If ShortArrayIsRented AndAlso ShortArray IsNot Nothing Then Buffers.ArrayPool(Of Short).Shared.Return(ShortArray)
    ByteArray = Nothing
    ShortArray = Nothing
  End Sub

End Class

''' <summary>
''' The samples a source reader has received and the player has not yet taken, in arrival order.
''' It is filled by the source reader's callback thread and emptied by the player's reader
''' thread.
''' </summary>
Public Class SmxSampleCollection
  Implements IDisposable

  Private ReadOnly _samples As New Queue(Of SmxSampleInfo)
  Private ReadOnly _lock As New Object
  Private _totalDuration As TimeSpan

  Public ReadOnly Property TotalDuration As TimeSpan
    Get
      SyncLock _lock
        Return _totalDuration
      End SyncLock
    End Get
  End Property

  Public ReadOnly Property Count As Integer
    Get
      SyncLock _lock
        Return _samples.Count
      End SyncLock
    End Get
  End Property

  Public Sub Add(sample As SmxSampleInfo)
    If sample Is Nothing Then Return
    SyncLock _lock
      _samples.Enqueue(sample)
      _totalDuration += sample.Duration
    End SyncLock
  End Sub

  ''' <summary>
  ''' Takes the oldest sample, or returns Nothing when there is none.
  ''' </summary>
  Public Function GetNext() As SmxSampleInfo
    SyncLock _lock
      If _samples.Count = 0 Then Return Nothing
      Dim lSample As SmxSampleInfo = _samples.Dequeue()
      _totalDuration -= lSample.Duration
      If _samples.Count = 0 Then _totalDuration = TimeSpan.Zero
      Return lSample
    End SyncLock
  End Function

  Public Function PeekNext() As SmxSampleInfo
    SyncLock _lock
      If _samples.Count = 0 Then Return Nothing
      Return _samples.Peek()
    End SyncLock
  End Function

  ''' <summary>
  ''' Drops every sample, releasing what each holds.
  ''' </summary>
  Public Sub Clear()
    SyncLock _lock
      While _samples.Count > 0
        _samples.Dequeue().Release()
      End While
      _totalDuration = TimeSpan.Zero
    End SyncLock
  End Sub

  Public Sub Dispose() Implements IDisposable.Dispose
    Clear()
  End Sub

End Class
