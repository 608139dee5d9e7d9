''' <summary>
''' Raised when a player's audio ends: why, how far it had played, and the error, if any.
''' </summary>
Public NotInheritable Class SmxPlayerAudioEndReachedEventArgs
  Inherits EventArgs

  Public ReadOnly Property Exception As Exception
  Public ReadOnly Property PlayedDuration As TimeSpan
  Public ReadOnly Property Reason As SmxTypes.AudioEndReachedReasonEnum

  ''' <summary>
  ''' The error's message, or the name of the reason when there is no error.
  ''' </summary>
  Public ReadOnly Property ReasonDescription As String
    Get
      Return If(Exception?.Message, Reason.ToString)
    End Get
  End Property

  Public Sub New(exception As Exception, playedDuration As TimeSpan, reason As SmxTypes.AudioEndReachedReasonEnum)
    _Exception = exception
    _PlayedDuration = playedDuration
    _Reason = reason
  End Sub

End Class
