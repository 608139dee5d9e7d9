Imports System.Collections.ObjectModel
Imports System.Timers
Imports System.Windows

Imports GaldeLio.Common6
Imports GaldeLio.Common6.UI
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadPlayoutCore6.My.Resources
Imports GaldeLio.MyriadPlayoutCore6.OnAirControl

Partial Public Class QnxtAudioEngine
	Inherits QaeBase
	Implements IQae

	Private Async Function StartRunningAsync(itemSequence As LogItemSequence,
											 startAfterPlayer As Integer,
											 adoptExistingRunningQaeItems As Boolean,
											 reason As IQae.ChangeModeReasonEnum,
											 silentMode As Boolean) As Task(Of Boolean)

		' Store Sequence of start item so we can check subsequently if start item has been moved
		' itemSequence parameter may be null if we are just moving on to the next item within the current hour
		' It will be set now to the start item
		' Log hour should during this function be accessed only through FullLog object, not directly 
		' from the FullLogTable.LogItems

		' Start running playback
		' If Player = 0, start on highlit item
		' Otherwise start after highlit item has finished and move highlit marker to next item

		' Return True if successful

		Debug.EnterMethod($"itemSequence:{itemSequence.ToString},startAfterPlayer:{startAfterPlayer}")

		Dim itemLogItem = _Log.ReadItem(itemSequence.Reference, LogItemAdditionalInfoEnum.Minimum Or LogItemAdditionalInfoEnum.QaeMedItemLoadInfo)

		' Returns before any active items are cleared, so a missing start item leaves the current
		' state as it is.
		If itemLogItem Is Nothing Then
			Debug.ExitMethod("Cannot find logItem, no idea where to start")
			Return False
		End If

#Region " Check if players already playing active items from previous item (e.g. AutoFade) "

		' Players that are unloading, or that carry MediaId -99, do not count as loaded.
		Dim loadedPlayers = (From p In _MediaEngine.MediaPlayers.Players.Values
							 Where p.State.Status <> MediaPlayerState.StatusEnum.Unloading AndAlso p.MediaId <> -99
							 Select p).ToList

		Dim LoadedItem As QaeBaseItem = Nothing

		' If doing non-rewind restart, try to find existing QaeMediaItem that is already playing that we can readopt
		If adoptExistingRunningQaeItems Then

			' Because Highlit item and previous(-ish) items may be both  
			' starting together simultaneously, search for highlit item first
			For quickSearch = 1 To 2

				Dim searchLogItem = itemLogItem
				If quickSearch = 1 Then
					' BreakJingle and VoiceTrackXFade items are never readopted. The first pass
					' skips forward past them to the next item, and the second pass rejects a
					' previous item of either type.
					While searchLogItem IsNot Nothing AndAlso (searchLogItem.ItemType = MyriadItemTypes.BreakJingle OrElse searchLogItem.ItemType = MyriadItemTypes.VoiceTrackXFade)
						' Search forward
						searchLogItem = _Log.ReadNextItem(searchLogItem.Reference, LogItemAdditionalInfoEnum.End)
					End While
				Else
					searchLogItem = _Log.ReadPreviousItem(searchLogItem.Reference, LogItemAdditionalInfoEnum.End)
					If searchLogItem IsNot Nothing Then
						Select Case searchLogItem.ItemType
							Case MyriadItemTypes.BreakJingle, MyriadItemTypes.VoiceTrackXFade
								searchLogItem = Nothing ' Don't readopt previous item if it's this type
						End Select
					End If
				End If

				' Leaves both passes. If the forward search finds nothing, the previous item is
				' not tried.
				If searchLogItem Is Nothing Then Exit For

				If MediaEngCoreShared.IsMyriadTypeMediaItem(searchLogItem.ItemType, False) Then

					' An index of 0 means no player holds this item at or before Paused status.
					Dim index = _MediaEngine.MediaPlayers.GetPlayerIndexByMediaId(0, searchLogItem.Reference, MediaPlayerState.StatusEnum.Paused)

					If index <> 0 Then

						' For a Play request, an item already playing cannot be adopted. Only a
						' player at Paused status or later qualifies.
						If reason = IQae.ChangeModeReasonEnum.Play Then
							' Can't adopt item if it is already playing and we are doing a full hard play from playout buttons
							' Otherwise (if not already playing) we can pop it into highlight manually
							' But still can't adopt if it's already playing
							' (It would also mean that item is last item in logsheet, and is previous item paused at the @do. 
							' We can't resume that previous item if we did a full hardplay here.)
							If _MediaEngine.MediaPlayers.Players(index).State.Status < MediaPlayerState.StatusEnum.Paused Then
								' Can't use it
								searchLogItem = Nothing
							Else
								' Paused, can use it
							End If
						End If

						If searchLogItem IsNot Nothing Then
							searchLogItem.MediaItem = _MediaEngine.MediaPlayers.Players(index).State.MediaItem?.DeepCopy
							Dim alreadyLoadedItem = DirectCast(QaeBaseItem.GetNewQaeItem(searchLogItem, QaeBaseItem.QaeItemTypeEnum.MediaItem, Me), QaeMediaItem)
							Await alreadyLoadedItem.AdoptPlayerAsync(_MediaEngine.MediaPlayers.Players(index))
							LoadedItem = alreadyLoadedItem
							Exit For
						End If
					Else
						' This player isn't loaded
					End If
				End If

			Next
		Else

			' Don't try and adopt player(s), but there may be other players already playing, do we need to dump them?

		End If

