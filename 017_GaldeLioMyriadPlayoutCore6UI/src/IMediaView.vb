''' <summary>
''' Lets callers drive a media view's playback: toggle play and pause, stop, and a separate play
''' entry point.
''' </summary>
Public Interface IMediaView

  Sub DoPlayPause()
  Sub DoPlayHook()
  Sub DoStop()

End Interface
