''' <summary>
''' Declares the jog, shuttle, seek, selection, button and record operations of a media view, with a
''' direction enum whose aliases share the values of the two step directions.
''' </summary>
Public Interface IJogable
  Inherits IMediaView

  Enum JogDirection

    ''' <summary>
    ''' Backwards and Forwards are -1 and +1, so an Integer cast gives the step sign.
    ''' </summary>
    Backwards = -1
    None = 0
    Forwards = 1
    Left = Backwards
    Right = Forwards
    Back = Backwards
    Forward = Forwards
    ''' <summary>
    ''' Shuttle lies outside the -1 to +1 step range, so casting it to Integer gives 2, not a step
    ''' sign.
    ''' </summary>
    Shuttle = 2

  End Enum

  Sub DoJog(jog As JogDirection)

  Sub DoShuttleStart(shuttleAmount As Integer)
  Sub DoShuttleChanged(shuttleAmount As Integer)
  Sub DoShuttleFinish()

  Function SeekForwardAsync(seekAmount As TimeSpan) As Task
  Sub SeekBackward()
  Function SeekBackwardAsync(seekAmount As TimeSpan) As Task
  Sub SetSelection(startTime As TimeSpan, duration As TimeSpan)
  Sub ProcessButton(buttonKey As String)
  Sub RecordAction()
  Sub UpdateAudioPosition(newPosition As TimeSpan, updateWaveDisplay As Boolean)

End Interface