#End Region

		If LoadedItem Is Nothing Then

			Debug.Append($"Highlit item is not found already running anywhere, Loaded Player Count :{loadedPlayers.Count}")

			' A startAfterPlayer of 0 starts directly on the item. -1 offers to start after the
			' longest loaded player. Any other value is the index of the player to wait for.
			If startAfterPlayer <> 0 And loadedPlayers.Count > 0 Then

				If startAfterPlayer = -1 Then

#Region "When player already running and we dont also adopt the item"

					'If we get here, clearly we have players playing so why dont we carry on with resume stuff?
					'Unless resuming is no longer possible because breakjingles have been moved

					Dim longestLoadedPlayer = (From p In loadedPlayers
											   Order By p.State.RemainingTimeToExtro Descending
											   Select p).FirstOrDefault

					' If the longest player has no media item, there is no prompt and nothing is
					' adopted.
					If longestLoadedPlayer?.State?.MediaItem Is Nothing Then
					Else
						' Get end of next voice track end... 

						Debug.Append("Prompting user if they want to start after longest item")
						Dim msgResult = HelperWpf.TopMostMessageBox.Show(String.Format(PlayoutStringResources.DoYouWantToStartAfter0HasFinishedQuestionText, longestLoadedPlayer.State.MediaItem.SimpleTitle(True)),
																		 PlayoutStringResources.StartLogPlaybackText,
																		 MessageBoxButton.YesNoCancel,
																		 MessageBoxImage.Question)

						' Cancel aborts the start. No adopts nothing, and the start item then
						' loads as normal.
						Select Case msgResult
							Case MessageBoxResult.Cancel
								Debug.ExitMethod("User cancelled choice of starting after current item")
								Return False
							Case MessageBoxResult.Yes
								' Save highlit item log item reference
								' reset highlit marker to next item and remove all previous items from QAE
								Dim alternatePreviousLogItem As New LogItem(0)
								If longestLoadedPlayer?.State?.MediaItem IsNot Nothing Then
									MyriadLog.FillLogItemFromMediaItem(alternatePreviousLogItem, longestLoadedPlayer.State.MediaItem, longestLoadedPlayer.State.MediaItem.ItemType, MyriadLog.FillLogItemChainTypeEnum.None, _MyriadDatabase, _StationId, _MyriadDatabase.GetStationAttributesId(_StationId))
									Dim longestPlayerItem = DirectCast(QaeBaseItem.GetNewQaeItem(alternatePreviousLogItem, QaeBaseItem.QaeItemTypeEnum.MediaItem, Me), QaeMediaItem)
									Await longestPlayerItem.AdoptPlayerAsync(longestLoadedPlayer)
									LoadedItem = longestPlayerItem
								End If
							Case MessageBoxResult.No
						End Select

					End If
