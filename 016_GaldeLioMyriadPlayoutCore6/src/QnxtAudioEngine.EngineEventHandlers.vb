' Handles engine events for the playout engine by reconciling its active items with outside state.
' The handled events are media engine reconnection, a change of on-air controller, hardware line
' changes and split break log edits. The handlers share the running state, the active item list
' and the full log. A reconnect re-binds media items to the engine's players. A controller change
' marks items as on air and can switch Live mode to Automated. A hardware line can trigger Go, and
' a split log edit re-requests split lengths.
Imports GaldeLio.Common6.ProcessApplication
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.ILog.LogRefs
Imports GaldeLio.MyriadDatabaseCore6.SimpleLogVersionCollectionScheduler
Imports GaldeLio.MyriadDatabaseCore6.SimpleMindscapeScheduler
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadMediaEngineCore6.FeedComponent
Imports GaldeLio.MyriadMediaEngineCore6.MediaListPlayer
Imports GaldeLio.MyriadMediaEngineCore6.MediaPlayerBase.PlayerSetupDetails
Imports GaldeLio.MyriadMediaEngineCore6.UdpComponent.UdpComponentNetworkInterface.NetworkInterfaceSetupDetails
Imports GaldeLio.MyriadPlayoutCore6.Connections
Imports GaldeLio.MyriadPlayoutCore6.Connections.MyriadNetwork
Imports GaldeLio.MyriadPlayoutCore6.Hardware
Imports GaldeLio.MyriadPlayoutCore6.Hardware.Safety
Imports GaldeLio.MyriadPublicData.Core.Commands
Imports GaldeLio.MyriadPublicData.Core.Converters
Imports GaldeLio.MyriadPublicData.Core.GeneralCommands
Imports GaldeLio.MyriadPublicData.Core.Interfaces

Partial Public Class QnxtAudioEngine
	Inherits QaeBase
	Implements IQae

#Region "FeedComponent"


	''' <summary>
	''' Re-binds each active media item to the engine's player with the same reference. Primary
	''' items are handled first, then the media items held as secondaries.
	''' </summary>
	Private Async Sub _MediaEngine_EngineConnectedEvent(engine As MediaEngine, engineType As MediaEngine.PlayerTypeEnum) Handles _MediaEngine.EngineConnectedEvent

		' Works only while running, and any failure outside the per-item handling is caught and
		' ignored.
		If Me.QaeState IsNot Nothing AndAlso Me.QaeState.IsRunning Then
			Try

				Dim mediaItems As List(Of QaeBaseItem) = (From i As QaeBaseItem In Me.ActiveItems.GetAllItems().Where(Function(i) TypeOf i Is QaeMediaItem) Select i).ToList()

				For Each mediaItem As QaeMediaItem In mediaItems
					If mediaItem.MediaPlayer IsNot Nothing Then
						Try

							' If the reference lookup or the media id check throws, the catch
							' below marks the item completed and closes it.
							Dim mediaPlayer As MediaPlayerBase = engine.MediaPlayers.Players(mediaItem.MediaPlayer.Reference)
							If mediaPlayer.IsSameMediaId(mediaItem.MediaPlayer.MediaId, mediaItem.MediaPlayer.LogReference) Then
								Await mediaItem.AdoptPlayerAsync(mediaPlayer)

							Else
								' When the player now holds other media, an item that had started
								' is completed. One that had not started falls back to PartCued,
								' and both are closed.
								If mediaItem.HasStarted Then
									mediaItem.SetItemCompleted()
								Else
									mediaItem.CueLevel = QaeBaseItem.CueLevelEnum.PartCued
								End If
								mediaItem.Close()

							End If

						Catch ex As Exception
							mediaItem.SetItemCompleted()
							mediaItem.Close()
						End Try
					End If
				Next

				' Selects the secondary item of each active item whose secondary is a media item.
				' The same adopt, complete or re-cue rules apply to these.
				Dim secondaryItems As List(Of QaeBaseItem) = (From i As QaeBaseItem In Me.ActiveItems.GetAllItems().Where(Function(i) i.SecondaryQaeItem IsNot Nothing AndAlso TypeOf i.SecondaryQaeItem Is QaeMediaItem) Select i.SecondaryQaeItem).ToList()

				For Each mediaItem As QaeMediaItem In secondaryItems
					If mediaItem.MediaPlayer IsNot Nothing Then
						Try

							Dim mediaPlayer As MediaPlayerBase = engine.MediaPlayers.Players(mediaItem.MediaPlayer.Reference)
							If mediaPlayer.IsSameMediaId(mediaItem.MediaPlayer.MediaId, mediaItem.MediaPlayer.LogReference) Then
								Await mediaItem.AdoptPlayerAsync(mediaPlayer)

							Else
								If mediaItem.HasStarted Then
									mediaItem.SetItemCompleted()
								Else
									mediaItem.CueLevel = QaeBaseItem.CueLevelEnum.PartCued
								End If
								mediaItem.Close()

							End If

						Catch ex As Exception
							mediaItem.SetItemCompleted()
							mediaItem.Close()
						End Try
					End If
				Next

			Catch ex As Exception

			End Try
		End If

	End Sub

