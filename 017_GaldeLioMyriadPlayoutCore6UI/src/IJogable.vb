Public Interface IJogable
  Inherits IMediaView

  Enum JogDirection

    ''' <summary>
    ''' Backwards and Forwards are -1 and +1, so an Integer cast gives the step sign.
    ''' </summary>
    Backwards = -1
    None = 0
    Forwards = 1

  End Enum

  Sub DoJog(jog As JogDirection)

  Sub DoShuttleStart(shuttleAmount As Integer)
  Sub DoShuttleChanged(shuttleAmount As Integer)
  Sub DoShuttleFinish()

End Interface