#End Region

				Else
					' Start after specific player completes
					Dim searchPlayer = (From p In loadedPlayers
										Where p.PositionIndex = startAfterPlayer).FirstOrDefault
					If searchPlayer?.State?.MediaItem Is Nothing Then
					Else
						Dim alternatePreviousLogItem As New LogItem(0)
						If searchPlayer?.State?.MediaItem IsNot Nothing Then
							MyriadLog.FillLogItemFromMediaItem(alternatePreviousLogItem, searchPlayer.State.MediaItem, searchPlayer.State.MediaItem.ItemType, MyriadLog.FillLogItemChainTypeEnum.None, _MyriadDatabase, _StationId, _MyriadDatabase.GetStationAttributesId(_StationId))
							Dim searchPlayerItem = DirectCast(QaeBaseItem.GetNewQaeItem(alternatePreviousLogItem, QaeBaseItem.QaeItemTypeEnum.MediaItem, Me), QaeMediaItem)
							Await searchPlayerItem.AdoptPlayerAsync(searchPlayer)
							LoadedItem = searchPlayerItem
						End If

					End If
				End If
			End If
		End If

		' Now we are ready to fill up log sheet

		ClearActiveItems(IQae.ChangeModeReasonEnum.Cue, False, True)

		' Reset QAE to a Normal state ready to acts as a slave if we aren't the Controlling QAE Instance.
		Dim newHour = LogItemSequence.GetUtcDateTimeFromSequenceBase(itemSequence.SequenceBase)
		_QaeState.CurrentHourDateTimeUtc = newHour

		Dim continueFromLiveHour = False

		' An adopted item takes the place of the waiting placeholder, so no free player check is
		' made.
		If LoadedItem IsNot Nothing Then
			' Item is already loaded, set up logitem :
			If LoadedItem.LogItem.Reference <> 0 Then
				Await UpdateQaeItemPlayingStateAsync(LoadedItem, LogItemPlayingStateEnum.PlayCommRequestedOrStarted, True).ConfigureAwait(False)
			Else
				' Adoption dummy item, use live item
				LoadedItem.LogItem.SequenceBase = itemLogItem.ItemSequence.SequenceBase
				' Places the adopted item one index before the start item so the start item
				' follows it. For example, a start item at index 5 gives the adopted item index 4.
				LoadedItem.LogItem.SequenceIndex = itemLogItem.ItemSequence.SequenceIndex - 1
			End If
			AddItemToActiveItems(LoadedItem)
			SetQaeStateMainItem(LoadedItem)

			Await UpdateActiveItemsListFromDatabaseAsync(True)
		Else
			' Creates new HOST item
			If _MediaEngine.MediaPlayers.GetAvailablePlayerCount(MediaPlayerState.StatusEnum.LoadedAndPaused) <= 0 Then

				MessageBox.Show(PlayoutStringResources.ThereAreNoEmptyPlayersAvailableToUseText, PlayoutStringResources.StartLogPlaybackText, MessageBoxButton.OK, MessageBoxImage.Exclamation)
				Debug.ExitMethod("No available players")
				Return False

			Else
			End If

			Debug.Append("Clear Active Events OK")

			' Only the controlling instance removes play markers and AutoFade items. Other
			' instances leave the log as it is.
			If _OnAirControl IsNot Nothing AndAlso _OnAirControl.IsController Then
				RemoveAllPlayMarkersForHour(itemSequence.SequenceBase)
				' Auto-filled items are deleted only when the station setting is on and the mode
				' is Live.
				Dim deleteAutoFilledItems = FullLog.StationSettings.AutoTrim.DeleteAutoFilledItemsFromLiveHours AndAlso QaeState.Mode = DbCoreShared.QaeModeEnum.Live

				Await RemoveAutoFadeAndRestoreDroppedAsync(itemSequence, deleteAutoFilledItems, silentMode)
				Debug.Append("Remove AutoFade OK")
			Else

			End If

			' A live hour reached other than by a Play request gets no placeholder. The first
			' active item is played directly further down.
			If reason <> IQae.ChangeModeReasonEnum.Play AndAlso itemLogItem.ItemType = MyriadItemTypes.LiveHour Then
				' Get to silent non adopt player to play
				continueFromLiveHour = True
				SetQaeStateMainItem(itemLogItem.ItemSequence)
			Else
				Dim qItem As New LogItem(0)
				qItem.ItemTitle = PlayoutStringResources.ClickPlayToStartText
				qItem.Artists = New ObservableCollection(Of ArtistInfo)({
					New ArtistInfo(0, PlayoutStringResources.WaitingForGoWithBracketsText)
				})
				qItem.ParentSectionHourMode = QaeState.Mode

				Dim waitItem = DirectCast(QaeBaseItem.GetNewQaeItem(qItem, QaeBaseItem.QaeItemTypeEnum.WaitingForGoItem, Me), QaeWaitingForGoItem)

				With waitItem
					' A Play request keeps its reason on the placeholder and shows the smart
					' transfer text instead of the click-to-play title.
					If reason = IQae.ChangeModeReasonEnum.Play Then
						.Reason = reason
						.LogItem.ItemTitle = PlayoutStringResources.WaitingForSmartTransferText
					End If
				End With
				waitItem.LogItem.SequenceBase = itemLogItem.ItemSequence.SequenceBase
				' Same placement as for an adopted item: the placeholder sits at index - 1, just
				' ahead of the start item.
				waitItem.LogItem.SequenceIndex = itemLogItem.ItemSequence.SequenceIndex - 1

				SetQaeStateMainItem(waitItem)
				' The placeholder is played before it is added to the active items.
				Await waitItem.PlayAsync()

				AddItemToActiveItems(waitItem)

			End If

			' Any result at or above Success counts as finding further items.
			If (Await UpdateActiveItemsListFromDatabaseAsync(True)) >= UpdateActiveItemsListResultEnum.Success Then
				Debug.Append("Cue Next Item OK")
			Else
				' If we are doing an autorun, don't run any further
				If Not silentMode Then
					MessageBox.Show(PlayoutStringResources.MyriadCouldNotFindAnyFurtherValidItemsInLogToUseText, PlayoutStringResources.StartLogPlaybackText, MessageBoxButton.OK, MessageBoxImage.Exclamation)
				End If

				Debug.ExitMethod("Nothing further in the log")
				Return False
			End If

		End If

		' If item is found in log, and we are cuing from QAE, it would be On the same hour, so we can use
		Dim qh = _QaeState
		Dim ShowDetail = _Log.ReadHourStartItem(itemSequence.SequenceBase, silentMode)
		If ShowDetail IsNot Nothing Then
			' Missing show fields become empty strings. Presenters are taken as they are.
			qh.CurrentHourShowReference = If(ShowDetail.ShowReference, "")
			qh.CurrentHourShowName = If(ShowDetail.ShowName, "")
			qh.CurrentHourShowTitle = If(ShowDetail.ShowTitle, "")
			qh.CurrentHourShowPresenters = ShowDetail.ShowPresenters
		End If

		' Only the live hour path plays the first item. Every other path refreshes the on-air and
		' cue timing instead.
		If continueFromLiveHour And _ActiveItems.ItemsCount > 0 Then
			Await _ActiveItems.Items.FirstOrDefault.PlayAsync()
		Else
			UpdateLogItemTimingAsync(New UpdateLogItemTimingParams(updateOnAir:=True, updateCue:=True, forShutdown:=silentMode), False)
		End If

		qh = Nothing

		UpdateNowPlayingInformationAsync(False, True, UpdateReasonEnum.StartRunning)

		Debug.ExitMethod("Success")
		Return True
	End Function

End Class
