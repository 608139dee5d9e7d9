Imports System.ComponentModel
Imports System.Threading
Imports GaldeLio.Common6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadCore6.Splits
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.UI.SegueEditor
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.Multimedia6

Imports GongSolutions.Wpf.DragDrop
Imports System.IO
Imports GaldeLio.Directory6
Imports System.Windows.Threading
Imports GaldeLio.Common6.UI
Imports GaldeLio.HardCoreClient6
Imports System.Windows
Imports GaldeLio.SmoothStream6
Imports System.Windows.Interop

Partial Public Class SegueEditor
	Implements IDropTarget, INotifyPropertyChanged, IDisposable

#Region "Shared declarations"

#End Region

#Region "Public Declarations"

#End Region

#Region "Private Declarations"

#End Region

#Region "Private Class Variables"

#End Region

#Region "Constructors"

#End Region

#Region "Finalizers"

#End Region

#Region "Public Functions"

	''' <summary>
	''' Returns False without touching the view when no database is available, media is being
	''' checked, an update, recording or save is in progress, edits are pending, no item is given or
	''' the segue is unchanged. Returns True once the segue has been rebuilt.
	''' </summary>
	Public Async Function DisplaySegueAsync(logItem As LogItem, relatedItemsList As IEnumerable(Of LogItem), readPeakFiles As Boolean, forceDisplay As Boolean) As Task(Of Boolean)
		Const zaDebug As Boolean = True

		If zaDebug Then ___BRDebug.EnterMethod2(DebugMode.Debug, "")

		' An existing LogItems is used as is; any other sequence is copied into a new LogItems.
		Dim logItemList = If(TypeOf relatedItemsList Is LogItems, DirectCast(relatedItemsList, LogItems), New LogItems(relatedItemsList?.ToList))
		If _MyriadDatabase?.Media Is Nothing Then
			If zaDebug Then ___BRDebug.ExitMethod2(DebugMode.Debug, "No database object")
			Return False
		End If

		If CheckingMediaPresent Then
			If zaDebug Then ___BRDebug.ExitMethod2(DebugMode.Debug, "Checking Media Present")
			Return False
		End If

		If IsUpdating Then
			If zaDebug Then ___BRDebug.ExitMethod2(DebugMode.Debug, "is updating")
			Return False
		End If

		If Me.Status = StatusEnum.Recording Then
			If zaDebug Then ___BRDebug.ExitMethod2(DebugMode.Debug, "currently recording")
			Return False
		End If

		If IsEdited Then
			If zaDebug Then ___BRDebug.ExitMethod2(DebugMode.Debug, "is edited")
			Return False
		End If

		If _SavingNewRecordingInProgress Then
			If zaDebug Then ___BRDebug.ExitMethod2(DebugMode.Debug, "is still saving new recording")
			Return False
		End If

		If _SaveSegueInProgress Then
			If zaDebug Then ___BRDebug.ExitMethod2(DebugMode.Debug, "is still saving")
			Return False
		End If

		If logItem Is Nothing Then
			If zaDebug Then ___BRDebug.ExitMethod2(DebugMode.Debug, "no logItem passed in")
			Return False
		End If

		Dim message As String = "SegueItem: " & logItem.ToString
		___BRDebug.Append(message, DebugMode.Debug)

		' Stored even when the call later returns early because the segue is unchanged.
		_ReadPeakFilesLastTime = readPeakFiles

		Dim logItemSegue As New LogItems

		' Cap on the total number of items collected, including the one found before the current
		' item. With one earlier item, 2 gives earlier + current and 3 adds one following item.
		Dim segueItemsToFollowingCount As Int16 = 2

		If logItemList IsNot Nothing Then

			Dim currentLogItemIndex = logItemList.IndexOfLogReference(logItem.Reference)

			If currentLogItemIndex >= 0 Then
				Dim nextItem = logItemList?.Skip(currentLogItemIndex).Take(1).FirstOrDefault
				If nextItem IsNot Nothing Then
					' The item at currentLogItemIndex raises the cap to 3 when it is a voice link
					' placeholder, or when it is playable and either continuous or a playable type
					' other than an advert.
					If nextItem.IsVoiceLinkPlaceholder OrElse
					   (nextItem.ItemStatus = LogItemStatusEnum.Playable AndAlso
						(nextItem.ChainType = LogItemChainTypeEnum.Continuous OrElse
						 (MediaEngCoreShared.IsMyriadTypePlayable(nextItem.EffectiveItemType, True) AndAlso Not nextItem.EffectiveItemType = MyriadItemTypes.Advertisement))) Then segueItemsToFollowingCount = 3
				End If

				' Walks backwards and keeps at most one item, the first that qualifies.
				' Categories, adverts and NotSet are passed over, and scheduled songs, links and
				' other types are skipped. External devices and signals are always taken.
				Dim segueItemsBeforeCurrent As New List(Of LogItem)

				'get all the items before the current item that occur at the end of the segue
				'usually has to be a category, start link, musiclink or promo at end of previous segue
				For segueItemsBeforeCurrentIndex = currentLogItemIndex - 1 To 0 Step -1
					Dim segueItemList = logItemList(segueItemsBeforeCurrentIndex)
					'ignore scheduled voicetrack placeholrders and voicelink placeholders
					Select Case segueItemList.EffectiveItemType
						Case MyriadItemTypes.NotSet
							'skip
						Case MyriadItemTypes.Category
							'skip
						Case MyriadItemTypes.Advertisement
							'skip
						Case MyriadItemTypes.Song
							If segueItemList.MediaId > 0 And segueItemList.ItemStatus <> LogItemStatusEnum.Scheduled Then
								segueItemsBeforeCurrent.Add(segueItemList)
								Exit For
							End If
						Case MyriadItemTypes.StartLink
							If Not segueItemList.IsVoiceLinkPlaceholder AndAlso segueItemList.ItemStatus <> LogItemStatusEnum.Scheduled Then
								segueItemsBeforeCurrent.Add(segueItemList)
								Exit For
							End If
						Case MyriadItemTypes.ExternalDevice, MyriadItemTypes.ExternalSignal
							segueItemsBeforeCurrent.Add(segueItemList)
							Exit For
						Case Else
							If segueItemList.ItemStatus <> LogItemStatusEnum.Scheduled Then
								segueItemsBeforeCurrent.Add(segueItemList)
								Exit For
							End If
					End Select
				Next

				' Starts at the current index, so the current item itself counts towards the cap.
				' Unlike the backward walk, adverts are not skipped here and fall to Case Else.
				For segueItemsAfterCurrentIndex = currentLogItemIndex To logItemList.Count - 1
					Dim segueItemList = logItemList(segueItemsAfterCurrentIndex)
					Select Case segueItemList.EffectiveItemType
						Case MyriadItemTypes.NotSet
							'skip
						Case MyriadItemTypes.Category
							'skip
						Case MyriadItemTypes.ExternalSignal
							'skip
						Case MyriadItemTypes.Song
							If segueItemList.MediaId > 0 And segueItemList.ItemStatus <> LogItemStatusEnum.Scheduled Then
								segueItemsBeforeCurrent.Add(segueItemList)
							End If
						Case MyriadItemTypes.StartLink
							If Not segueItemList.IsVoiceLinkPlaceholder AndAlso segueItemList.ItemStatus <> LogItemStatusEnum.Scheduled Then
								segueItemsBeforeCurrent.Add(segueItemList)
							End If
						' ExternalSignal is already caught by the earlier Case, so only
						' ExternalDevice reaches this branch.
						Case MyriadItemTypes.ExternalDevice, MyriadItemTypes.ExternalSignal
							'skip
						Case Else
							If segueItemList.ItemStatus <> LogItemStatusEnum.Scheduled Then
								segueItemsBeforeCurrent.Add(segueItemList)
							End If
					End Select

					' The count includes the item added by the backward walk, so fewer following
					' items are taken when one was found.
					If segueItemsBeforeCurrent.Count >= segueItemsToFollowingCount Then
						'we have all the items
						Exit For
					End If
				Next

				logItemSegue.AddRange((From segueListItem As LogItem In segueItemsBeforeCurrent Select segueListItem).ToList)

				For Each segueItem In logItemSegue
					'remove trim from anything coming before us
					segueItem.AutoTrimMode = segueItem.AutoTrimMode And (Not LogItem.AutoTrimModeEnum.Trim)
					segueItem.AutoTrimPlayRate = 1

					Select Case segueItem.ItemType
						Case MyriadItemTypes.VoiceTrack
							' HasNotes with an empty Notes list means the notes were never loaded.
							' If the re-read returns Nothing, the notes stay empty.
							If segueItem.HasNotes AndAlso segueItem.Notes.Count = 0 Then
								'need to load in the vt notes
								Dim vtLogItem = _Log.ReadItem(segueItem.Reference, LogItemAdditionalInfoEnum.Notes)
								If vtLogItem IsNot Nothing Then
									segueItem.Notes = vtLogItem.Notes
								End If
							End If
					End Select
				Next

			End If
		End If

		' Unless forced, the view is left alone when every position has the same ItemSequence and
		' LastModifiedDateTime, and False is returned.
		If forceDisplay = False And
		   SegueItems.Count > 0 Then
			'same segue?
			Dim isValid = True
			With SegueItems
				If .Count <> logItemSegue.Count Then
					isValid = False
				Else
					For I As Int32 = 0 To .Count - 1
						With .Item(I).LogItem
							If Not .ItemSequence.Equals(logItemSegue.Item(I).ItemSequence) Then
								isValid = False
								Exit For
							End If
							If .LastModifiedDateTime <> logItemSegue.Item(I).LastModifiedDateTime Then
								isValid = False
								Exit For
							End If
						End With
					Next
				End If
			End With
			If isValid Then
				If zaDebug Then ___BRDebug.ExitMethod2(DebugMode.Debug, "same as current segue")
				Return False
			End If
		End If

		' Set before the first Await so that a second call made while this one is suspended stops
		' at the IsUpdating guard.
		IsUpdating = True

		' Peak files of the current items are captured before ClearState so they can be reused by
		' new items with the same hash code.
		Dim peakFileList = (From logItemViewModelItem In SegueItems Select PeakFile = logItemViewModelItem.PeakFile, PeakFileHashCode = logItemViewModelItem.GetHashCode).ToList

		' Playback is stopped, with a prompt to save, before the state is cleared.
		Select Case Me.Status
			Case StatusEnum.Recording
				Await Me.StopRecordingAsync
			Case StatusEnum.Playing
				Await Me.StopPlaybackPromptSaveAsync
		End Select
		ClearState()

		Await Application.Current.Dispatcher.InvokeAsync(AddressOf ResetSegueView)

		' Flags go back to their defaults here and are set again by the loop below.
		IsEdited = False
		IsVoiceTrackItem = False
		IsSplitVoiceTrack = False
		IsTimingEditable = True
		HasAtLeastOneSplitVt = False

		Dim maybeNeedToLoadPeakFileItem = False
		Dim needToScanPeakFiles As Boolean = False

		Dim newSegueItemList As List(Of SegueEditorItem) = New List(Of SegueEditorItem)

		' Split groups are read at most once per call, and only when a song link without media is
		' met.
		Dim splitGroups As List(Of SplitGroup) = Nothing

		'create segue items for all of our results
		For logItemIndex As Int32 = 0 To logItemSegue.Count - 1
			Dim logItem2 = logItemSegue.Item(logItemIndex)

			Dim logItemView = PlayoutCoreShared.GetNewViewItem(_MyriadDatabase, _Log?.MyriadItemTypeDetailsDictionary, logItem2, _AttributesStationId)

			Dim segueItem As SegueEditorItem = New SegueEditorItem(logItemView)

			segueItem.IndexInSegue = logItemIndex

			If TypeOf _MyriadDatabase Is MyriadDatabase Then
				If segueItem.LogItem.ItemType = MyriadItemTypes.SongLink AndAlso segueItem.LogItem.MediaItem Is Nothing Then
					'need to fetch the media item
					If splitGroups Is Nothing Then splitGroups = Await _MyriadDatabase.ReadSplitGroupsAsync(_StationId, False)
					Dim mySplitGroup = (From splitGroup In splitGroups Where splitGroup.MediaId = segueItem.LogItem.MediaId).FirstOrDefault
					If mySplitGroup IsNot Nothing AndAlso mySplitGroup.MediaId > 0 Then
						Dim song = (Await _MyriadDatabase.MediaBasic.ReadItemAsync(mySplitGroup.MediaId))?.Result
						If song IsNot Nothing Then
							segueItem.LogItem.MediaItem = song
							segueItem.DisplayLength = ModGeneral.Max(song.TotalLength, TimeSpan.MinValue)
						End If
					End If
				End If
			End If

			If segueItem.LogItem.ItemType = MyriadItemTypes.VoiceTrack Then IsVoiceTrackItem = True

			If segueItem.LogItem.IsVoiceLinkPlaceholder Then

				If segueItem.LogItem.ItemStatus = LogItemStatusEnum.Scheduled Then
					' With no placeholder params, the Nothing result is treated as False.
					If segueItem.VoiceTrackPlaceholderParams?.HasDuration OrElse False Then segueItem.DisplayLength = segueItem.VoiceTrackPlaceholderParams.Duration
				End If

				If segueItem.VoiceTrackPlaceholderParams IsNot Nothing AndAlso segueItem.VoiceTrackPlaceholderParams.MultiStationMode = VtPlaceholderMultiStationModeEnum.Enabled Then
					' The station list is read only while MultiStationVtStations is Nothing.
					' Otherwise only the per-station voice track details are cleared.
					If MultiStationVtStations Is Nothing Then
						Dim externalReference = _Log.StationSettings.Split.ExternalReference
						Dim multiStationStationList = Await _MyriadDatabase.ReadMultiStationVtEnabledSplitStationsAsync(externalReference)
						' After a failure message, MultiStationVtStations stays Nothing, so the
						' read is tried again on the next call.
						If multiStationStationList?.FailOrExceptionMessage > "" Then
							MessageBox.Show(multiStationStationList.FailOrExceptionMessage, ___BRGeneral.GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Warning)
						Else
							Dim stationList As List(Of StationInfo) = multiStationStationList?.Result

							Dim needUpdate As Boolean = False

							'compare because don't know whether anything has changed
							If HasItems(MultiStationVtStations) Then
								Dim currentStations As List(Of Int32) = (From station In MultiStationVtStations Select station.StationInfo.Model.StationId).ToList
								Dim possibleStations As List(Of Int32) = (From station In stationList Select station.StationId).ToList
								Dim interect As List(Of Int32) = currentStations.Intersect(possibleStations).ToList
								' The lists are equal only when the intersection is as long as
								' both. For example, {1,2} against {1,2,3} gives 2 ≠ 3, so an
								' update is needed.
								If interect.Count <> currentStations.Count OrElse interect.Count <> possibleStations.Count Then
									needUpdate = True
								End If
							Else
								needUpdate = True
							End If

							If needUpdate Then
								Dim multiStationStationList2 As New List(Of MultiStationVtStationItem)
								For Each station In stationList
									Dim newStationInfoView = New StationInfoViewModel(station)
									newStationInfoView.StationLogoFilename = _MyriadDatabase.GetStationLogoFilename(station.StationId)
									If newStationInfoView IsNot Nothing Then
										If Not newStationInfoView.HasStationLogo Then newStationInfoView.StationLogoFilename = Nothing
										Dim newStation = New MultiStationVtStationItem With {.StationInfo = newStationInfoView}
										multiStationStationList2.Add(newStation)
									End If
								Next
								MultiStationVtStations = multiStationStationList2
								' After a rebuild the first station is selected.
								SelectedMultiStationVtStation = multiStationStationList2?.FirstOrDefault
							End If
						End If
					Else
						'reset our info
						For Each station In MultiStationVtStations
							station.VtSharedWithStations = Nothing
							station.VtSharedReference = Nothing
							station.VoiceTrackMediaId = Nothing
							station.HasVoiceTrackWithLength = False
						Next
					End If

					segueItem.PerStationMediaListItem = Nothing

					If segueItem.LogItem.MediaId > 0 Then
						segueItem.PerStationMediaListItem = _MyriadDatabase.Media.ReadEntireItem(segueItem.LogItem.MediaId, True)
						' Fallback item with zero length, typed as a voice track and titled from
						' the placeholder params.
						If segueItem.PerStationMediaListItem Is Nothing Then segueItem.PerStationMediaListItem = New MediaItem(segueItem.LogItem.MediaId, segueItem.VoiceTrackPlaceholderParams.ItemTitle, TimeSpan.Zero) With {.ContentType = MediaContentTypesEnum.VoiceTrack}

						Dim VtSharedStationList As New List(Of Int32)
						For Each station In MultiStationVtStations
							Dim mediaItem = segueItem.GetPerStationMediaItem(station.StationInfo.Model.StationId)
							If mediaItem IsNot Nothing Then
								station.VoiceTrackMediaId = mediaItem.MediaId
								station.HasVoiceTrackWithLength = mediaItem.HasLength
								If mediaItem.HasLength Then
									VtSharedStationList.Add(station.StationInfo.Model.StationId)
								End If
							End If
						Next

						Dim vtSharedReferenceCount As Int32 = 1
						For Each station In MultiStationVtStations
							station.VtSharedWithStations = Nothing
							station.VtSharedReference = Nothing
							Dim vtMediaId = station.VoiceTrackMediaId
							If vtMediaId IsNot Nothing AndAlso vtMediaId > 0 Then

								Dim sharedList As List(Of StationInfoViewModel) = Nothing
								For Each compareStation In MultiStationVtStations
									If station IsNot compareStation Then
										Dim compareMediaId = compareStation.VoiceTrackMediaId
										' A station whose VoiceTrackMediaId is Nothing never
										' matches, because comparing with Nothing gives Nothing,
										' which If treats as False.
										Dim matches = compareMediaId = vtMediaId

										If matches Then
											If sharedList Is Nothing Then sharedList = New List(Of StationInfoViewModel)
											sharedList.Add(compareStation.StationInfo)
											If String.IsNullOrWhiteSpace(compareStation.VtSharedReference) Then
												'need to assign new one
												Dim vtSharedReference As String
												' References 1 to 26 map to "A" to "Z", because
												' Chr(65) is "A".
												If vtSharedReferenceCount <= 26 Then
													vtSharedReference = Chr(64 + vtSharedReferenceCount)
												Else
													' Past 26 the reference becomes two letters: 27
													' gives (26 \ 26 = 1, 26 Mod 26 + 1 = 1) "AA", 28
													' gives "AB", 52 gives "AZ" and 53 gives "BA".
													Dim firstLetterCount As Int32 = (vtSharedReferenceCount - 1) \ 26
													'% 26 = the number of times to add 1 to account for the second letter
													Dim secondLetterCount As Int32 = ((vtSharedReferenceCount - 1) Mod 26) + 1
													vtSharedReference = Chr(64 + firstLetterCount) & Chr(64 + secondLetterCount)
												End If
												compareStation.VtSharedReference = vtSharedReference
												vtSharedReferenceCount += 1
											End If
											station.VtSharedReference = compareStation.VtSharedReference
										End If

									End If
								Next

								If sharedList IsNot Nothing Then
									station.VtSharedWithStations = sharedList
								End If

							End If
						Next

						'and update the selected station
						If SelectedMultiStationVtStation IsNot Nothing Then
							Dim selectedStationId = SelectedMultiStationVtStation.StationInfo.Model.StationId
							Dim mediaItem = segueItem.GetPerStationMediaItem(selectedStationId)
							If mediaItem IsNot Nothing Then
								segueItem.LogItem.MediaItem = mediaItem
								SelectedMultiStationVtStation.VoiceTrackMediaId = mediaItem.MediaId
								SelectedMultiStationVtStation.HasVoiceTrackWithLength = mediaItem.HasLength
							End If

							' No station has a recorded length, so timing stays editable. One
							' recorded station allows editing only if it is the selected one. Two
							' or more recorded stations always lock timing.
							If VtSharedStationList.Count = 0 Then
								IsTimingEditable = True
							ElseIf VtSharedStationList.Count = 1 Then
								If VtSharedStationList.Contains(selectedStationId) Then
									'this one - can be edited. Need to sync?
									IsTimingEditable = True
								Else
									'This one - does not have a length. Must sync
									IsTimingEditable = False
								End If
								HasAtLeastOneSplitVt = True
							Else
								HasAtLeastOneSplitVt = True
								IsTimingEditable = False
							End If

						Else
							IsTimingEditable = True
						End If
					End If

					' Volume points cannot be edited on voice link placeholders.
					segueItem.ShowEditableVolumePoints = False
				End If
			End If

			If segueItem.LogItem.MediaItem IsNot Nothing Then
				Select Case segueItem.LogItem.MediaItem.ContentType
					Case MediaContentTypesEnum.ExternalLink, MediaContentTypesEnum.Song, MediaContentTypesEnum.VoiceTrack
						'need to check in these cases whether we have any peak files

						Dim actualMedia = MediaEngCoreShared.ResolveActualMediaToPlay(segueItem.LogItem.MediaItem, StationId, AttributesStationId, segueItem.LogItem.EstimatedStartDateTimeUtc, segueItem.LogItem.Reference)
						If actualMedia.ItemToPlay IsNot Nothing Then
							If actualMedia.ItemToPlay.HasLength Then
								If MyriadLog.FillLogItemFromMediaItem(segueItem.LogItem, actualMedia.ItemToPlay, actualMedia.ItemToPlay.ItemType,
																	   MyriadLog.FillLogItemChainTypeEnum.MediaBased, Nothing, StationId, StationId) Then

									segueItem.DisplayLength = segueItem.LogItem.TotalLength
									If Not segueItem.HasAnyEditedVolumeInstructionPoints Then
										segueItem.LogItem.VolumePoints.Clear()
										segueItem.ClearVolumeInstructions()
									End If
									segueItem.UpdateWaveFormDisplayScaleFactor()
									segueItem.UpdateOriginalsFromLogItem()
								End If
							End If
						End If
				End Select

				If _RemoteMode Then
					'check to see if the premaster is there?
					Dim syncList As New List(Of MyriadDatabaseBase.SyncMediaItemsStruct) From {
						New MyriadDatabaseBase.SyncMediaItemsStruct(segueItem.LogItem.MediaItem, MyriadDatabaseBase.SyncMediaItemsStruct.SyncTypeEnum.Premaster)}
					If Not Await _MyriadDatabase.CheckMediaItemsSyncedAsync(syncList) Then
						'This item will be being sync'd in the check items process
					End If
				End If

				'check to see if we have any markers to make up
				segueItem.LogItem.MediaItem.CreateMarkersFromTiming()

				Dim peakFileToUse As PeakFile
				If readPeakFiles And segueItem.LogItem.MediaItem.ContentExists = ContentExistsEnum.Exists Then
					' A previous peak file is reused only when its item's hash code equals this
					' item's.
					peakFileToUse = (From peakFileItem1 In peakFileList Where peakFileItem1.PeakFileHashCode = segueItem.GetHashCode Select peakFileItem1.PeakFile).FirstOrDefault
					If SegueItemNeedsPeakFile(segueItem, peakFileToUse) = True Then
						'need to fetch the peak file
						maybeNeedToLoadPeakFileItem = True
					End If
					If segueItem.PeakFileScanNeeded Then
						needToScanPeakFiles = True
					End If
				End If
			End If

			' The chain type button is offered only for the item at index 1, and only when it is
			' sweepable, has a chain type and is playable.
			If logItemIndex = 1 And MyriadMediaEngineCore6.MediaEngCoreShared.IsMyriadTypeSweepable(segueItem.QaeLogItemViewModel.ItemType) And
				segueItem.QaeLogItemViewModel.HasChainType And
			   segueItem.LogItem.ItemStatus = LogItemStatusEnum.Playable Then
				segueItem.ShowCanChangeChainTypeButton = True
			End If
			newSegueItemList.Add(segueItem)
		Next
		' Decided by the item at index 1. With fewer than two items the flag stays False.
		If newSegueItemList.Count >= 2 Then
			If newSegueItemList(1).VoiceTrackPlaceholderParams IsNot Nothing AndAlso newSegueItemList(1).VoiceTrackPlaceholderParams.MultiStationMode = VtPlaceholderMultiStationModeEnum.Enabled Then
				IsSplitVoiceTrack = True
			Else
				IsSplitVoiceTrack = False
			End If
		End If
		' Timings are worked out before the view is reset and before IsUpdating is cleared.
		Await UpdateSegueItemTimingsAsync(newSegueItemList)

		' Stop before Start so the timer's interval counts again from this call.
		If maybeNeedToLoadPeakFileItem Then
			_LoadPeakFilesTimer.Stop()
			_LoadPeakFilesTimer.Start()
		End If

		Me.PeakFileScanNeeded = needToScanPeakFiles

		ResetSegueView(newSegueItemList)

		Await Application.Current.Dispatcher.InvokeAsync(Sub()
															 'add this to our dispatch queue straight away. That way, the load peak thread processing won't start before it ;-)
															 'that's why we need to make sure updating = true to start with.... otherwise it looks like the update has finished with after the first item has been added
															 'let other things be processed - specifically loading the peak file.... 

															 NotifyPropertyChanged(NameOf(HasEdits))
															 NotifyPropertyChanged(NameOf(IsDeletable))

															 UpdateNotesDisplay()

															 RaiseEvent StatusChanged(Me, Status)

															 ' IsUpdating is cleared last, after StatusChanged is
															 ' raised, so a handler that calls DisplaySegueAsync
															 ' from that event still gets False.
															 IsUpdating = False
														 End Sub)

		If zaDebug Then ___BRDebug.ExitMethod2(DebugMode.Debug, "")

		Return True

	End Function


#End Region

#Region "Public Properties"

#End Region

#Region "Private Functions"

#End Region

#Region "Private Properties"

#End Region

#Region "Events handlers"

#End Region

End Class
