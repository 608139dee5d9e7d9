' Walks a clock's log lines in order and fills each one in for the scheduled hour, choosing songs
' and links from weighted category slots under the station rules in force at that point. Rules
' start from the clock's active set and are swapped when an announcer line carries its own clock
' or a clock-shift line names a rule set; in copy-only mode that swap also rebuilds the song and
' link slots. A running projected play time grows by each filled line's length and is passed to
' the per-item scheduler, so the order of lines matters. Media lines are then resolved, bound
' items are inserted beside them, and changed lines are written back to the playout log.
Imports System.ComponentModel
Imports System.Net.Http
Imports System.Text.Json
Imports GaldeLio.Common6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6.Schedule.Rules
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadMediaEngineCore6.Scheduling
Imports GaldeLio.Multimedia6


Namespace Schedule


Partial Public Class Scheduler : Implements INotifyPropertyChanged

#Region "Schedule Advanced Clock"



	''' <summary>
	''' Returns False when cancelled or when slot rebuilding meets an unexpected item type,
	''' otherwise True after every line has been visited.
	''' </summary>
	Private Async Function ChooseAdvancedClockItemsAsync( _
	  ByVal params As ChooseClockItemsParams, _
	  ByVal ct As Threading.CancellationToken _
	) As Task(Of Boolean)

		___BRDebug.EnterMethod2(DebugMode.Verbose, $"Clock: {params?.ChooseItemParams?.Clock?.ClockName}")

		Dim p = params
		Dim r As New Random
		Dim projectedPlayDateTimeUtc = p.ChooseItemParams.DestinationDateTimeUtc
		Dim itemsScheduled = 0
		' Truncates the destination to its whole hour, e.g. 14:37:20 becomes 14:00:00 on the same
		' day; notes, commands, programs, program sets and sounders are rebased onto this hour
		' below.
		Dim lastHourRel = p.ChooseItemParams.DestinationDateTimeUtc.Date +
		  TimeSpan.FromHours(p.ChooseItemParams.DestinationDateTimeUtc.Hour)
		Dim stationSettings = p.PlayoutLog.StationSettings

		' currentRules starts as the clock's own rule set and is replaced as announcer and
		' clock-shift lines are met, so later lines are scheduled under the most recent set.
		Dim activeRules = Await GetActiveStationRulesAsync(p.ChooseItemParams?.Clock)

		Dim currentRules = activeRules

		Dim lastTimeOfDay As TimeSpan?

		' ToList takes a snapshot, so bound items later inserted into p.LogItems are not
		' themselves visited by this walk.
		Dim log = p.LogItems.ToList
		' itemsScheduled is the walk index, not a count of filled lines; it grows by one for every
		' line, including rejected or skipped ones.
		While itemsScheduled < log.Count
			If ct.IsCancellationRequested Then
				___BRDebug.ExitMethod2(DebugMode.Verbose, $"Cancelled during schedule walk")
				Return False
			End If
			If p.ChooseItemParams.ChooseItemsProgress IsNot Nothing Then
				' Progress is scaled to 95 at most, e.g. 10 of 40 lines gives 23.75; Math.Max
				' keeps the divisor at least 1.
				p.ChooseItemParams.ChooseItemsProgress.Progress = 95 * (itemsScheduled / Math.Max(1, log.Count))
			End If

			'Useful for checking times in the index:
			Dim clockItem = log(itemsScheduled)

			With clockItem

				Select Case .ItemType

					Case MyriadItemTypes.Announcer
						' Only announcer lines that carry clock info can switch rules, and a
						' lookup that returns Nothing keeps the current set.
						If TypeOf clockItem Is LogItemWithClockInfo Then
							With DirectCast(clockItem, LogItemWithClockInfo)

								Dim rules = Await GetActiveStationRulesAsync(.OriginalClock)

								If rules IsNot Nothing Then
									currentRules = rules
								End If

							End With
						End If

					Case MyriadItemTypes.ClockShift
						'If we get a clock shift we need to swap to it's corresponding ruleset

						If clockItem.ItemStatus = LogItemStatusEnum.Empty Then
							clockItem.ItemStatus = Nothing
							clockItem.SaveNeeded = True
						End If

						' Information(1) holds the rule set id; zero or below leaves the rules and
						' slots unchanged.
						If .Information(1) > 0 Then
							Dim rules = Await GetOrReadStationRulesAsync(CInt(.Information(1)))
							If rules IsNot Nothing Then
								currentRules = rules

								clockItem.ItemTitle = currentRules.RulesName
								clockItem.ItemStatus = LogItemStatusEnum.Good
								clockItem.SaveNeeded = True

								'Need to determine whether we can use the next songs/links clockItems and the number of slots subject to rules.
								'Look through requirements and if they are less than what we have now, then trim it.

								If p.ScheduleCopyOnly Then
									For Each item_type In {MyriadItemTypes.Song, MyriadItemTypes.Link}
										' Keeps only category criteria with a positive weighting,
										' then drops categories that have no candidate items, so
										' the rebuilt slots never point at a category that cannot
										' be filled.
										Dim justContained = currentRules.Settings.GetAttributeTypeCriteria(item_type, AttributeTypeInfo.AttributesTypeEnum.Category).Where(Function(w) w.Value.Weighting > 0).ToDictionary(Function(pair) pair.Key, Function(pair) pair.Value)
										For Each itemId In justContained.Keys.ToList
											Select Case item_type
												Case MyriadItemTypes.Link
													If Not p.AllLinkItemsPerCategory.ContainsKey(itemId) Then
														justContained.Remove(itemId)
													End If
												Case MyriadItemTypes.Song
													If Not p.AllSongItemsPerCategory.ContainsKey(itemId) Then
														justContained.Remove(itemId)
													End If
											End Select
										Next
										' The new weighted slots replace the old ones wholesale
										' for that item type.
										Dim weightedCats = BuildWeightedSlots(item_type, justContained)
										If item_type = MyriadItemTypes.Link Then
											p.LinkSlots.Clear()
											p.LinkSlots.AddRange(weightedCats)
										ElseIf item_type = MyriadItemTypes.Song Then
											p.SongSlots.Clear()
											p.SongSlots.AddRange(weightedCats)
										Else
											Debug.Assert(False)
											Return False
										End If
									Next
								End If

							End If

						End If

					Case MyriadItemTypes.Link
						If .MediaId <= 0 Then
							' Information(2) is the rotation id: -2 means choose randomly, -101
							' marks a sweeper, and any other negative value takes a category from
							' the link slots when any remain.
							Dim value As Single = .Information(2) ' The rotation id

							Dim choosingRandomly = value = -2
							Dim isSweeper = value = -101

							If Not choosingRandomly AndAlso Not isSweeper AndAlso value < 0 AndAlso p.LinkSlots.Count > 0 Then
								value = ChooseCategory(MyriadItemTypes.Link, p.LinkSlots, currentRules, r)
							End If

							' Copy-only mode accepts random and sweeper lines as they are;
							' otherwise the category must be non-negative and have candidate
							' items.
							If ((choosingRandomly OrElse isSweeper) AndAlso p.ScheduleCopyOnly) OrElse
							  (value >= 0 AndAlso p.AllLinkItemsPerCategory.ContainsKey(CInt(value))) Then

								'We get all the voicelinks that match the slot it was assigned to
								'Then we randomly pick one that matches the rank, depending which part of the slot it was selected from.

								Dim item As LogItem = Nothing

								' Copy-only mode picks no media: the line is marked Bad, given its
								' projected start and the category's average length, falling back
								' to 10 seconds when none is known.
								If p.ScheduleCopyOnly Then
									item = clockItem
									item.ItemType = .ItemType
									item.ItemStatus = LogItemStatusEnum.Bad
									'Advance the current time
									item.EstimatedStartDateTimeUtc = projectedPlayDateTimeUtc
									Dim attrWeighting = p.ChooseItemParams.Clock.Settings.GetCategoryWeighting(MediaItemTypes.VoiceLink, CInt(value))
									Dim length As TimeSpan = Nothing : If attrWeighting IsNot Nothing Then length = attrWeighting.AverageLength
									If length <= TimeSpan.Zero Then length = TimeSpan.FromSeconds(10)
									item.ActualLength = length
									item.SetFirstScheduledAttribute(p.ChooseItemParams.AttributesStationId, AttributeTypeInfo.AttributesTypeEnum.Category, CInt(value))
									StorePreviousItem(clockItem)
								Else
									Dim result = Await ScheduleLogItemAsync(p.ChooseItemParams, p.PlayoutLog, p.LogItems, p.SchedulePlusMode,
									  projectedPlayDateTimeUtc, MyriadItemTypes.Link, CInt(value),
									  p.AllLinkItemsPerCategory(CInt(value)), currentRules, clockItem)

									item = result.LogItem

									If item IsNot Nothing Then

										' A Bad result is saved only when it carries rejection
										' details; any other result is always saved.
										If (item.ItemStatus And LogItemStatusEnum.Bad) Then
											If (item.RejectedItems IsNot Nothing AndAlso item.RejectedItems.Count > 0) Then
												item.SaveNeeded = True
											End If
										Else
											item.SaveNeeded = True
										End If
									End If
								End If

								If item IsNot Nothing Then
									' The projected time advances by the clock line's effective
									' length, so every later line is scheduled against a later
									' start.
									projectedPlayDateTimeUtc += .EffectiveMainLength
								End If
							Else
								' No usable category: the line keeps a rejection under the link
								' category rule and stays unfilled.
								clockItem.AddRejectedItem(New RejectedItem(
									Me._StationId, .ItemType, 0,
									RuleBase.RuleNumberEnum.LinkCategoryMinMaxSep, 0)
								)
								StorePreviousItem(clockItem)
							End If
						Else
							StorePreviousItem(clockItem)
						End If

					Case MyriadItemTypes.Song

						If IsInRange(clockItem.MediaId, -1, 0) Then 'DynamicSlot and PrevDynamicSlot

							Dim value As Integer = clockItem.Information(2) ' The rotation id

							Dim choosingRandomly = value = -2
							Dim swapAroundItemType = value = -101 ' if it's -101, then swap all the links with songs, songs with links.

							' Unlike links, only -1 triggers a slot choice here, and a chosen
							' value of -101 is treated the same as a swap line.
							If Not choosingRandomly AndAlso value = -1 AndAlso p.SongSlots.Count > 0 Then
								value = ChooseCategory(MyriadItemTypes.Song, p.SongSlots, currentRules, r)
								swapAroundItemType = value = -101 ' We'll look at this one to know that we want to return a random song instead...to put a stopper in it for empty clockslots
							End If

							If ((choosingRandomly OrElse swapAroundItemType) AndAlso p.ScheduleCopyOnly) OrElse
							  (value >= 0 AndAlso p.AllSongItemsPerCategory.ContainsKey(value)) Then

								Dim item As LogItem = Nothing

								If p.ScheduleCopyOnly Then
									item = clockItem
									item.ItemType = .ItemType
									item.ItemStatus = LogItemStatusEnum.Bad
									'Advance the current time
									item.EstimatedStartDateTimeUtc = projectedPlayDateTimeUtc
									Dim attrWeighting = p.ChooseItemParams.Clock.Settings.GetCategoryWeighting(MediaItemTypes.Song, value)
									Dim length As TimeSpan = Nothing : If attrWeighting IsNot Nothing Then length = attrWeighting.AverageLength
									' Song lines in copy-only mode fall back to 3.5 minutes when
									' the category has no average length.
									If length <= TimeSpan.Zero Then length = TimeSpan.FromMinutes(3.5)
									item.ActualLength = length
									item.SetFirstScheduledAttribute(p.ChooseItemParams.AttributesStationId, AttributeTypeInfo.AttributesTypeEnum.Category, value)
									StorePreviousItem(clockItem)
								Else
									Dim result = Await ScheduleLogItemAsync(p.ChooseItemParams, p.PlayoutLog, p.LogItems, p.SchedulePlusMode,
									  projectedPlayDateTimeUtc, MyriadItemTypes.Song, value,
									  p.AllSongItemsPerCategory(value), currentRules, clockItem)

									item = result.LogItem

									If item IsNot Nothing Then

										If (item.ItemStatus And LogItemStatusEnum.Bad) Then
											If (item.RejectedItems IsNot Nothing AndAlso item.RejectedItems.Count > 0) Then
												item.SaveNeeded = True
											End If
										Else
											item.SaveNeeded = True
										End If
									End If
								End If

								If item IsNot Nothing Then
									projectedPlayDateTimeUtc += .EffectiveMainLength

									'Shorten project total length to number of songs that actually played - in seconds
									Dim songLengthSecs = CInt(Max(Math.Floor(.EffectiveMainLength.TotalSeconds), 1))

									' Removes one copy of the chosen category from the song slots
									' per second of song length, always leaving at least one; e.g.
									' 5 copies and a 3 s song leave 2, while a 200 s song leaves
									' 1.
									Dim currentSongs = p.SongSlots.Where(Function(s) s = value).Count

									For t = 1 To songLengthSecs
										If currentSongs > 1 AndAlso p.SongSlots.Remove(value) Then
											currentSongs -= 1
										Else
											Exit For
										End If
									Next

								End If
							Else
								clockItem.AddRejectedItem(New RejectedItem(
									Me._StationId, clockItem.ItemType, 0,
									RuleBase.RuleNumberEnum.SongCategoryMinMaxSep, 0)
								)
								StorePreviousItem(clockItem)
							End If

						Else

							' A MediaId below -1 encodes a negated packet reference, e.g. -7
							' refers to packet 7; packets are used only when Schedule Plus is
							' enabled.
							If clockItem.MediaId < -1 Then

								' Link to schedule packet

								If Me.IsSchedulePlusEnabled Then

									' Any exception while reading a packet leaves the line as it
									' was and the walk continues.
									Try
										Dim packetId = -clockItem.MediaId

										For Each packetType In MediaPackets.Keys
											If HasItems(MediaPackets(packetType)) Then
												Dim packet = MediaPackets(packetType).FirstOrDefault(Function(p2) p2.PacketReference = packetId)
												If packet IsNot Nothing Then
													Dim nextIndex = packet.GetNextPacketItemIndex

													' The next index must fall within the packet's
													' items; it is marked played even when its media
													' item cannot be read.
													If IsInRange(nextIndex, 0, packet.Items.Count - 1) Then

														Dim itemInfo = packet.Items(nextIndex)

														Dim item As MediaItem = Me.GetOrReadMediaItemFromCache(itemInfo.MediaId, p.ChooseItemParams.AttributesStationId, p.ChooseItemParams.SilentMode)

														If item IsNot Nothing Then
															p.PlayoutLog.FillExistingLogItemFromMediaItem(clockItem, item, If(item.IsSweeper, MyriadLog.FillLogItemChainTypeEnum.FromSweeper, MyriadLog.FillLogItemChainTypeEnum.Normal))
															StorePreviousItem(clockItem)
														End If

														'This might be able to move up to be before the media item read, so when we change, it's instant...but not sure as it might change the length of the current media item...
														packet.MarkPacketItemPlayed(nextIndex)
													End If
													' Only the first packet with a matching reference,
													' across all packet types, is used.
													Exit For
												End If
											End If
										Next
									Catch ex As Exception
									End Try
								End If
							Else
								StorePreviousItem(clockItem)
							End If
						End If

					Case MyriadItemTypes.Note, MyriadItemTypes.Command
						' A zero time of day marks an untimed note or command: the first keeps
						' zero and each later one goes a minute after the previous, e.g. 00:20, 0,
						' 0 in the 14:00 hour become 14:20, 14:21, 14:22.
						Dim timeOfDay = .ReferenceDateTimeUtc.TimeOfDay
						If timeOfDay = TimeSpan.Zero Then
							If Not lastTimeOfDay.HasValue Then
								lastTimeOfDay = TimeSpan.Zero
							Else
								lastTimeOfDay += TimeSpan.FromMinutes(1)
								timeOfDay = lastTimeOfDay.Value
							End If
						Else
							lastTimeOfDay = timeOfDay
						End If
						.ReferenceDateTimeUtc = lastHourRel + timeOfDay

					Case MyriadItemTypes.VoiceNews
						' Voice news status follows whether the auto-hook line could be populated,
						' and a negative id is reset to 0.
						If p.PlayoutLog.PopulateAutoHookLogItem(clockItem, False) Then
							.ItemStatus = LogItemStatusEnum.Good
							If .MediaId < 0 Then
								.MediaId = 0
							End If
						Else
							.ItemStatus = LogItemStatusEnum.Bad
						End If

					Case MyriadItemTypes.VoiceFillIn
						' AI voice links count as filled and placeholders as unfilled; any other
						' fill-in keeps its status.
						If clockItem.IsAiVoiceLink Then
							clockItem.ItemStatus = LogItemStatusEnum.Good
						ElseIf clockItem.IsVoiceLinkPlaceholder Then
							clockItem.ItemStatus = LogItemStatusEnum.Bad
						End If

					Case MyriadItemTypes.Program, MyriadItemTypes.ProgramSet, MyriadItemTypes.Sounder
						.ReferenceDateTimeUtc = lastHourRel + .ReferenceDateTimeUtc.TimeOfDay
						.ItemStatus = LogItemStatusEnum.Good

					Case Else
						' Any other line type has its title refreshed from storage and counts as
						' filled.
						_ScheduleStorage.UpdateClockLineTitle(p.ChooseItemParams.StationId, clockItem)
						.ItemStatus = LogItemStatusEnum.Good
				End Select

				' Negative ids are slot or packet markers, so they are cleared to 0 once type
				' handling is done.
				If .MediaId < 0 Then .MediaId = 0

				' For media item types, status is decided by whether a media id is set, except
				' voice news and fill-ins, which keep the status set above.
				If MediaEngCoreShared.IsMyriadTypeMediaItem(.ItemType, False) Then
					If .ItemType <> MyriadItemTypes.VoiceNews AndAlso
					 .ItemType <> MyriadItemTypes.VoiceFillIn Then

						.ItemStatus = If(.MediaId > 0, LogItemStatusEnum.Good, LogItemStatusEnum.Bad)
					End If

					If .MediaId > 0 Then
						If .MediaItem Is Nothing Then
							' Media is read only when not already attached; if it is still missing
							' after the fill, the line is marked Bad.
							.MediaItem = (Await _ScheduleStorage.MyriadDatabase.Media.ReadItemAsync(
							  .MediaId, p.PlayoutLog.StationId, p.PlayoutLog.AttributesStationId, MediaItemAdditionalInfoEnum.BasicItemFullInfo + MediaItemAdditionalInfoEnum.ReadExtendedCodes, 0))?.Result
						End If
						MyriadLog.FillLogItemFromMediaItem(clockItem, .MediaItem, CType(.ItemType, MediaItemTypes),
						  If(.MediaItem?.IsSweeper, MyriadLog.FillLogItemChainTypeEnum.FromSweeper,
						  MyriadLog.FillLogItemChainTypeEnum.Normal),
						  _ScheduleStorage.MyriadDatabase, p.ChooseItemParams.StationId, p.ChooseItemParams.AttributesStationId)
						If .MediaItem Is Nothing Then
							.ItemStatus = LogItemStatusEnum.Bad
						End If

						' A bound item is added only for lines that are both pending save and
						' Good.
						If clockItem.SaveNeeded AndAlso (clockItem.ItemStatus And LogItemStatusEnum.Good) = LogItemStatusEnum.Good Then

							Debug.Assert(clockItem.MediaItem IsNot Nothing) ' Link + Category = -1 
							If clockItem.MediaItem?.HasBoundItem Then

								Dim boundItem = p.PlayoutLog.GetNewLogItemFromMediaId(clockItem.MediaItem.BoundItemMediaId)
								If boundItem IsNot Nothing Then
									boundItem.SaveNeeded = True
									' The bound item goes directly before or after the line in
									' p.LogItems as its position requires, and its length pushes
									' the projected time on.
									Dim posIndex = p.LogItems.IndexOf(clockItem)
									If clockItem.MediaItem.BoundItemPosition = MediaItem.BoundItemPositionEnum.Before Then
										p.LogItems.Insert(posIndex, boundItem)
									Else
										p.LogItems.Insert(posIndex + 1, boundItem)
									End If
									projectedPlayDateTimeUtc += boundItem.EffectiveMainLength
								End If
							End If
						End If
					End If

					' SaveNeeded is cleared only when the write succeeds, and only media item
					' lines are written here.
					If .SaveNeeded AndAlso p.PlayoutLog.WriteItem(clockItem, False, True) Then
						.SaveNeeded = False
					End If
				End If
			End With

			itemsScheduled += 1
		End While

		p = Nothing

		' Packet items marked played during the walk are written out once after all lines are
		' done.
		If Me.IsSchedulePlusEnabled Then
			Await WriteAnyPacketChangesAsync()
		End If


		___BRDebug.ExitMethod2(DebugMode.Verbose, "")

		Return True

	End Function

#End Region


End Class

End Namespace
