' Represents an absolute-time marker in the playout queue rather than audio: it waits for the log
' item's reference UTC time, then has the next item cued, pre-cued and started, and completes
' itself. Playing it starts a one-shot 50 ms timer whose handler checks these thresholds, updates
' elapsed and remaining positions, and re-arms the timer while the engine is not idle. Completion
' and close both stop the timer.
Imports System.Runtime.Serialization
Imports System.Timers
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.DbCoreShared
Imports Timer = System.Timers.Timer
Imports GaldeLio.MyriadMediaEngineCore6.BlockBasedMediaList
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.Common6.Logging
<DataContract>
Public Class QaeAbtimeItem
Inherits QaeBaseItem

Sub New(logItem As LogItem, qae As QnxtAudioEngine)
	MyBase.New(QaeItemTypeEnum.TimeItem, logItem, qae)
	_IsPausable = False
	' With AutoReset off, each Start gives exactly one tick, and the handler restarts the timer
	' itself, so ticks never overlap.
	_Timer = New Timer(50) With {.AutoReset = False}
	AddHandler _Timer.Elapsed, AddressOf TimerElapsedHandler
End Sub

Protected Friend Overrides Sub DoCompletedWork()
	If (_Timer IsNot Nothing) Then
		_Timer.Stop()
		RemoveHandler _Timer.Elapsed, AddressOf TimerElapsedHandler
	End If
End Sub

Private Sub TimerElapsedHandler(sender As Object, e As ElapsedEventArgs)
	If ((_ParentQae IsNot Nothing) AndAlso (_ParentQae.QaeState.Mode <> QaeModeEnum.Idle)) Then
		With _LogItem
			Dim currentUtcTime As Date = Date.UtcNow
			'Check CueTime
			If (Not IsNextItemCued) AndAlso (currentUtcTime >= (.ReferenceDateTimeUtc - PreCueTime)) Then
				CueNextItemNeeded(CueNextItemNeededReasonEnum.TimeRemainToNextReachedCueTime, False)
			End If
			'Check PreCue Time
			If (Not IsNextItemPreCued) Then
				' Pre-cue is requested on the first tick, whatever the time.
				PreCueNextItemNeeded(CueNextItemNeededReasonEnum.ItemStartedDoCue)
			End If
			'Check start Time
			If (Not IsNextItemStarted) AndAlso (currentUtcTime >= LogItem.ReferenceDateTimeUtc) Then
				StartNextItemNeeded(StartNextItemNeededReasonEnum.AbTimeTimeReached)
			End If
			' Once the next item has started, this item completes and the timer is not re-armed.
			If (IsNextItemStarted) Then
				SetItemCompleted()
			Else
				' Elapsed is clamped at zero while StartDateTimeUtc is still in the future, and
				' remaining is clamped at zero after the reference time.
				Dim elapsed As TimeSpan = currentUtcTime - StartDateTimeUtc
				If (elapsed.Ticks < 0) Then
					elapsed = TimeSpan.Zero
				End If
				Dim remain As TimeSpan = .ReferenceDateTimeUtc - currentUtcTime
				If (remain.Ticks < 0) Then
					remain = TimeSpan.Zero
				End If
				SetPlayedPositions(elapsed, remain, -1)
				'If the Qae is still active, register the next run
				If ((_ParentQae IsNot Nothing) AndAlso (_ParentQae.QaeState.Mode <> QaeModeEnum.Idle)) Then
					CType(sender, Timer).Start()
				End If
			End If
		End With
	End If
End Sub

Protected Overrides Async Function DoCueWorkAsync(level As CueLevelEnum) As Task(Of CueResultEnum)
	Dim result As CueResultEnum
	Dim q As QnxtAudioEngine = _ParentQae
	If (SecondaryQaeItem IsNot Nothing) Then
		Await SecondaryQaeItem.CueAsync(level)
	End If
	CueLevel = level
	' The level is always stored, but only FullyCued reports success.
	result = If((CueLevel = CueLevelEnum.FullyCued), CueResultEnum.Success, CueResultEnum.Impossible)
	Return result
End Function

Protected Overrides Async Function DoPlaySelfWorkAsync() As Task(Of CueResultEnum)
	Dim result As CueResultEnum
	With Me
		If (.LogItem Is Nothing) Then
			'Close/Remove no LogItem
			result = CueResultEnum.FatallyFailed
			Return result
		End If
		' In segment-edit mode the item completes at once and the timer is never started.
		If ((_ParentQae IsNot Nothing) AndAlso (_ParentQae.SegEditMode)) Then
			SetItemCompletedDelay()
			result = CueResultEnum.Success
			Return result
		End If
		Dim currentDateTimeUtc As Date = Date.UtcNow
		Dim elapsed As TimeSpan = TimeSpan.Zero
		If (elapsed.Ticks < 0) Then
			elapsed = TimeSpan.Zero
		End If
		Dim remain As TimeSpan = .LogItem.ReferenceDateTimeUtc - currentDateTimeUtc
		If (remain.Ticks < 0) Then
			remain = TimeSpan.Zero
		End If
		' Only an explicit False zeroes remain; a Nothing anywhere in the chain makes the
		' condition Nothing, which If treats as false.
		If (Not _ParentQae?.Log?.StationSettings?.Qae?.WaitForAbsoluteTimes) Then
			remain = TimeSpan.Zero
		End If
		SetPlayedPositions(elapsed, remain, -1)
		_Timer.Start()
	End With
	Await Task.CompletedTask
	result = CueResultEnum.Success
	Return result
End Function

Protected Overrides Async Function HandleSecondaryDoneAsync() As Task(Of Boolean)
	Dim result As Boolean
	Dim pr As CueResultEnum
	' If the secondary item did not play first, this item has already played; otherwise it plays
	' now.
	If (Not SecondaryPlayFirst) Then
		'No detached secondary plays first -> already played
		result = True
		Return result
	End If
	pr = Await DoPlaySelfWorkAsync()
	result = (pr = CueResultEnum.Success)
	Return result
End Function

Public Overrides ReadOnly Property IsPausable As Boolean
	Get
		Return _IsPausable
	End Get
End Property

''' <summary>
''' Unlike DoCompletedWork, this leaves the Elapsed handler attached, so a later Start would tick
''' again.
''' </summary>
Protected Overrides Sub DoCloseWorkAsync(closeLevel As MediaListPlayer.CloseItemLevelEnum)
	If (_Timer IsNot Nothing) Then
		_Timer.Stop()
	End If
End Sub

End Class
