''' <summary>
''' The source reader for .opus files: it hands the player the samples SmxOpusReader decodes.
''' </summary>
Friend Class SmxOpusCoreReader
  Implements ISmxSourceReader

  Private _reader As SmxOpusReader

  Public ReadOnly Property CanSeek As Boolean Implements ISmxSourceReader.CanSeek
    Get
      Return True
    End Get
  End Property

  Public ReadOnly Property CanPause As Boolean Implements ISmxSourceReader.CanPause
    Get
      Return True
    End Get
  End Property

  Public Property ReadTimeout As TimeSpan Implements ISmxSourceReader.ReadTimeout

  ''' <summary>
  ''' The file is decoded on demand, so nothing is held ahead of the player.
  ''' </summary>
  Public ReadOnly Property BufferedDuration As TimeSpan Implements ISmxSourceReader.BufferedDuration
    Get
      Return TimeSpan.Zero
    End Get
  End Property

  Public ReadOnly Property TimeBuffering As TimeSpan Implements ISmxSourceReader.TimeBuffering
    Get
      Return TimeSpan.Zero
    End Get
  End Property

  Public Property IsEof As Boolean Implements ISmxSourceReader.IsEof
  Public Property Format As SmxTypes.WAVEFORMATEX Implements ISmxSourceReader.Format
  Public Property Duration As TimeSpan Implements ISmxSourceReader.Duration
  Public Property ConnectionState As ISmxSourceReader.ConnectionStateEnum Implements ISmxSourceReader.ConnectionState
  Public Property ReadState As ISmxSourceReader.ReadStateEnum

  Public Sub Init() Implements ISmxSourceReader.Init
  End Sub

  Public Sub OpenSource(params As SmxOpenSourceParams) Implements ISmxSourceReader.OpenSource
    ConnectionState = ISmxSourceReader.ConnectionStateEnum.Connecting
    Try
      _reader = SmxOpusReader.CreateFromUrlAsync(params.AudioSource, params.OpenTimeout).GetAwaiter().GetResult()
      Duration = _reader.Duration
      Format = _reader.WaveFormat
      IsEof = False
      ConnectionState = ISmxSourceReader.ConnectionStateEnum.Connected
    Catch
      ConnectionState = ISmxSourceReader.ConnectionStateEnum.Disconnected
      Throw
    End Try
  End Sub

  Public Sub Start() Implements ISmxSourceReader.Start
    ReadState = ISmxSourceReader.ReadStateEnum.Started
  End Sub

  Public Sub [Stop]() Implements ISmxSourceReader.Stop
    ReadState = ISmxSourceReader.ReadStateEnum.Stopped
  End Sub

  Public Sub Flush() Implements ISmxSourceReader.Flush
  End Sub

  Public Sub ClearSamples() Implements ISmxSourceReader.ClearSamples
  End Sub

  Public Function Seek(position As TimeSpan) As Boolean Implements ISmxSourceReader.Seek
    If _reader Is Nothing Then Return False
    Dim lOk As Boolean = _reader.Seek(position) = 0
    If lOk Then IsEof = False
    Return lOk
  End Function

  ''' <summary>
  ''' The next decoded sample. A sample flagged end of stream or error ends the source.
  ''' </summary>
  Public Function GetSample() As SmxSampleInfo Implements ISmxSourceReader.GetSample
    If _reader Is Nothing Then Return Nothing
    Dim lSample As SmxSampleInfo = _reader.GetSample()
    If (lSample.StreamFlags And (SmxSampleFlags.EndOfStream Or SmxSampleFlags.Error)) <> 0 Then
      IsEof = True
    End If
    Return lSample
  End Function

  Public Function PeekSample() As SmxSampleInfo Implements ISmxSourceReader.PeekSample
    Return Nothing
  End Function

  Public Sub Close() Implements ISmxSourceReader.Close
    _reader?.Dispose()
    _reader = Nothing
    ConnectionState = ISmxSourceReader.ConnectionStateEnum.Closed
  End Sub

  Public Sub Dispose() Implements IDisposable.Dispose
    Close()
  End Sub

End Class
