Imports GaldeLio.Smx6.Smx


''' <summary>
''' Provides data about a SmxMediaPlayer.MediaOpened event.
''' </summary>
Public NotInheritable Class SmxPlayerOpenedEventArgs
	Inherits EventArgs

	' The duration of the audio source.
	Public ReadOnly Property Duration As TimeSpan
	' A string describing the audio source.  May be null.
	Public ReadOnly Property Source As String

	' Instanciates a new SmxPlayerOpenedEventArgs instance.
	Public Sub New(audioSource As String,
	               duration As TimeSpan)

		' Both values are stored as given, with no check. Source may be Nothing and Duration
		' may be zero or negative.
		_Source = audioSource
		_Duration = duration
	End Sub
End Class


''' <summary>
''' Provides data about a SmxMediaPlayer.MediaCued event.
''' </summary>
Public NotInheritable Class SmxPlayerCuedEventArgs
	Inherits EventArgs
	' Instanciates a new SmxPlayerCuedEventArgs instance.
	Public Sub New()

	End Sub
End Class


''' <summary>
''' Provides data about a SmxMediaPlayer.MediaStarted event.
''' </summary>
Public NotInheritable Class SmxPlayerStartedEventArgs
	Inherits EventArgs
	' Instanciates a new SmxPlayerStartedEventArgs instance.
	Public Sub New()

	End Sub
End Class


''' <summary>
''' Provides data about a SmxMediaPlayer.MediaStopped event.
''' </summary>
Public NotInheritable Class SmxPlayerStoppedEventArgs
	Inherits EventArgs
	' The amount of data input that has been played
	Public ReadOnly Property PlayedDuration As TimeSpan

	' Instanciates a new SmxPlayerStoppedEventArgs instance.
	Public Sub New(durationPlayed As TimeSpan)

		' Stored as given, with no range check against the opened source's Duration.
		_PlayedDuration = durationPlayed
	End Sub
End Class


''' <summary>
''' Provides data about a SmxMediaPlayer.MediaPaused event.
''' </summary>
Public NotInheritable Class SmxPlayerPausedEventArgs
	Inherits EventArgs
	' Instanciates a new SmxPlayerPausedEventArgs instance.
	Public Sub New()

	End Sub
End Class


''' <summary>
''' Provides data about a SmxMediaPlayer.MediaClosed event.
''' </summary>
Public NotInheritable Class SmxPlayerClosedEventArgs
	Inherits EventArgs
	' Instanciates a new SmxPlayerClosedEventArgs instance.
	Public Sub New()

	End Sub
End Class


''' <summary>
''' Provides data about a SmxMediaPlayer.LoopStarted event.
''' </summary>
Public NotInheritable Class SmxLoopStartedEventArgs
	Inherits EventArgs

	''' <summary>
	''' These three values are stored exactly as the raiser passes them. None is checked for
	''' range or sign.
	''' </summary>
	Public ReadOnly Property LoopReference As Long
	Public ReadOnly Property ClockPosition As TimeSpan
	Public ReadOnly Property RepeatsCompleted As Long

	' Instanciates a new SmxLoopStartedEventArgs instance.
	Public Sub New(reference As Long,
	               position As TimeSpan,
	               repeatsDone As Long)

		' Every value is kept as passed, so a RepeatsCompleted of 0 is valid here.
		_LoopReference = reference
		_ClockPosition = position
		_RepeatsCompleted = repeatsDone
	End Sub
End Class


''' <summary>
''' Provides data about a SmxMediaPlayer.LoopEnded event.
''' </summary>
Public NotInheritable Class SmxLoopEndedEventArgs
	Inherits EventArgs

	Public ReadOnly Property LoopReference As Long
	Public ReadOnly Property ClockPosition As TimeSpan
	Public ReadOnly Property RepeatsCompleted As Long
	''' <summary>
	''' Unlike the read-only properties above, this is a public field. Any handler can overwrite
	''' it after the event is raised.
	''' </summary>
	Public LoopExitType As LoopExitedType

	' Instanciates a new SmxLoopEndedEventArgs instance.
	Public Sub New(reference As Long,
	               position As TimeSpan,
	               repeatsDone As Long,
	               exitType As LoopExitedType)

		_LoopReference = reference
		_ClockPosition = position
		_RepeatsCompleted = repeatsDone
		' Assigned directly because LoopExitType is a field with no backing variable.
		LoopExitType = exitType
	End Sub
