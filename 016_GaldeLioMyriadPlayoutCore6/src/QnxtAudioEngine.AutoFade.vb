#Region " Imports "
Imports GaldeLio.Common6.Extensions
Imports GaldeLio.Common6.UI.Controls.ImageScrubber
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadMediaEngineCore6
#End Region

Partial Public Class QnxtAudioEngine
	Inherits QaeBase
	Implements MyriadDatabaseCore6.IQae

#Region " Auto Fade / Trim "

	''' <summary>
	''' Applies trim mode, trim time and play rate to a queued item. Nothing happens if the item is
	''' not in the QAE or all three values already match.
	''' </summary>
	Private Async Function ChangeQaeItemAutoFadeAsync(logReference As Integer,
													  trimMode As LogItem.AutoTrimModeEnum,
													  trimTime As TimeSpan,
													  playRate As Double) As Task

		___BRDebug.EnterMethod2(DebugMode.Database, $"logReference:{logReference}, trimMode:{trimMode.ToString()}, trimTime:{trimTime.TotalSeconds} secs")

		' Find the item 
		Dim qaeItem As QaeBaseItem = Nothing
		' First are we in QAE?
		qaeItem = GetQaeItem(logReference)

		If qaeItem Is Nothing Then
			' Nothing to do?
			___BRDebug.ExitMethod2(DebugMode.Database, "Not in QAE")
			Return
		End If

		With qaeItem

			' Now only push if there is a change.
			' Also check the pitch change (playrate)
			If .LogItem.HasAutoTrimStretch OrElse ((trimMode And LogItem.AutoTrimModeEnum.Stretch) <> 0 AndAlso playRate <> 0 And playRate <> 1) Then
				' A started item keeps its current play rate: the rate is taken from the LogItem
				' and the Stretch bit is set or cleared to match, so a started item can only
				' change trim time and the other mode bits.
				If .HasStarted <> False Then
					If .LogItem.HasAutoTrimStretch Then
						'having to do this due to UI not changing the playrate
						playRate = .LogItem.AutoTrimPlayRate
						trimMode = trimMode Or LogItem.AutoTrimModeEnum.Stretch
					Else
						'having to do this due to UI not changing the playrate
						playRate = 1
						trimMode = trimMode And Not LogItem.AutoTrimModeEnum.Stretch
					End If
				End If
			End If

			If .LogItem.AutoTrimMode = trimMode And
			   .LogItem.AutoTrim = trimTime And
			   .LogItem.AutoTrimPlayRate = playRate Then
				' Nothing to do
				___BRDebug.ExitMethod2(DebugMode.Database, "No changes needed")
				Return
			End If

			' This must be worked out before the LogItem fields are overwritten below, because it
			' compares the old play rate with the new one.
			Dim reCue = .HasStarted = False AndAlso
						.CueLevel = QaeBaseItem.CueLevelEnum.FullyCued AndAlso
						.LogItem.AutoTrimPlayRate <> playRate

			.LogItem.AutoTrimMode = trimMode
			.LogItem.AutoTrim = trimTime
			.LogItem.AutoTrimPlayRate = playRate

			' Only a play rate change on a fully cued media item that has not started causes a
			' re-cue. Trim time or mode changes alone go through the timing and volume updates.
			If reCue AndAlso TypeOf qaeItem Is QaeMediaItem Then
				' Need to re-cue it, so return it first.
				Await CType(qaeItem, QaeMediaItem).ReCueInPlayerAsync()
			End If

			.UpdateTimingOverrides()
			' And push it to the player.
			Await .UpdateVolumeChangesAsync()

		End With

		' Finally, firstitem timings may be impacted, in some cases we must 
		' update the other timing sources (if this is the firstitem).
		If qaeItem Is _ActiveItems.MainItem Then
			' Changes to the main item also reach the QAE state timing.
			UpdateQaeStateMainItemTiming(qaeItem)
			___BRDebug.ExitMethod2(DebugMode.Database, "Also called UpdateQaeStateMainItemTiming")
		Else
			___BRDebug.ExitMethod2(DebugMode.Database, "")
		End If

	End Function

#End Region

