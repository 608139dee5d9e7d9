' Runs a network split log item, either a split break or a split group, in the audio engine's
' playout queue by sending commands to an external split manager instead of playing audio itself.
' Cueing and playing send cue, play and dump requests to the ISplitManager taken from the engine
' at construction. Its WithEvents notifications for the matching break date or group id decide
' when the item ends and when the next item is cued or started. A 50 ms one-shot timer, started
' after a successful play, re-arms itself to publish played and remaining positions until the next
' item starts. In SegEdit mode the manager is bypassed and only cue levels and positions are
' tracked, while close and completed work stop the timer, dump the split and turn hardware status
' lines off.
Imports System.Runtime.Serialization
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadPlayoutCore6.Splits

Imports GaldeLio.MyriadPlayoutCore6.Connections
Imports GaldeLio.MyriadPlayoutCore6.Connections.MyriadNetwork

Imports GaldeLio.MyriadPlayoutCore6.Hardware
Imports GaldeLio.MyriadMediaEngineCore6

Imports System.Threading
Imports GaldeLio.HardCoreClient6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6.DbCoreShared

<DataContract>
Public Class QaeSplitItem
	Inherits QaeBaseItem

	''' <summary>
	''' Marks the item as showing a player caption and not pausable, and creates the position timer.
	''' Assigning the engine's split manager to the WithEvents field attaches the notification
	''' handlers below; with no engine the field stays Nothing, so outside SegEdit mode cue and play
	''' return FatallyFailed.
	''' </summary>
	Sub New(ByVal logItem As LogItem, qae As QnxtAudioEngine)
		MyBase.New(QaeItemTypeEnum.SplitItem, logItem, qae)

		_HasPlayerCaption = True
		_IsPausable = False

		' AutoReset is off so ticks cannot overlap; TimerElapsedHandler restarts the timer itself
		' after each tick while the next item has not started.
		_Timer = New System.Timers.Timer(50) With {.AutoReset = False}
		AddHandler _Timer.Elapsed, AddressOf TimerElapsedHandler

		If qae IsNot Nothing Then
			' Setup event handlers
			_SplitManager = qae.SplitManagerConnection
		End If

	End Sub

	' This should get called when QAE is closing - and by the QAE when this item is no longer current and there is nothing about to make it current (even though another item *might* want/try to make it current)
	Protected Friend Overrides Sub DoCompletedWork()

		' Turns off the NetworkFault status line that DoPlayAsync turns on for a split break, then
		' stops the timer. Clearing _SplitManager detaches every Handles-bound handler, so later
		' notifications for this break or group no longer reach this item.
		_ParentQae?.HardwareManager?.SetHardwareStatusLines(Of MyriadNetworkStatus)(
				MyriadNetworkStatus.DisplayEnum.NetworkFault, HardwareLineStateEnum.Off, TimeSpan.FromSeconds(1), "FromQAE")

		If _Timer IsNot Nothing Then
			_Timer.Stop()
			RemoveHandler _Timer.Elapsed, AddressOf TimerElapsedHandler
		End If

		' Event handlers
		_SplitManager = Nothing

	End Sub

	Public Overrides ReadOnly Property PlayerCaption As String
		Get
			Return "N"
		End Get
	End Property

	Protected Overrides Sub DoProcessActualLengthChanged()

		' Remaining time is the length minus the extro offset minus the time already played; for
		' example a 60 s item with a 5 s extro after 20 s played gets 35 s remaining.
		MyBase.SetPlayedPositions(PlayedTime, _LogItem.ActualLength - _LogItem.ExtroOffset - PlayedTime, -1)
		UpdateTimingOverrides()

	End Sub

	''' <summary>
	''' A null item changes nothing and returns False. Otherwise the new log item replaces the
	''' current one, is re-cued at the current CueLevel and has its volume changes reapplied.
	''' </summary>
	Protected Friend Overrides Async Function UpdateItemAsync(ByVal item As LogItem, ByVal sweptItem As LogItem) As Task(Of Boolean)
		If item IsNot Nothing Then
			' Information(1) holds the group id, the value compared with GroupId in the group
			' notification handler. When the replacement names another group, the old group is
			' dumped first so it does not keep running on the split manager.
			If Me.LogItem IsNot Nothing AndAlso Me.LogItem.ItemType = MyriadItemTypes.SplitGroup AndAlso Me.LogItem.Information(1) <> item.Information(1) Then
				' Different group. Stop the previous group.
				Dim saArgs As SplitGroupActionEventArgs = New SplitGroupActionEventArgs(-1, SplitActionEventArgsBase.ActionTypeEnum.Dump, CInt(Me.LogItem.Information(1)), Me.LogItem.Reference, DateTime.UtcNow)
				Await _SplitManager.DumpSplitGroupAsync(saArgs)
			End If
			Me.LogItem = item
			Await DoCueWorkAsync(CueLevel)
			Await UpdateVolumeChangesAsync()
			Return True
		Else
			Return False
		End If
	End Function

	Public Overrides ReadOnly Property HasPlayerCaption As Boolean
		Get
			Return _HasPlayerCaption
		End Get
	End Property