End Class


''' <summary>
''' Provides data about a SmxMediaPlayer.ConnectStarted event.
''' </summary>
Public NotInheritable Class SmxConnectStartedEventArgs
	Inherits EventArgs
	' Number of the connection attempt.
	Public ReadOnly Property AttemptNumber As Integer

	' Instanciates a new SmxConnectStartedEventArgs instance.
	Public Sub New(attempt As Integer)

		' Stored as given. The first attempt's numbering is up to the raiser.
		_AttemptNumber = attempt
	End Sub
End Class


''' <summary>
''' Provides data about a SmxMediaPlayer.ConnectEnded event.
''' </summary>
Public NotInheritable Class SmxConnectEndedEventArgs
	Inherits EventArgs

	''' <summary>
	''' This property has a public setter, so handlers can change the value the raiser reported.
	''' </summary>
	Public Property TimeTaken As TimeSpan

	' Instanciates a new SmxConnectEndedEventArgs instance.
	Public Sub New(timeTaken As TimeSpan)
		' Me is required here. Visual Basic names ignore case, so the parameter timeTaken
		' hides the property; without Me the parameter would be assigned to itself.
		Me.TimeTaken = timeTaken
	End Sub
End Class


''' <summary>
''' Provides data about a SmxMediaPlayer.ReconnectStarted event.
''' </summary>
Public NotInheritable Class SmxReconnectStartedEventArgs
	Inherits EventArgs
	' Instanciates a new SmxReconnectStartedEventArgs instance.
	Public Sub New()

	End Sub
End Class


''' <summary>
''' Provides data about a SmxMediaPlayer.ReconnectEnded event.
''' </summary>
Public NotInheritable Class SmxReconnectEndedEventArgs
	Inherits EventArgs
	' Instanciates a new SmxReconnectEndedEventArgs instance.
	Public Sub New()

	End Sub
End Class


''' <summary>
''' Provides data about a SmxMediaPlayer.ConnectFailed event.
''' </summary>
Public NotInheritable Class SmxConnectFailedEventArgs
	Inherits EventArgs
	' Instanciates a new SmxConnectFailedEventArgs instance.
	Public Sub New()

	End Sub
End Class


''' <summary>
''' Provides data about a SmxMediaPlayer.BufferingStarted event.
''' </summary>
Public NotInheritable Class SmxBufferingStartedEventArgs
	Inherits EventArgs
	' Instanciates a new SmxBufferingStartedEventArgs instance.
	Public Sub New()

	End Sub
End Class


''' <summary>
''' Provides data about a SmxMediaPlayer.BufferingEnded event.
''' </summary>
Public NotInheritable Class SmxBufferingEndedEventArgs
	Inherits EventArgs
	' Instanciates a new SmxBufferingEndedEventArgs instance.
	Public Sub New()

	End Sub
End Class


''' <summary>
''' Provides data about a SmxMediaPlayer.Seeked event.
''' </summary>
Public NotInheritable Class SmxPlayerSeekedEventArgs
	Inherits EventArgs
	' The position in the audio input that was being played before seeking.
	Public ReadOnly Property OldPosition As TimeSpan
	' The position in the audio input that is playing after seeking.
	Public ReadOnly Property NewPosition As TimeSpan

	' Instanciates a new SmxPlayerSeekedEventArgs instance.
	Public Sub New(fromPosition As TimeSpan,
	               toPosition As TimeSpan)

		' No ordering is enforced. A backward seek gives a NewPosition earlier than
		' OldPosition.
		_OldPosition = fromPosition
		_NewPosition = toPosition
	End Sub
End Class