#End Region

	''' <summary>
	''' Runs only when the log is loaded, there is a first item in theory and this control has
	''' become the controller.
	''' </summary>
	Private Async Sub _OnAirControl_IsControllerChangedEvent(sender As OnAirControl) Handles _OnAirControl.IsControllerChangedEvent

		Dim control As OnAirControl = CType(sender, OnAirControl)
		If FullLog IsNot Nothing Then

			Dim qaeItem As QaeBaseItem = Me._ActiveItems.GetItemsInTheory().FirstOrDefault()
			If qaeItem IsNot Nothing AndAlso control.IsController Then
				Dim item = qaeItem
				item.HasEverBeenOnAir = True

				' The primary item's start time is written to the log only when it is
				' FullyStarted. The secondary check below uses HasStarted as a plain truth value.
				If item.HasStarted = QaeItemHasStartedEnum.FullyStarted Then
					item.LogItem.EstimatedStartDateTimeUtc = item.StartDateTimeUtc
					FullLog.SetItemStartTimeAsync(item.LogItem.ItemSequence, item.StartDateTimeUtc)
				End If

				If Not item.IsNextItemStarted Then
					'' Hack to show tagging change on fader bar (Next Item starting)...
					Await UpdateQaeItemPlayingStateAsync(qaeItem, LogItemPlayingStateEnum.StartingEarlyNext, False).ConfigureAwait(False)
				End If

				If item.SecondaryQaeItem IsNot Nothing Then
					With item.SecondaryQaeItem
						.HasEverBeenOnAir = True

						If .HasStarted Then
							.LogItem.EstimatedStartDateTimeUtc = .StartDateTimeUtc
							FullLog.SetItemStartTimeAsync(.LogItem.ItemSequence, .StartDateTimeUtc)
						End If

					End With

					If Not item.SecondaryQaeItem.IsNextItemStarted Then
						'' Hack to show tagging change on fader bar (Next Item starting)...
						Await UpdateQaeItemPlayingStateAsync(item.SecondaryQaeItem, LogItemPlayingStateEnum.StartingEarlyNext, False).ConfigureAwait(False)
					End If

				End If

				Dim items As List(Of QaeBaseItem) = _ActiveItems.GetAllItems()
				If items IsNot Nothing Then
					' Skips the first entry of the full list and flags every later item and its
					' secondary as having been on air.
					items.Skip(1).ToList().ForEach(
						Sub(i)
							i.HasEverBeenOnAir = True
							If i.SecondaryQaeItem IsNot Nothing Then
								i.SecondaryQaeItem.HasEverBeenOnAir = True
							End If
						End Sub)
				End If

				If _QaeState.Mode = DbCoreShared.QaeModeEnum.Live Then
					' In Live mode, reads the hour start for the first item's base sequence. If
					' that hour is set to Automated, the mode changes to Automated at that item
					' with the Play reason.
					Dim hourStart As ILog.HourStartItem = FullLog?.ReadHourStartItem(qaeItem.LogItem.SequenceBase(), True)
					If hourStart IsNot Nothing AndAlso hourStart.HourMode = DbCoreShared.QaeModeEnum.Automated Then
						Await ChangeModeAsync(qaeItem.LogItem.ItemSequence, DbCoreShared.QaeModeEnum.Automated, IQae.ChangeModeReasonEnum.Play, True, False, False)
					End If
				End If
			End If
		End If
	End Sub


#Region "HardwareManager"

#Region "Functions"

	''' <summary>
	''' Something has happened in the hardware
	''' </summary>
	''' <param name="sender">Hardware Manager</param>
	''' <param name="assignment">The Hardware Manager Object sending the event</param>
	''' <param name="e">The event reason</param>
	Private Async Sub _HardwareManager_LineEvent(ByVal sender As HardwareManagerBase, ByVal assignment As HardwareManagerBase.LineAssignment, ByVal e As HardCoreClient6.HardwareEvent) Handles _HardwareManager.LineEvent

		' A null state gives Nothing here, which counts as false, so nothing happens when the
		' engine is not running.
		If QaeState?.IsRunning Then
			Dim qaeItem As QaeBaseItem = ActiveItems?.GetItem(0)
			If qaeItem?.LogItem IsNot Nothing Then
				' Encodes device and line as one number: device index 2 with line index 5 gives
				' 205. This must match an end trigger's HWLineNumber built the same way.
				Dim index As Integer = assignment.Address.DeviceConnectionIndex * 100 + assignment.Address.LineIndex

				' Fires only for a hardware end trigger on the first active item whose expected
				' line state equals the new state.
				If qaeItem.LogItem.EndTriggers.Any(Function(i) i.TriggerType = LogItem.EndTrigger.TriggerTypeEnum.Hardware AndAlso e.NewState = i.HWLineState AndAlso i.HWLineNumber = index) Then
					Try
						' A failure while pressing Go is caught and ignored, so the event handler
						' does not throw.
						Await GoPressedAsync(QaeGoReasonEnum.HardwareEndTrigger)
					Catch

					End Try
				End If
			End If
		End If

	End Sub

#End Region

#End Region

#Region "SplitManagerMediaEngineConnection"

	''' <summary>
	''' After a split break log edit, split item lengths are requested again from the main item
	''' sequence for the configured number of hours. This is skipped when the state is missing or
	''' NotInUse.
	''' </summary>
	Private Async Sub _SplitManagerConnection_SplitBreakLogEdited(sender As ISplitManager, e As EventArgs) Handles _SplitManagerConnection.SplitBreakLogEdited

		If _QaeState IsNot Nothing AndAlso _QaeState.Mode <> DbCoreShared.QaeModeEnum.NotInUse Then
			Await RequestSplitItemLengthsAsync(_QaeState.MainItemSequence, CShort(_Log.StationSettings.Split.NumberHoursToQuery))
		End If

	End Sub

#End Region

End Class