#Region "Network Connection Control"


	Private WithEvents _SplitManager As ISplitManager

	''' <summary>
	''' Only a lost connection after playback has started ends the item early by asking the engine
	''' for the next item; a disconnect before start is caught by the connection checks in cue and
	''' play.
	''' </summary>
	Private Sub _NetworkControl_IsControllerChanged(sender As MyriadConnectionBase) Handles _SplitManager.IsConnectedChangedEvent
		' ^ WithEvents explains: changing _SplitManager is enough to add / remove handlers

		' We lost control. Is that catastrophic or can I keep going?
		' ANSWER: Yes, if we lost connection during playback, then bail (def not SEGedit).
		' The QAE should probably stop itself at the start of the next item.

		If Me.HasStarted And Not _SplitManager.IsConnected Then
			StartNextItemNeeded(StartNextItemNeededReasonEnum.SplitItemNetControlLost)
		End If
	End Sub

	Private Sub _SplitManager_AdvertBreakNotification(ByVal sender As ISplitManager, Data As SplitBreakNotificationEventArgs) Handles _SplitManager.SplitBreakNotification

		' Break notifications are matched by the log item's reference time against the
		' notification's break date, both converted to UTC, so only a split break item whose time
		' equals the break date reacts.
		If _LogItem Is Nothing OrElse
			_LogItem.ItemType <> MyriadItemTypes.SplitBreak Then

			Exit Sub
		End If

		If _LogItem.ReferenceDateTimeUtc.ToUniversalTime = Data.BreakDateUtc.ToUniversalTime Then
			' Completed only marks this item completed; Dumped, Played or Failed also start the
			' next item; PlayEnding asks for the next item to be cued without starting it. Each
			' case requires the item to have started.
			Select Case Data.NotificationType

				Case ISplitManager.NotificationTypeEnum.Completed
					If HasStarted Then
						SetItemCompleted()
					End If
				Case ISplitManager.NotificationTypeEnum.Dumped,
					ISplitManager.NotificationTypeEnum.Played,
					ISplitManager.NotificationTypeEnum.Failed
					' Interlocked.Exchange sets the flag to 1 and returns its old value, so only
					' the first ending notification that finds it at 0 starts the next item, even
					' when several arrive on different threads or through the group handler, which
					' uses the same flag.
					If HasStarted AndAlso Interlocked.Exchange(_HasSignaledItemPlayedCount, 1) = 0 Then
						StartNextItemNeeded(StartNextItemNeededReasonEnum.SplitItemEnded)
						SetItemCompleted()
					End If
				Case ISplitManager.NotificationTypeEnum.PlayEnding
					If HasStarted Then
						CueNextItemNeeded(CueNextItemNeededReasonEnum.SplitLogItemEnding, False)
					End If
			End Select
		End If
	End Sub

	Private Sub _SplitManager_SplitGroupNotification(ByVal sender As ISplitManager, Data As SplitGroupNotificationEventArgs) Handles _SplitManager.SplitGroupNotification
		' Group notifications are matched by the group id in Information(1); any other item type
		' or group is ignored, and the cases then act as for split breaks.
		If _LogItem.ItemType <> MyriadItemTypes.SplitGroup OrElse
			_LogItem.Information(1) <> Data.GroupId Then

			Exit Sub
		End If

		Select Case Data.NotificationType

			Case ISplitManager.NotificationTypeEnum.Completed
				If HasStarted Then
					SetItemCompleted()
				End If
			Case ISplitManager.NotificationTypeEnum.Dumped,
				ISplitManager.NotificationTypeEnum.Played,
				ISplitManager.NotificationTypeEnum.Failed
				If HasStarted AndAlso Interlocked.Exchange(_HasSignaledItemPlayedCount, 1) = 0 Then
					StartNextItemNeeded(StartNextItemNeededReasonEnum.SplitItemEnded)
					SetItemCompleted()
				End If
			Case ISplitManager.NotificationTypeEnum.PlayEnding
				If HasStarted Then
					CueNextItemNeeded(CueNextItemNeededReasonEnum.SplitLogItemEnding, False)
				End If
		End Select
	End Sub

#End Region

#Region " Timed Events"

	Private _Timer As Timers.Timer

	Private Sub TimerElapsedHandler(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs)

		' Nothing for a DateTime is its minimum value, so the tick does nothing until a start time
		' has been set, nor while there is no engine or it is uninitialised. Returning here skips
		' the restart at the end, so ticking stops.
		If _ParentQae Is Nothing OrElse
			_ParentQae.QaeState.Mode = QaeModeEnum.Uninitialised OrElse
			StartDateTimeUtc <= Nothing Then

			Return
		End If

		Dim logItem As LogItem = _LogItem

		' The next item is cued once the current time reaches PreCueTime before the start time,
		' which for a playing item already holds on the first tick; with a PreCueTime of 5 s and a
		' start 3 s ahead the condition is true. IsNextItemCued is checked so the request is not
		' made while the next item already counts as cued.
		If Not IsNextItemCued AndAlso DateTime.UtcNow >= StartDateTimeUtc - PreCueTime Then
			CueNextItemNeeded(CueNextItemNeededReasonEnum.TimeRemainToNextReachedCueTime, False)
		End If

		If Not IsNextItemPreCued Then
			PreCueNextItemNeeded(CueNextItemNeededReasonEnum.ItemStartedDoCue)
		End If

		' Position is the time elapsed since start and remaining is ActualLength minus that, both
		' clamped at zero: a 30 s item started 12 s ago gives 12 s and 18 s, one started 40 s ago
		' gives 40 s and 0.
		Dim positionTime As TimeSpan = DateTime.UtcNow - StartDateTimeUtc
		If positionTime.Ticks < 0 Then
			positionTime = TimeSpan.Zero
		End If
		Dim remainingTime As TimeSpan = logItem.ActualLength - positionTime
		If remainingTime.Ticks < 0 Then
			remainingTime = TimeSpan.Zero
		End If

		' With a basic connection the item completes by time alone, and exiting here also leaves
		' the timer stopped. Otherwise completion comes from split manager notifications, so a
		' main item running past its length still shows at least 10 ms remaining.
		If (_SplitManager IsNot Nothing) AndAlso _SplitManager.IsBasicConnection Then
			If remainingTime <= TimeSpan.Zero Then
				SetItemCompleted()
				Exit Sub
			End If
		Else
			If Not Me.IsSecondaryItem Then
				' Cant have remaining time of less than 10ms if not completed.
				' This only applies if this is the main item, since it may be used for visuals in SegEd.
				remainingTime = Max(remainingTime, TimeSpan.FromMilliseconds(10))
			End If
		End If

		MyBase.SetPlayedPositions(positionTime, remainingTime, -1)

		' The timer is re-armed only while the next item has not started and the engine is
		' initialised, so ticking ends once playout moves on.
		If Not IsNextItemStarted Then
			If _ParentQae IsNot Nothing AndAlso _ParentQae.QaeState.Mode <> QaeModeEnum.Uninitialised Then
				DirectCast(sender, System.Timers.Timer).Start()
			End If
		End If

	End Sub
#End Region

#Region " Cue Work"

	''' <summary>
	''' Outside SegEdit mode the split manager must exist, be connected and have the Split flag in
	''' its connection type, or the cue fails at once. Only a FullyCued request contacts the
	''' manager; lower levels are just recorded. The result is Success only when CueLevel ends at
	''' FullyCued, so a lower-level request reports FatallyFailed.
	''' </summary>
	Protected Overrides Async Function DoCueWorkAsync(level As CueLevelEnum) As Task(Of CueResultEnum)

		Dim errorString As String

		If Me._ParentQae IsNot Nothing AndAlso
			Me._ParentQae.SegEditMode Then
		Else
			' Checks for efficiency - no point trying if we know it will fail
			If _SplitManager Is Nothing Then
				errorString = "Failed - no Network Controller"
				Return CueResultEnum.FatallyFailed
			End If

			If Not _SplitManager.IsConnected Then
				' No connection
				errorString = "Failed - is not Network Controller"
				Return CueResultEnum.FatallyFailed
			End If

			If (_SplitManager.ConnectionType And ConnectionTypeEnum.Split) = ConnectionTypeEnum.None Then
				' Not a split...?
				errorString = "Failed - network controller is not a Split"
				Return CueResultEnum.FatallyFailed
			End If
		End If

		Dim thisLogItem As LogItem = _LogItem
		If level = CueLevelEnum.FullyCued Then
			Select Case thisLogItem.ItemType

				Case MyriadItemTypes.SplitGroup
					If Me._ParentQae IsNot Nothing AndAlso Me._ParentQae.SegEditMode Then
						CueLevel = level
					Else
						Dim success As Boolean
						Dim saArgs As SplitGroupActionEventArgs
						saArgs = New SplitGroupActionEventArgs(-1, SplitActionEventArgsBase.ActionTypeEnum.Cue, CInt(_LogItem.Information(1)), _LogItem.Reference, _LogItem.EstimatedStartDateTimeUtc)
						' A group id of -1 with a positive MediaId passes the media id to the
						' manager as ForceMediaId.
						If _LogItem.Information(1).Equals(-1) AndAlso _LogItem.MediaId > 0 Then
							saArgs.ForceMediaId = _LogItem.MediaId
						End If
						success = Await _SplitManager.CueSplitGroupAsync(saArgs)
						If success Then
							CueLevel = level
						Else
							' Failed; Split was likely stopped, not cued.
							CueLevel = CueLevelEnum.NotCued
							' A failed cue returns at once only when this item is first in the
							' active items; otherwise the secondary item is still cued and the
							' method returns FatallyFailed at the end, since CueLevel is NotCued.
							If _ParentQae.ActiveItems.GetItem(0) Is Me Then
								errorString = "totally failed and is now current item"
								Return CueResultEnum.FatallyFailed
							End If
						End If
					End If

				Case MyriadItemTypes.SplitBreak
					If Me._ParentQae IsNot Nothing AndAlso Me._ParentQae.SegEditMode Then
						CueLevel = level
					Else
						' Breaks are identified to the manager by reference time and reference
						' rather than by a group id.
						Dim success = Await _SplitManager.CueSplitBreakAsync(thisLogItem.ReferenceDateTimeUtc, thisLogItem.Reference)
						If success Then
							CueLevel = level
						Else
							' Failed; Split was likely stopped, not cued.
							CueLevel = CueLevelEnum.NotCued
							If _ParentQae.ActiveItems.GetItem(0) Is Me Then
								errorString = "totally failed and is now current item"
								Return CueResultEnum.FatallyFailed
							End If
						End If
					End If

				Case Else
					errorString = "Unsupported split item type"
					Return CueResultEnum.FatallyFailed

			End Select

		Else
			Me.CueLevel = level
		End If

		thisLogItem = Nothing

		' Secondary item
		If (Me.SecondaryQaeItem IsNot Nothing) Then
			' The secondary item is cued at the same level after this item, whatever this item's
			' own cue level turned out to be.
			Await Me.SecondaryQaeItem.CueAsync(level)
		End If

		errorString = "Result: " & CueLevel
		Return CType(If(CueLevel = CueLevelEnum.FullyCued, CueResultEnum.Success, CueResultEnum.FatallyFailed), CueResultEnum)

	End Function
#End Region

#Region " Play Work"

	''' <summary>
	''' Repeats the cue checks, plus a LogItem check, before playing. A successful play starts the
	''' position timer; a failure asks the engine to start the next item and returns FatallyFailed.
	''' </summary>
	Protected Overrides Async Function DoPlaySelfWorkAsync() As Task(Of CueResultEnum)
		Dim errorString As String
		If Me._ParentQae Is Nothing OrElse
			Not Me._ParentQae.SegEditMode Then
			' Checks for efficiency - no point trying if we know it will fail
			If _LogItem Is Nothing Then
				errorString = "Failed - no LogItem"
				Return CueResultEnum.FatallyFailed
			End If

			If _SplitManager Is Nothing Then
				errorString = "Failed - no Network Controller"
				Return CueResultEnum.FatallyFailed
			End If

			If Not _SplitManager.IsConnected Then
				' No connection
				errorString = "Failed - is not Network Controller"
				Return CueResultEnum.FatallyFailed
			End If

			If (_SplitManager.ConnectionType And ConnectionTypeEnum.Split) = ConnectionTypeEnum.None Then
				' Not a split...?
				errorString = "Failed - network controller is not a Split"
				Return CueResultEnum.FatallyFailed
			End If
		End If

		Dim success = Await DoPlayAsync()

		If success = CueResultEnum.Success Then
			_Timer.Start()
			errorString = "Success"
			Return CueResultEnum.Success
		Else
			StartNextItemNeeded(StartNextItemNeededReasonEnum.SplitItemFailedToStart)
			Await Task.CompletedTask
			errorString = "Failed to play, so moving on"
			Return CueResultEnum.FatallyFailed
		End If
	End Function

	Protected Overrides Async Function HandleSecondaryDoneAsync() As Task(Of Boolean)
		' When the secondary item plays first, this item's own playback starts once the secondary
		' has finished; the result of that play is not passed on and True is returned either way.
		If Me.SecondaryPlayFirst Then
			Await Me.DoPlaySelfWorkAsync()
		End If
		Return True
	End Function

	Private Async Function DoPlayAsync() As Task(Of CueResultEnum)

		' In SegEdit mode no split command is sent and playing always succeeds, so the timer alone
		' drives the shown position.
		If Me._ParentQae IsNot Nothing AndAlso
			Me._ParentQae.SegEditMode Then

			' SEGedit, just pass the UI aspect
			Return CueResultEnum.Success
		Else
			' Checks for efficiency - no point trying if we know it will fail
			If _SplitManager Is Nothing Then
				Return CueResultEnum.FatallyFailed
			End If

			If Not _SplitManager.IsConnected Then
				' No connection
				Return CueResultEnum.FatallyFailed
			End If
		End If

		Dim result As Boolean

		Dim thisLogItem As LogItem = _LogItem
		Select Case thisLogItem.ItemType
			Case MyriadItemTypes.SplitBreak
				result = Await _SplitManager.PlaySplitBreakAsync(thisLogItem.ReferenceDateTimeUtc, thisLogItem.Reference)
				If result Then
					' The NetworkFault status line is switched on while a split break plays, and
					' off again in DoCloseWorkAsync and DoCompletedWork.
					_ParentQae?.HardwareManager?.SetHardwareStatusLines(Of MyriadNetworkStatus)(
						MyriadNetworkStatus.DisplayEnum.NetworkFault, HardwareLineStateEnum.On, TimeSpan.FromSeconds(1), "FromQAE")

					' When the station is set not to wait for the split to complete, the next item
					' is started as soon as the manager accepts the play; otherwise it is started
					' from the ending notifications handled above.
					If Not _ParentQae.Log.StationSettings.Split.WaitUntilComplete Then
						StartNextItemNeeded(StartNextItemNeededReasonEnum.SplitItemNotWaitingForCompletion)
					End If
					Return CueResultEnum.Success
				Else
					Return CueResultEnum.FatallyFailed
				End If

			Case MyriadItemTypes.SplitGroup
				Dim saArgs As SplitGroupActionEventArgs
				' Group play builds the same arguments as the group cue, including the
				' ForceMediaId rule for group id -1.
				saArgs = New SplitGroupActionEventArgs(-1, SplitActionEventArgsBase.ActionTypeEnum.Cue, CInt(_LogItem.Information(1)), _LogItem.Reference, _LogItem.EstimatedStartDateTimeUtc)
				If _LogItem.Information(1).Equals(-1) AndAlso _LogItem.MediaId > 0 Then
					saArgs.ForceMediaId = _LogItem.MediaId
				End If
				result = Await _SplitManager.PlaySplitGroupAsync(saArgs)
				If result Then
					If Not _ParentQae.Log.StationSettings.Split.WaitUntilComplete Then
						StartNextItemNeeded(StartNextItemNeededReasonEnum.SplitItemNotWaitingForCompletion)
					End If
					Return CueResultEnum.Success
				Else
					Return CueResultEnum.FatallyFailed
				End If
			Case Else
				Return CueResultEnum.FatallyFailed
		End Select

	End Function

#End Region

#Region " User Play/Pause/Stop Control "

	Public Overrides ReadOnly Property IsPausable As Boolean
		Get
			Return _IsPausable
		End Get
	End Property

	Public Overrides Sub TogglePlayPause()
		'Temp disable Pause/Resume for testing
		Return
	End Sub

#End Region

#Region " Close Work"

	''' <summary>
	''' The timer is stopped before any check, so positions stop updating even when the close goes
	''' no further. For a split break the NetworkFault line is turned off and, on a Dump close, the
	''' SplitDumped line pulsed for a second, both before the connection checks. A group is dumped
	''' on the manager at any close level other than None, a break only at the Dump level.
	''' </summary>
	Protected Overrides Async Sub DoCloseWorkAsync(closeLevel As MediaListPlayer.CloseItemLevelEnum)
		Dim errorString As String = String.Format("CloseLevel: {0}", closeLevel.ToString())

		If _Timer IsNot Nothing Then
			_Timer.Stop()
		End If

		If _ParentQae Is Nothing Then
			errorString = "Failed - no QAE"
			Return
		End If

		If _LogItem Is Nothing Then
			errorString = "Failed - no LogItem"
			Return
		End If

		If _ParentQae IsNot Nothing AndAlso _ParentQae.SegEditMode Then
			errorString = "SegEdit playback of split item completed"
			Return
		End If

		If _LogItem.ItemType = MyriadItemTypes.SplitBreak Then
			_ParentQae?.HardwareManager?.SetHardwareStatusLines(Of MyriadNetworkStatus)(
				MyriadNetworkStatus.DisplayEnum.NetworkFault, HardwareLineStateEnum.Off, TimeSpan.FromSeconds(1), "FromQAE")
			If closeLevel = MediaListPlayer.CloseItemLevelEnum.Dump Then
				_ParentQae?.HardwareManager?.SetHardwareStatusLines(Of MyriadNetworkStatus)(
					MyriadNetworkStatus.DisplayEnum.SplitDumped, HardwareLineStateEnum.Pulse, TimeSpan.FromSeconds(1), "FromQAE")
			End If
		End If

		If _SplitManager Is Nothing Then
			errorString = "Failed - no Network Controller"
			Return
		End If

		If Not _SplitManager.IsConnected Then
			' No connection
			errorString = "Failed - is not Network Controller"
			Return
		End If

		If (_SplitManager.ConnectionType And ConnectionTypeEnum.Split) = ConnectionTypeEnum.None Then
			' Not a split...?
			errorString = "Failed - network controller is not a Split"
			Return
		End If

		If closeLevel <> MediaListPlayer.CloseItemLevelEnum.None Then
			Dim thisLogItem As LogItem = _LogItem
			Select Case thisLogItem.ItemType
				Case MyriadItemTypes.SplitGroup
					Dim saArgs As SplitGroupActionEventArgs
					saArgs = New SplitGroupActionEventArgs(-1, SplitActionEventArgsBase.ActionTypeEnum.Dump, CInt(_LogItem.Information(1)), _LogItem.Reference, DateTime.UtcNow)
					Await _SplitManager.DumpSplitGroupAsync(saArgs)

				Case MyriadItemTypes.SplitBreak
					If closeLevel = MediaListPlayer.CloseItemLevelEnum.Dump Then
						Await _SplitManager.DumpSplitBreakAsync(thisLogItem.ReferenceDateTimeUtc, thisLogItem.Reference)
					End If
			End Select
			thisLogItem = Nothing
		End If

	End Sub

#End Region

End Class