#Region " LogItemChanged event handler "

	Protected Overrides Async Sub LogItemChangedHandler(sender As ILog,
														e As MyriadDatabaseCore6.ILog.LogItemChangedEventArgs)

		' Ignore if this is happening whilst we are doing a bulk change
		If Not sender.IsBulkChangeActive AndAlso
		   e.IsReceivedMessage AndAlso
		   AzureMethods.AzureStorage.IsConnected AndAlso
		   e.ItemSequence.IsInRange(QaeEarliestInterestedSequence, QaeLatestInterestedSequence) Then

			' The four listed types are left out of the delayed refresh only. They are still
			' handled one by one below.
			Select Case e.ChangeType
				Case MyriadDatabaseCore6.ILog.ItemChangeTypeEnum.PlayingState,
					 MyriadDatabaseCore6.ILog.ItemChangeTypeEnum.EstimatedStartDateTime,
					 MyriadDatabaseCore6.ILog.ItemChangeTypeEnum.PlayedInformation,
					 MyriadDatabaseCore6.ILog.ItemChangeTypeEnum.LockDuration
					' These should NOT fall into that category, as we need to process those still
				Case Else
					RequestUpdateActiveItems(True)
			End Select
		End If

		' This Select runs for every change, whatever the bulk, received-message or range checks
		' above decided.
		Select Case e.ChangeType
			Case MyriadDatabaseCore6.ILog.ItemChangeTypeEnum.PlayingState
				' Immediate item change, just load it directly.
				Dim itemPlayingState As LogItemPlayingStateEnum
				' Values that do not parse as a playing state are ignored.
				If [Enum].TryParse(Of MyriadDatabaseCore6.LogItemPlayingStateEnum)(e.Value, itemPlayingState) Then
					' And let the individual items to work it out.
					Dim qaeItem = GetQaeItem(e.ItemSequence.Reference)
					If qaeItem IsNot Nothing Then
						qaeItem.LogItem.PlayingState = itemPlayingState
					End If
				End If

			Case MyriadDatabaseCore6.ILog.ItemChangeTypeEnum.PlayedInformation
				' NOTE: As this will most often occur for the firstitem, special consideration is across the original object, but only partially updated
				Dim playedItem = TryCast(e.Value, LogItem)
				' Only played date, length and location are copied. The rest of the live LogItem
				' is kept as it is.
				If playedItem Is Nothing Then Exit Select
				Dim qaeItem = GetQaeItem(e.ItemSequence.Reference)
				If qaeItem Is Nothing Then Exit Select
				With qaeItem.LogItem
					' Partial update, we only care about some key values
					.PlayedDateTime = playedItem.PlayedDateTime
					.PlayedLength = playedItem.PlayedLength
					.PlayedLocation = playedItem.PlayedLocation
				End With

			Case MyriadDatabaseCore6.ILog.ItemChangeTypeEnum.ChainType
				___BRDebug.Append($"QAE:LogItemChanged stationId:{StationId}, reference:{e.ItemSequence.Reference.ToString()}, changeType:{e.ChangeType.ToString()}", DebugMode.Qae, DebugIndent.None)
				' An item changing chaintype basically means no QAE for you.
				Dim newLogItemChainType As LogItemChainTypeEnum
				If [Enum].TryParse(Of LogItemChainTypeEnum)(e.Value, newLogItemChainType) Then

					If newLogItemChainType = LogItemChainTypeEnum.Bin Then
						' Easy, just remove it, if it is in QAE then the update will dump it.
						RequestUpdateActiveItems(True)
					Else
						Dim qaeItem = GetQaeItem(e.ItemSequence.Reference)
						If qaeItem IsNot Nothing Then
							' A QAE copy still marked Bin is not just given the new type; a full
							' update is requested instead.
							If qaeItem.LogItem.ChainType = LogItemChainTypeEnum.Bin Then
								RequestUpdateActiveItems(True)
							Else
								qaeItem.LogItem.ChainType = newLogItemChainType
								' And let the individual items to work it out.
							End If
						Else

							' If this was from a switch, then it would have already 
							' occurred in the WDT function, to here would not have been called, not 
							'	it is only now turning up late.
							' If it was a "catch-up" then we still want the UI updated
							' refresh anyhow, cost it 1 - 2 seconds, but it is essential.
							' in all this would be handy to know which action the change 
							' was thought to associate with.

							Dim nextItem As QaeBaseItem = _ActiveItems.GetAllItems.Skip(1).FirstOrDefault(Function(c) c.LogItem.ChainType = LogItemChainTypeEnum.Bin AndAlso c.LogItem.ArmDateTime < DateTime.UtcNow())
							' Which cartname ... does this item belong to... or can we be bothered?
							If nextItem IsNot Nothing Then
								' Refresh only when a later queued item is a Bin item whose arm
								' time has passed.
								RequestUpdateActiveItems(True)
							End If

						End If
					End If

				End If

			Case MyriadDatabaseCore6.ILog.ItemChangeTypeEnum.RemoveItem,
				 MyriadDatabaseCore6.ILog.ItemChangeTypeEnum.UnplaceItem

				___BRDebug.Append($"QAE:LogItemChanged stationId:{StationId}, reference:{e.ItemSequence.Reference.ToString()}, changeType:{e.ChangeType.ToString()}", DebugMode.Qae, DebugIndent.None)
				' If it is the next item in queue then update, if something removed after the next item in queue then for now the update queue timer is a good choice.
				Dim allQueuedItems As List(Of QaeBaseItem) = _ActiveItems.GetAllItems()
				' The first queued item after the main item whose arm time has passed. Removal
				' only acts directly when it is this item.
				Dim nextItem As QaeBaseItem = allQueuedItems.Skip(1).FirstOrDefault(Function(c) c.LogItem.ArmDateTime < DateTime.UtcNow())
				If nextItem IsNot Nothing AndAlso nextItem.LogItem.Reference = e.ItemSequence.Reference Then
					' Either this item was deleted (row removed) or the row was changed type.
					' in either case, we may have to push the next item back into the queue, rather than just dump it and the update uses the queue as actioned
					' Close and remove this item from active items.
					Dim indexOfNextItem = allQueuedItems.IndexOf(nextItem)
					Dim parentItemRef As Integer = 0
					If indexOfNextItem > 0 Then
						' Get the one prior as it's parent
						Try
							Dim parentItem = allQueuedItems.Item(indexOfNextItem - 1)
							If parentItem IsNot Nothing Then parentItemRef = parentItem.LogItem.Reference
						Catch ex As Exception
						End Try
					End If
					' The item is closed at all levels and dropped from the active items before
					' its state is set to NotArmed.
					nextItem.Close(MediaListPlayer.CloseItemLevelEnum.All)
					RemoveItemFromActiveItems(nextItem)
					Await UpdateQaeItemPlayingStateAsync(nextItem, LogItemPlayingStateEnum.NotArmed, True).ConfigureAwait(False)

					' Now, if the parent item is set, then just update that and all will be well.
					If parentItemRef > 0 Then
						Try
							Dim parentItem = GetQaeItem(parentItemRef)
							If (parentItem IsNot Nothing) Then
								' The parent's next slot is re-filled at the same cue level it
								' had. If neither flag is set, a full update is requested.
								If parentItem.IsNextItemPreCued Then
									parentItem.RePreCueNextItem()
								ElseIf parentItem.IsNextItemCued Then
									parentItem.ReCueNextItem()
								Else
									RequestUpdateActiveItems(True)
								End If
							End If
						Catch ex As Exception
						End Try
					End If
				ElseIf allQueuedItems.Skip(1).FirstOrDefault(Function(c) c.LogItem.ArmDateTime < DateTime.UtcNow()) IsNot Nothing Then
					' Else we wont know it's parent.... with greater than one level of nesting this could happen, so update all.
					RequestUpdateActiveItems(True)
				End If

			Case MyriadDatabaseCore6.ILog.ItemChangeTypeEnum.Added,
				 MyriadDatabaseCore6.ILog.ItemChangeTypeEnum.Updated,
				 MyriadDatabaseCore6.ILog.ItemChangeTypeEnum.AddItem,
				 MyriadDatabaseCore6.ILog.ItemChangeTypeEnum.PlaceItem,
				 MyriadDatabaseCore6.ILog.ItemChangeTypeEnum.ItemTitle,
				 MyriadDatabaseCore6.ILog.ItemChangeTypeEnum.GroupAction

				' Most of the time these will be handled by DB interface class and 
				' will be tracked how they affect the QAE, some times, but they will 
				' be handled in this class as the full LogItem Object
				___BRDebug.Append($"QAE:LogItemChanged stationId:{StationId}, reference:{e.ItemSequence.Reference.ToString()}, changeType:{e.ChangeType.ToString()}", DebugMode.Qae, DebugIndent.None)
				' And pickup any changes here, as long as any changes are not considered to immediately impact the QAE
				' then we should be indifferent to the change.
				If sender.IsBulkChangeActive Then Exit Select
				' During a bulk change these edits are ignored here.
				RequestUpdateActiveItems(True)

			Case MyriadDatabaseCore6.ILog.ItemChangeTypeEnum.SplitBreak

				' A split break change will currently be handled in the DB Layer which manipulates the affected
				'   active items. Additional scenarios could occur instigated in this layer that are handled here.
				If TypeOf (e.Value) IsNot GaldeLio.MyriadCore6.Splits.SplitBreak Then Exit Select
				Dim qsb As GaldeLio.MyriadCore6.Splits.SplitBreak = CType(e.Value, GaldeLio.MyriadCore6.Splits.SplitBreak)

				Dim qi As GaldeLio.MyriadDatabaseCore6.LogItem
				Dim qaeBase As QaeBaseItem
				qaeBase = _ActiveItems.GetAllItems.Where(Function(c) c.LogItem.SplitSequence = qsb.SplitId AndAlso c.LogItem.ChainType = LogItemChainTypeEnum.Split).FirstOrDefault
				If qaeBase IsNot Nothing Then
					qi = qaeBase.LogItem
					qi.ActualLength = qsb.EffectiveLength
					' Durations are stored as seconds, so a 90-second shortest length is stored as
					' 90.
					qi.Information(LogItemInformationEnum.SplitMinDuration) = qsb.ShortestLength.TotalSeconds
					qi.Information(LogItemInformationEnum.SplitMaxDuration) = qsb.LongestLength.TotalSeconds
					' Unlike the split group case, the whole status is replaced, and only the
					' first matching Split item is changed, including the main item.
					qi.ItemStatus = If(qsb.EffectiveLength.TotalSeconds > 0, LogItemStatusEnum.Good, LogItemStatusEnum.Bad)
				End If

			Case MyriadDatabaseCore6.ILog.ItemChangeTypeEnum.SplitChange

				' A split group change is currently handled in the DB Layer which manipulates the affected
				'   active items. Additional scenarios could occur instigated in this layer that 
				'   are handled here.

				If TypeOf (e.Value) IsNot GaldeLio.MyriadCore6.Splits.SplitGroup Then Exit Select
				Dim qgx As GaldeLio.MyriadCore6.Splits.SplitGroup = CType(e.Value, GaldeLio.MyriadCore6.Splits.SplitGroup)

				Dim qi As GaldeLio.MyriadDatabaseCore6.LogItem

				' Skip(1) leaves the main item untouched. Every later Split item in the group is
				' updated.
				For Each qaeBase As QaeBaseItem In _ActiveItems.GetAllItems.Skip(1).Where(Function(c) c.LogItem.ChainType = LogItemChainTypeEnum.Split AndAlso c.LogItem.GroupSplitSequence = qgx.GroupId)
					qi = qaeBase.LogItem
					qi.ItemTitle = qgx.GroupTitle
					qi.ActualLength = qgx.EffectiveLength
					qi.Information(LogItemInformationEnum.SplitMinDuration) = qgx.ShortestLength.TotalSeconds
					qi.Information(LogItemInformationEnum.SplitMaxDuration) = qgx.LongestLength.TotalSeconds
					' The status is changed as flags, so other bits survive. Not binds before And,
					' and And before Or, so a positive length clears Bad and sets Good. For
					' example, Bad plus another flag becomes Good plus that flag.
					qi.ItemStatus = If(qgx.EffectiveLength.TotalSeconds > 0, (qi.ItemStatus And Not LogItemStatusEnum.Bad Or LogItemStatusEnum.Good), (qi.ItemStatus And Not LogItemStatusEnum.Good Or LogItemStatusEnum.Bad))
					qi = Nothing
				Next

			Case MyriadDatabaseCore6.ILog.ItemChangeTypeEnum.EstimatedStartDateTime
				Dim qaeItem As QaeBaseItem = GetQaeItem(e.ItemSequence.Reference)
				' This guard covers both an item missing from the QAE and an item without a
				' LogItem.
				If qaeItem?.LogItem Is Nothing Then Exit Select
				qaeItem.LogItem.EstimatedStartDateTimeUtc = e.Value

			Case MyriadDatabaseCore6.ILog.ItemChangeTypeEnum.ItemStatus
				___BRDebug.Append($"QAE:LogItemChanged stationId:{StationId}, reference:{e.ItemSequence.Reference.ToString()}, changeType:{e.ChangeType.ToString()}", DebugMode.Qae, DebugIndent.None)
				' Status changes require a full update as they could affect timings, sequences and switching.
				RequestUpdateActiveItems(True)
		End Select

	End Sub

#End Region

End Class
