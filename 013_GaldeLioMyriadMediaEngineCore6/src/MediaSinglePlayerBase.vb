Imports GaldeLio.Multimedia6
Imports System.ComponentModel
Imports GaldeLio.SmoothStream6
Imports GaldeLio.Common6
Imports GaldeLio.MyriadCore6


Friend MustInherit Class MediaSinglePlayerBase
	Implements INotifyPropertyChanged


#Region "INotifyPropertyChanged"
	'NOTE: MUST implement this explicitly otherwise will call all event handlers together on a transition.
	Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
	Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
		' Raised on the calling thread. WPF bindings may need it on the dispatcher.
		RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
	End Sub
#End Region


	Protected WithEvents _State As MediaPlayerState


	Public Property State As MediaPlayerState
		Get
			Return _State
		End Get
		Private Set(value As MediaPlayerState)
			' Assigning the WithEvents field moves the SeekPercentRequest handler from the old
			' state object to the new one.
			If _State Is Nothing OrElse Not _State.Equals(value) Then
				'Hook the event handler to get the item
				_State = value
				NotifyPropertyChanged("State")
			End If
		End Set
	End Property


	'This can be set to false to keep the player open and ready for the same track to be looped (the next action should be a reCue to loop again).
	Dim _AutoCloseAtEnd As Boolean = True
	Property AutoCloseAtEnd As Boolean
		Get
			Return _AutoCloseAtEnd
		End Get
		Set(value As Boolean)
			If Not _AutoCloseAtEnd.Equals(value) Then
				_AutoCloseAtEnd = value
				NotifyPropertyChanged("AutoCloseAtEnd")
			End If
		End Set
	End Property


	Dim _DefaultVolume As Single
	Overridable Property DefaultVolume As Single
		Get
			Return _DefaultVolume
		End Get
		Protected Friend Set(value As Single)
			If Not _DefaultVolume.Equals(value) Then
				_DefaultVolume = value
				NotifyPropertyChanged("DefaultVolume")
			End If
		End Set
	End Property


	'Only add volume changes is TTS is playing (this should also be used for any auto ducking of the CG when the audio ducks).
	'The volume changes should be cleared up automatically once the source volume change has completed.
	'Note: if the level of audio ducking is not changed per item and the fadeout/fadein times are no different then the volume change can be added temporarily, ant then removed when the change has completed.
	MustOverride Function AddVolumeChange(change As VolumeChange) As Boolean
	MustOverride Function RemoveVolumeChange(changeReference As MediaPlayerState.VolumeChangeReasonEnum) As Boolean
	Public MustOverride Function GetVolumeChangeReferences() As List(Of Integer)
	Public MustOverride Function GetVolumeChanges() As List(Of VolumeChange)


	'The volume notifications should be removed automatically as and when the notification is raised.
	'Note: Volume change notification is an event that is set at a particular level to run.
	Public MustOverride Function AddPositionNotification(position As AudioPlayer.PositionNotification) As Boolean
	Public MustOverride Function RemovePositionNotification(changeReference As Long, userData As Long) As Boolean

	Public MustOverride Function CompleteActiveLoopAsync(jumpToLoopEnd As Boolean) As Task(Of Boolean)


	Protected MustOverride Function DoCloseWorkAsync(actionSource As MediaPlayerState.PlayerEventArgs.ActionSourceEnum) As Task
	Protected MustOverride Function DoReCueWorkAsync(actionSource As MediaPlayerState.PlayerEventArgs.ActionSourceEnum) As Task(Of Boolean)
	''' <summary>
	''' Options for DoCueNewItemWorkAsync: the starting volume, the play rate and whether pitch is
	''' kept at other rates.
	''' </summary>
	Friend Class CueNewItemParams
		''' <summary>
		''' Defaults used when the caller passes no parameters.
		''' </summary>
		Property StartVolume As Single = 100
		Property PlayRate As Single = 1
		Property PreservePitch As Boolean = True

		Sub New()
		End Sub

		Sub New(startVolume As Single, playRate As Single, preservePitch As Boolean)
			Me.StartVolume = startVolume
			Me.PlayRate = playRate
			Me.PreservePitch = preservePitch
		End Sub

	End Class
	Protected MustOverride Function DoCueNewItemWorkAsync(newMediaItem As MediaItem, cueNewItemParams As CueNewItemParams, actionSource As MediaPlayerState.PlayerEventArgs.ActionSourceEnum) As Task(Of Boolean)
	Protected MustOverride Function DoPlayWorkAsync(actionSource As MediaPlayerState.PlayerEventArgs.ActionSourceEnum) As Task(Of Boolean)
	Protected MustOverride Function DoPauseWorkAsync(actionSource As MediaPlayerState.PlayerEventArgs.ActionSourceEnum) As Task(Of Boolean)
	Protected MustOverride Function DoSeekWorkAsync(newPosition As TimeSpan, actionSource As MediaPlayerState.PlayerEventArgs.ActionSourceEnum) As Task(Of Boolean)

	Public MustOverride Function GetActiveLoopReference() As Integer
	Public MustOverride Function GetActiveLoopDoneCount() As Integer
	Public MustOverride Sub InitialisePlayer(reference As Integer, settings As PlayerSettings, defaultVolume As Single, myriadSmoothStreamSettings As MyriadSmoothStreamSettings, reportErrors As Boolean)
	Public MustOverride Sub TerminatePlayer()

	Protected _Initialised As Boolean = False


	Public Event VolumeChangedNotificationEvent(sender As MediaSinglePlayerBase, e As AudioPlayer.VolumeNotifyEventArgs)
	Protected Sub TriggerVolumeChangedNotification(e As AudioPlayer.VolumeNotifyEventArgs)
		RaiseEvent VolumeChangedNotificationEvent(Me, e)
	End Sub


	Public MustOverride ReadOnly Property PlayerType As MyriadCore6.MediaContentTypesEnum

	Friend MustOverride Sub SetReportErrors(value As Boolean)


	Dim _DuckedVolumeScaleFactor As Double = 0.75
	Property DuckedVolumeScaleFactor As Double
		Get
			Return _DuckedVolumeScaleFactor
		End Get
		Set(value As Double)
			If Not _DuckedVolumeScaleFactor.Equals(value) Then
				_DuckedVolumeScaleFactor = value
				NotifyPropertyChanged("DuckedVolumeScaleFactor")
			End If
		End Set
	End Property


	Public Event CurrentVolumeChangedEvent(newVolume As Single)
	Protected Sub CurrentVolumeHasChangedNotification(newVolume As Single)
		RaiseEvent CurrentVolumeChangedEvent(newVolume)
		' The event is raised first with the value, then PropertyChanged for bindings.
		NotifyPropertyChanged("CurrentVolume")
	End Sub
	Public MustOverride Property CurrentVolume As Single


	'Used to temporarily override the Volume Scale for ducking of All Audio - rather add a Volume change
	Public MustOverride Property VolumeScaleFactorOverride As Nullable(Of Double)

	Public MustOverride Property PlayerIsDucked As Boolean


#Region "Levels"
	Dim _CurrentLevels As LevelsStructure
	Property CurrentLevels As LevelsStructure
		Get
			Return _CurrentLevels
		End Get
		Protected Set(value As LevelsStructure)
			' Events are raised only when the structure's Equals reports a change.
			If Not _CurrentLevels.Equals(value) Then
				_CurrentLevels = value
				NotifyPropertyChanged("CurrentLevels")
				'Passing a reference prevents the VuBar being updated.
				RaiseEvent CurrentLevelsChanged(Me, _CurrentLevels)
			End If
		End Set
	End Property
	Public Event CurrentLevelsChanged(sender As MediaSinglePlayerBase, levels As LevelsStructure)
#End Region

	Public Event PositionNotificationEvent(sender As MediaSinglePlayerBase, e As AudioPlayer.PositionNotifyEventArgs)
	Protected Sub TriggerPositionNotification(e As AudioPlayer.PositionNotifyEventArgs)
		RaiseEvent PositionNotificationEvent(Me, e)
	End Sub


#Region "Checks"
	Protected Function CheckCanProceed(testMediaItem As MediaItem) As Boolean

		' An item of unknown existence passes; only a definite FalseEx rejects it. The content
		' must have an EffectiveContentType of FileContent or a ContentType of LiveContent.
		If Not CheckCanProceed() Then
			Return False

		ElseIf testMediaItem Is Nothing Then
			Return False

		ElseIf testMediaItem.ContentExists = ContentExistsEnum.No OrElse (testMediaItem.EffectiveContentType <> MyriadCore6.MediaContentTypesEnum.FileContent AndAlso testMediaItem.ContentType <> MyriadCore6.MediaContentTypesEnum.LiveContent) Then
			Return False

		Else
			Return True
		End If


	End Function
	Protected Function CheckCanProceed() As Boolean

		' _State is dereferenced here, so it must not be Nothing.
		If Not _Initialised Then
			Return False

		ElseIf _State.Status = MediaPlayerState.StatusEnum.Locked Then
			Return False

		Else
			Return True
		End If


	End Function

#End Region


	'We want a safe margin to complete the final fade fade out (not taking the absulute end gives a margin for the final fade out, but it should not be so close as to trigger other event behaviour like multiple EOS's  etc..

	'Min segment 1.1 secs with 1 sec fade at the end (which means the minimum actually to be played is 100 ms.
	'At the end of a segment the extro fade will start early by this margin to avoid clipping.
	'Minimum fir of 0.25 secs return segment extro duration taking track into account
	Friend Shared Function GetSegmentExtro(segment As MediaTiming) As TimeSpan
		' The extro starts 0.25 s before the segment end, with a floor of 0.01 s. For example, a
		' 10 s segment gives 9.75 s, and a 0.2 s segment gives 0.01 s. The Single 0.01F is widened
		' to Double for Math.Max.
		Return TimeSpan.FromSeconds(Math.Max(0.01F, segment.Length.TotalSeconds - 0.25))
	End Function


#Region "Errors"
	Public Event PlayerError(sender As MediaSinglePlayerBase, e As AudioPlayer.PlayerErrorEventArgs)
	Protected Sub TriggerPlayerError(e As AudioPlayer.PlayerErrorEventArgs)
		RaiseEvent PlayerError(Me, e)
	End Sub
#End Region


#Region "PreviewEvents"

	Public Event PreviewActionEvent(sender As MediaSinglePlayerBase, playerEventArgs As MediaPlayerState.PlayerEventArgs)
#End Region


#Region "Events/EventHandlers"

#Region "ActionEvent"
	Public Event ActionEvent(sender As MediaSinglePlayerBase, playerEventArgs As MediaPlayerState.PlayerEventArgs)
	Protected Sub TriggerActionEvent(e As MediaPlayerState.PlayerEventArgs)
		RaiseEvent ActionEvent(Me, e)
	End Sub
#End Region

#End Region


#Region "Properties"
	'Used to link events in the player with the items that they are for...
	Dim _Reference As Integer = 0
	Public Property Reference As Integer
		Get
			Return _Reference
		End Get
		Protected Set(value As Integer)
			' Changing Reference raises no PropertyChanged.
			If Not _Reference.Equals(value) Then
				_Reference = value
			End If
		End Set
	End Property


	Dim _Settings As PlayerSettings
	Public Property Settings As PlayerSettings
		Get
			Return _Settings

		End Get
		Protected Set(value As PlayerSettings)
			If _Settings Is Nothing OrElse Not _Settings.Equals(value) Then
				_Settings = value
				NotifyPropertyChanged("Settings")
			End If

		End Set
	End Property

#End Region


	''' <summary>
	''' Private, so a player can never exist without a state object.
	''' </summary>
	Private Sub New()
	End Sub
	Public Sub New(state As MediaPlayerState)
		' State must be set first, because every check reads _State.Status. CurrentVolume is
		' overridden, so this call runs the derived setter before the derived constructor body.
		Me.State = state

		Me.DefaultVolume = 100
		Me.CurrentVolume = _DefaultVolume

	End Sub


	Public Async Function PauseAsync(Optional ByVal actionSource As MediaPlayerState.PlayerEventArgs.ActionSourceEnum = MediaPlayerState.PlayerEventArgs.ActionSourceEnum.System) As Task(Of Boolean)

		___BRDebug.EnterMethod2(DebugMode.Verbose, $"playerReference:{_Reference}, actionSource:{actionSource}")

		' Each action first needs an initialised, unlocked player holding a usable item. Any
		' status at or below Closed in the enum order counts as closed.
		If Not CheckCanProceed(_State.MediaItem) Then
			___BRDebug.ExitMethod2(DebugMode.Verbose, "Can't proceed")

			Return False


		ElseIf _State.Status <= MediaPlayerState.StatusEnum.Closed Then
			___BRDebug.ExitMethod2(DebugMode.Verbose, "Player is Closed")

			Return False


		ElseIf _State.ClosingInProgress Then
			___BRDebug.ExitMethod2(DebugMode.Verbose, "Player is Closing")
			Return False

		Else

			Dim playerEvent As New MediaPlayerState.PlayerEventArgs(MediaPlayerState.PlayerEventArgs.ActionEnum.Paused, Me._State.MediaItem, Me._State.PlayMode, actionSource)
			RaiseEvent PreviewActionEvent(Me, playerEvent)
			If playerEvent.Handled Then
				___BRDebug.ExitMethod2(DebugMode.Verbose, "Cancelled via preview Event")
				Return False

			Else
				' Pausing a player that is not playing does no work but still reports success and
				' raises the ActionEvent.
				If _State.Status = MediaPlayerState.StatusEnum.Playing Then
					If (Await DoPauseWorkAsync(actionSource)) = False Then
						___BRDebug.ExitMethod2(DebugMode.Verbose, "Failed")
						Return False
					End If
				End If

				' Listeners receive a completed action with Handled set to True. In the preview,
				' Handled instead means cancel.
				playerEvent.Handled = True
				RaiseEvent ActionEvent(Me, playerEvent)

				___BRDebug.ExitMethod2(DebugMode.Verbose, "Success")
				Return True
			End If



		End If

	End Function


	Friend Async Function SeekActualPositionAsync(newPosition As TimeSpan, Optional ByVal actionSource As MediaPlayerState.PlayerEventArgs.ActionSourceEnum = MediaPlayerState.PlayerEventArgs.ActionSourceEnum.System) As Task(Of Boolean)

		___BRDebug.EnterMethod2(DebugMode.Verbose, $"playerReference:{_Reference}, position:{newPosition.ToString()},actionSource:{actionSource}")

		If Not CheckCanProceed(_State.MediaItem) Then
			___BRDebug.ExitMethod2(DebugMode.Verbose, "Can't proceed")

			Return False


		ElseIf _State.Status <= MediaPlayerState.StatusEnum.Closed Then
			___BRDebug.ExitMethod2(DebugMode.Verbose, "Player is Closed")
			Return False


		ElseIf _State.ClosingInProgress Then
			___BRDebug.ExitMethod2(DebugMode.Verbose, "Player is Closing")
			Return False

		Else

			Dim playerEvent As New MediaPlayerState.PlayerEventArgs(MediaPlayerState.PlayerEventArgs.ActionEnum.Seeking, Me._State.MediaItem, Me._State.PlayMode, actionSource)
			' NewValue carries the target position in milliseconds.
			playerEvent.NewValue = newPosition.TotalMilliseconds
			RaiseEvent PreviewActionEvent(Me, playerEvent)
			If playerEvent.Handled Then
				___BRDebug.ExitMethod2(DebugMode.Verbose, "Cancelled via preview Event")
				Return False

			Else
				If Await DoSeekWorkAsync(newPosition, actionSource) Then
					playerEvent.Handled = True
					RaiseEvent ActionEvent(Me, playerEvent)

					___BRDebug.ExitMethod2(DebugMode.Verbose, "Success")
					Return True
				Else
					___BRDebug.ExitMethod2(DebugMode.Verbose, "Failed")
					Return False
				End If
			End If
		End If

	End Function
	Friend Async Function SeekPercentAsync(newPercentage As Double, Optional ByVal actionSource As MediaPlayerState.PlayerEventArgs.ActionSourceEnum = MediaPlayerState.PlayerEventArgs.ActionSourceEnum.System) As Task(Of Boolean)

		___BRDebug.EnterMethod2(DebugMode.Verbose, $"playerReference:{_Reference}, percentage:{newPercentage}, actionSource:{actionSource}")

		Dim newPosition As TimeSpan = TimeSpan.Zero

		With _State

			If Not CheckCanProceed(.MediaItem) Then
				___BRDebug.ExitMethod2(DebugMode.Verbose, "Can't proceed")
				Return False


			ElseIf .Status <= MediaPlayerState.StatusEnum.Closed Then
				___BRDebug.ExitMethod2(DebugMode.Verbose, "Player is Closed")
				Return False

			Else

				Select Case .PlayMode
					Case MediaPlayerState.PlayModeEnum.PlayEntireItem
						' Percent is clamped to 0..100, so a value such as 150 seeks to the end.
						' Example: Start 5 s, Length 60 s, 50% gives 5 + 30 = 35 s.
						newPosition = .MediaItem.MediaLength.Start + TimeSpan.FromSeconds(.MediaItem.MediaLength.Length.TotalSeconds * (ToRange(newPercentage, 0, 100) / 100))
					Case Else
						' Every mode other than PlayEntireItem measures against MediaSegmentToPlay
						' rather than the whole item.
						newPosition = .MediaSegmentToPlay.Start + TimeSpan.FromSeconds(.MediaSegmentToPlay.Length.TotalSeconds * (ToRange(newPercentage, 0, 100) / 100))
				End Select

			End If

		End With

		' This path raises no PreviewActionEvent and does not check ClosingInProgress. The
		' ActionEvent follows only a successful seek.
		Dim playerEvent As New MediaPlayerState.PlayerEventArgs(MediaPlayerState.PlayerEventArgs.ActionEnum.Seeking, Me._State.MediaItem, Me._State.PlayMode, actionSource)
		playerEvent.NewValue = newPosition.TotalMilliseconds

		If Await DoSeekWorkAsync(newPosition, actionSource) Then
			playerEvent.Handled = True
			RaiseEvent ActionEvent(Me, playerEvent)

			___BRDebug.ExitMethod2(DebugMode.Verbose, "Success")
			Return True
		Else
			___BRDebug.ExitMethod2(DebugMode.Verbose, "Failed")
			Return False
		End If

	End Function


	''' <summary>
	''' As an Async Sub, the result of the seek is dropped, and any exception goes to the
	''' synchronisation context instead of to a caller.
	''' </summary>
	Private Async Sub _State_SeekPercentRequest(newPosition As Double) Handles _State.SeekPercentRequest

		Await SeekPercentAsync(newPosition, MediaPlayerState.PlayerEventArgs.ActionSourceEnum.User)

	End Sub


	Protected Async Function OnEndReachedAsync() As Task

		' The end is reported even when AutoCloseAtEnd is False. In that case the item is re-cued
		' instead of closed, which keeps the player ready to loop.
		If _State.Status <> MediaPlayerState.StatusEnum.Closed Then
			_State.MediaEndReached = True
			RaiseEvent ActionEvent(Me, New MediaPlayerState.PlayerEventArgs(MediaPlayerState.PlayerEventArgs.ActionEnum.MediaEndReached, Me.State.MediaItem, Me.State.PlayMode, MediaPlayerState.PlayerEventArgs.ActionSourceEnum.System))

			If _AutoCloseAtEnd Then

				'Player will now auto close and the interface will auto close the media....
				Dim playerEvent As New MediaPlayerState.PlayerEventArgs(MediaPlayerState.PlayerEventArgs.ActionEnum.AutoClosing, Me.State.MediaItem, Me.State.PlayMode, MediaPlayerState.PlayerEventArgs.ActionSourceEnum.System)
				RaiseEvent PreviewActionEvent(Me, playerEvent)
				' A handler that sets Handled cancels the auto-close. A close that is already in
				' progress is not started again.
				If Not playerEvent.Handled AndAlso Not _State.ClosingInProgress Then

					Await CloseAsync(True, MediaPlayerState.PlayerEventArgs.ActionSourceEnum.System)

				End If

			Else

				Await ReCueAsync(MediaPlayerState.PlayerEventArgs.ActionSourceEnum.System)

			End If
		End If

	End Function


	Protected Async Function MediaHasSelfClosedAsync() As Task

		' False skips DoCloseWorkAsync. Because of the guard in CloseAsync, the full close
		' sequence and its events still run even when the status is already Closed.
		Await CloseAsync(False, MediaPlayerState.PlayerEventArgs.ActionSourceEnum.System)

	End Function


	'This should not have its own class but uses the attached class for reference.
	Protected Friend Async Function CloseAsync(ByVal closeMediaSource As Boolean, actionSource As MediaPlayerState.PlayerEventArgs.ActionSourceEnum) As Task(Of Boolean)

		___BRDebug.EnterMethod2(DebugMode.Verbose, $"playerReference:{_Reference}, closeMediaSource:{closeMediaSource.ToString()}, actionSource:{actionSource}")

		With _State
			' The early return applies only when closing the media source. A self-close on a
			' Closed player continues.
			If closeMediaSource And .Status = MediaPlayerState.StatusEnum.Closed Then
				___BRDebug.ExitMethod2(DebugMode.Verbose, "already closed")
				Return True

			Else

				Dim playerEvent As MediaPlayerState.PlayerEventArgs = Nothing
				playerEvent = New MediaPlayerState.PlayerEventArgs(MediaPlayerState.PlayerEventArgs.ActionEnum.Closed, .MediaItem, .PlayMode, actionSource)
				RaiseEvent PreviewActionEvent(Me, playerEvent)
				If playerEvent.Handled Then
					___BRDebug.ExitMethod2(DebugMode.Verbose, "Cancelled via preview Event")
					Return False

				Else

					'It is due to close
					.ClosingInProgress = True
					'Trigger a generic Closing Event to capture when the player starts the closure process
					RaiseEvent ActionEvent(Me, New MediaPlayerState.PlayerEventArgs(MediaPlayerState.PlayerEventArgs.ActionEnum.Closing, .MediaItem, .PlayMode, actionSource) With {.Handled = True})

					If closeMediaSource Then
						Await DoCloseWorkAsync(actionSource)
					End If

					' The status becomes Closed only after the close work, and the volume is reset
					' so the next item starts at DefaultVolume.
					.Status = MediaPlayerState.StatusEnum.Closed
					Me.CurrentVolume = _DefaultVolume

					'The closing is complete
					.ClosingInProgress = False
					'Must trigger an ActionEvent for GUI to update state
					playerEvent.Handled = True
					RaiseEvent ActionEvent(Me, playerEvent)

					___BRDebug.ExitMethod2(DebugMode.Verbose, "Success")
					Return True

				End If


			End If
		End With

	End Function


	Friend Async Function ReCueAsync(Optional ByVal actionSource As MediaPlayerState.PlayerEventArgs.ActionSourceEnum = MediaPlayerState.PlayerEventArgs.ActionSourceEnum.System) As Task(Of Boolean)

		___BRDebug.EnterMethod2(DebugMode.Verbose, $"playerReference:{_Reference}, actionSource:{actionSource}")

		If Not CheckCanProceed(_State.MediaItem) Then
			___BRDebug.ExitMethod2(DebugMode.Verbose, "Can't proceed")


			Return False


		ElseIf _State.Status <= MediaPlayerState.StatusEnum.Closed Then
			___BRDebug.ExitMethod2(DebugMode.Verbose, "Player is Closed")
			Return False


		ElseIf _State.ClosingInProgress Then
			___BRDebug.ExitMethod2(DebugMode.Verbose, "Player is Closing")
			Return False

		Else

			'Change status to cued will stop RecuePlayback via the event handler...
			Dim playerEvent As New MediaPlayerState.PlayerEventArgs(MediaPlayerState.PlayerEventArgs.ActionEnum.Cued, Me._State.MediaItem, Me._State.PlayMode, actionSource)
			RaiseEvent PreviewActionEvent(Me, playerEvent)
			If playerEvent.Handled Then
				___BRDebug.ExitMethod2(DebugMode.Verbose, "Cancelled via preview Event")
				Return False

			Else


				Select Case _State.PlayMode

					Case MediaPlayerState.PlayModeEnum.PlayEntireItem
						'Cue changes the position in audio visual modes
						'Priority to still get a new cue ready

						If _State.Status = MediaPlayerState.StatusEnum.Cued Then
							'This detects a duplicate cue and should reject it.
							playerEvent.Handled = True
							' A duplicate cue does no work but is still reported as a successful
							' Cued action.
							RaiseEvent ActionEvent(Me, playerEvent)
							___BRDebug.ExitMethod2(DebugMode.Verbose, "Already cued")
							Return True
						Else

							If Await DoReCueWorkAsync(actionSource) Then
								playerEvent.Handled = True
								RaiseEvent ActionEvent(Me, playerEvent)
								___BRDebug.ExitMethod2(DebugMode.Verbose, "Cued")
								Return True

							Else
								'Failed to preload - no need to continue
								___BRDebug.ExitMethod2(DebugMode.Verbose, "Cue Failed")
								Return False
							End If
						End If

					Case MediaPlayerState.PlayModeEnum.PlaySegment
						' A segment counts as already cued when the actual played time equals the
						' segment start exactly.
						If _State.PlayedTimeActual = _State.MediaSegmentToPlay.Start Then
							'This detects a duplicate cue and should reject it.
							playerEvent.Handled = True
							RaiseEvent ActionEvent(Me, playerEvent)

							___BRDebug.ExitMethod2(DebugMode.Verbose, "Segment already cued")
							Return True

						Else

							'Priority to still get a new cue ready
							If _State.Status = MediaPlayerState.StatusEnum.Playing Then
								' The result of the pause is ignored. The seek to the segment
								' start runs either way.
								Await DoPauseWorkAsync(MediaPlayerState.PlayerEventArgs.ActionSourceEnum.System)
							End If

							If Await DoSeekWorkAsync(_State.MediaSegmentToPlay.Start, MediaPlayerState.PlayerEventArgs.ActionSourceEnum.System) Then
								playerEvent.Handled = True
								RaiseEvent ActionEvent(Me, playerEvent)
								___BRDebug.ExitMethod2(DebugMode.Verbose, "Segment cued")
								Return True

							Else
								'Failed to preload - no need to continue
								___BRDebug.ExitMethod2(DebugMode.Verbose, "Segment cue failed")
								Return False
							End If
						End If

					Case Else
						'Problem...
						___BRDebug.ExitMethod2(DebugMode.Verbose, "Unknown playmode")
						' A play mode that is neither PlayEntireItem nor PlaySegment fails the
						' re-cue after the preview event has already been raised.
						Return False

				End Select

			End If
		End If
	End Function


	Public Async Function CueNewItemAsync(newMediaItem As MediaItem, cueNewItemParams As CueNewItemParams, actionSource As MediaPlayerState.PlayerEventArgs.ActionSourceEnum) As Task(Of Boolean)

		___BRDebug.EnterMethod2(DebugMode.Verbose, $"playerReference:{_Reference}, actionSource:{actionSource}")

		' Missing parameters fall back to volume 100, rate 1 and preserved pitch.
		If cueNewItemParams Is Nothing Then cueNewItemParams = New CueNewItemParams

		If Not CheckCanProceed(newMediaItem) Then
			___BRDebug.ExitMethod2(DebugMode.Verbose, "Failed CheckCanProceed")

			Return False

		Else

			___BRDebug.Append("MediaItem to cue:" & newMediaItem.ToString)

			' For a Single, Nothing is 0, so a play rate of 0 is replaced by 1.
			If cueNewItemParams.PlayRate = Nothing Then cueNewItemParams.PlayRate = 1
			' No preview or action event is raised for a new cue, and the status is not set here.
			' On failure the previous MediaItem is kept.
			If Await DoCueNewItemWorkAsync(newMediaItem, cueNewItemParams, actionSource) Then

				_State.MediaItem = newMediaItem
				' Cleared so that the end flag from the previous item does not carry over to the
				' new one.
				_State.MediaEndReached = False
				'This will be the init process for the player AND the player will remain closed until after the CueTransitionTime when the audio source is opened. (unless the player is hybid audio source)
				'Reset the player for the next cue/play...

				___BRDebug.ExitMethod2(DebugMode.Verbose, "Success")
				Return True

			Else
				___BRDebug.ExitMethod2(DebugMode.Verbose, "Failed")

				Return False

			End If

		End If

	End Function


	Public Async Function PlayAsync(Optional actionSource As MediaPlayerState.PlayerEventArgs.ActionSourceEnum = MediaPlayerState.PlayerEventArgs.ActionSourceEnum.System) As Task(Of Boolean)

		___BRDebug.EnterMethod2(DebugMode.Verbose, $"playerReference:{_Reference}, actionSource:{actionSource}")

		If Not CheckCanProceed(_State.MediaItem) Then
			___BRDebug.ExitMethod2(DebugMode.Verbose, "Can't proceed")
			Return False


		ElseIf _State.Status <= MediaPlayerState.StatusEnum.Closed Then
			___BRDebug.ExitMethod2(DebugMode.Verbose, "Player is Closed")
			Return False


		ElseIf _State.ClosingInProgress Then
			___BRDebug.ExitMethod2(DebugMode.Verbose, "Player is Closing")
			Return False

		Else

			'NOTE: a play can only be triggered from a .Cued or paused status
			'There has to be some preloading done before hand as multiple players are used to cue the next file.
			Dim playerEvent As New MediaPlayerState.PlayerEventArgs(MediaPlayerState.PlayerEventArgs.ActionEnum.Playing, Me._State.MediaItem, Me._State.PlayMode, actionSource)
			RaiseEvent PreviewActionEvent(Me, playerEvent)
			If playerEvent.Handled Then
				___BRDebug.ExitMethod2(DebugMode.Verbose, "Cancelled via preview Event")
				Return False

			Else

				'Only start the playout of the item if it is not currently playing...
				'BUT allow a play to trigger the loops as not looping....
				If _State.IsPlaying Then

					___BRDebug.Append("Already playing")

					Dim activeLoop As MediaLoopTiming = _State.ActiveLoop
					If activeLoop Is Nothing Then
						___BRDebug.ExitMethod2(DebugMode.Verbose, "Already playing, not in loop")
						Return True

					Else
						Dim result As Boolean = Await Me.CompleteActiveLoopAsync(activeLoop.JumpToEnd)
						___BRDebug.ExitMethod2(DebugMode.Verbose, "Exit loop result: " & result.ToString)
						Return result
					End If

				Else
					'Play command - play from cued point in the way the cued state wanted....
					If (Await DoPlayWorkAsync(actionSource)) = False Then
						___BRDebug.ExitMethod2(DebugMode.Verbose, "Play failed")
						Return False
					End If

					playerEvent.Handled = True
					RaiseEvent ActionEvent(Me, playerEvent)
					___BRDebug.ExitMethod2(DebugMode.Verbose, "Success")
					Return True

				End If

			End If

		End If

	End Function


End Class
