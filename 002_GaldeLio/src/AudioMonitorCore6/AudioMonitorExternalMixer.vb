' Passes level readings supplied by a caller on to the base class, throttled by a timestamp;
' startup and shutdown, sync or async, have nothing to set up or release and simply report
' success.
Imports GaldeLio.Multimedia6

Namespace AudioMonitorCore6

	Public Class AudioMonitorExternalMixer
		Inherits AudioMonitorBase

		Private _LevelsNextUpdateAfterUtc As Date

		Protected Overrides Function DoStartupWork() As Boolean
			Return True
		End Function

		Protected Overrides Function DoShutdownWork() As Boolean
			Return True
		End Function

		Public Sub SetLevels(newLevels As LevelsStructure)
			SetLevels(newLevels, False)
		End Sub

		Public Sub SetLevels(newLevels As LevelsStructure, forceUpdate As Boolean)
			' The unset field holds Date.MinValue, so the first call always passes. After that,
			' calls within 75 ms of the last accepted one are dropped unless forced. For example,
			' a call accepted at 10.000 s blocks the rest until 10.075 s.
			If forceUpdate OrElse _LevelsNextUpdateAfterUtc <= Date.MinValue OrElse Date.UtcNow >= _LevelsNextUpdateAfterUtc Then
				_LevelsNextUpdateAfterUtc = Date.UtcNow.AddMilliseconds(75)
				SetNewLevels(newLevels)
			End If
		End Sub

		''' <summary>
		''' Blocking parameterless construction makes every instance receive its settings.
		''' </summary>
		Private Sub New()
		End Sub

		Public Sub New(settings As AudioMonitorSettings)
			Me.Settings = settings
		End Sub


		Protected Overrides Async Function DoStartupWorkAsync() As Threading.Tasks.Task(Of Boolean)
			Await Task.CompletedTask
			Return True
		End Function


		Protected Overrides Async Function DoShutdownWorkAsync() As Threading.Tasks.Task(Of Boolean)
			Await Task.CompletedTask
			Return True
		End Function

	End Class

End Namespace
