Imports GaldeLio.Smx6

''' <summary>
''' What a playback engine reports to the player that owns it: opening, playing, pausing, the end
''' of the audio, loops, errors, stream metadata and the state of a stream's connection.
''' </summary>
Public Interface IPlayerCallback

  ''' <summary>
  ''' Why the audio ended, and whether the end was found by the owner's position check rather
  ''' than by the engine.
  ''' </summary>
  Class MediaEndReachedEventArgs
    Inherits EventArgs

    Public Property Reason As SmxTypes.AudioEndReachedReasonEnum = SmxTypes.AudioEndReachedReasonEnum.EndOfFileReached
    Public Property FromPositionUpdate As Boolean

    Public Sub New()
    End Sub

    Public Sub New(reason As SmxTypes.AudioEndReachedReasonEnum)
      Me.Reason = reason
    End Sub
  End Class

  Sub Initialised()
  Sub Playing()
  Sub Paused()
  Sub Terminated()
  Sub MediaEndReached(sender As PlayerBase, e As MediaEndReachedEventArgs)
  Sub PlayerError(errorCode As Integer, errorMessage As String)
  Sub LoopCompleted(sender As PlayerBase, e As SmxLoopEndedEventArgs)
  Sub OnStreamMetadata(metadata As List(Of Tuple(Of String, String)))
  Sub SourceReaderConnectionStateChanged(newState As ISmxSourceReader.ConnectionStateEnum)

End Interface
