''' <summary>
''' A source of audio for the player: a file, a network stream or a line input. The player thread
''' pulls samples with GetSample; Seek, Start, Stop and Flush are requests from the reader thread.
''' </summary>
Public Interface ISmxSourceReader
  Inherits IDisposable

  Enum ConnectionStateEnum As Integer
    Disconnected = 0
    Connecting = 1
    Connected = 2
    Buffering = 3
    Closing = 4
    Closed = 5
  End Enum

  Enum ReadStateEnum As Integer
    Stopped = 0
    Started = 1
  End Enum

  Enum BufferingStateEnum As Integer
    Idle = 0
    Buffering = 1
  End Enum

  ReadOnly Property CanSeek As Boolean
  ReadOnly Property CanPause As Boolean
  Property ReadTimeout As TimeSpan
  ReadOnly Property BufferedDuration As TimeSpan
  ReadOnly Property TimeBuffering As TimeSpan
  Property IsEof As Boolean
  Property Format As SmxTypes.WAVEFORMATEX
  Property Duration As TimeSpan
  Property ConnectionState As ConnectionStateEnum

  Sub Init()
  Sub OpenSource(params As SmxOpenSourceParams)
  Sub Start()
  Sub [Stop]()
  Sub Flush()
  Sub Close()
  Sub ClearSamples()
  Function Seek(position As TimeSpan) As Boolean
  Function GetSample() As SmxSampleInfo
  Function PeekSample() As SmxSampleInfo

End Interface

''' <summary>
''' A source reader that reports the counters of its network connection.
''' </summary>
Public Interface ISmxSourceStatistics
  Function GetStatistics() As MediaFoundation.NetworkSourceStatistics
End Interface
