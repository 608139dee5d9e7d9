' Builds the pre-import summary for the media import wizard. CreateSummaryAsync marks the importer
' busy and runs CreateSummaryInternalAsync, which resets the first maxItems import items to OK
' and, when asked, hands them to AllocateDestMediaIdsAsync to pick each item's destination media
' id by the configured allocation mode, check overwrites and edit rights, and tally good, bad and
' overwrite counts. CreateErrorSummary then turns item statuses and parse errors into a text
' summary. The reset pass must run before allocation, because allocation skips any item whose
' status is not OK. _RollingSpecificId is shared state: it is reset to StartMediaId per summary
' and advanced item by item.
Imports System.Collections.Concurrent
Imports System.ComponentModel
Imports System.IO
Imports System.Threading.Tasks
Imports GaldeLio.Common6
Imports GaldeLio.Common6.UI
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadMediaEngineCore6

Namespace MediaImportWizard
Partial Public Class MediaImporter
	Implements INotifyPropertyChanged

#Region "Summary & Staging"

#Region "Create Summary Internal"

	Private Async Function CreateSummaryInternalAsync(toSettingsType As CreateSummaryEnum, findAttributes As Boolean, allocateMediaId As Boolean, maxItems As Integer) As Task
		DispatchService.Invoke(Sub() CreateSummaryProgress.CurrentActionCaption = My.Resources.MediaImportSummaryEllipsisText)
		' This pass only ever raises goodCount; badCount and willOverwriteCount are reported as
		' zero when no ids are allocated.
		Dim goodCount = 0, badCount = 0, willOverwriteCount = 0
		Dim forcePlayoutModeExternal = MyriadDatabase.DatabaseSettings.Media.IsDatabasePlayoutModeExternal
		Dim currentDistributor As StationAttribute = Nothing
		Dim allMediaIdsInUse As ConcurrentDictionary(Of MediaFieldEnum, ListFileHeader)

		allMediaIdsInUse = New ConcurrentDictionary(Of MediaFieldEnum, ListFileHeader)

		' if (maxItems is not specified, temporarily set it to the number of items in the ImportItems list; 
		  ' either way, don't set it higher than the number of items in the list.
		If maxItems > 0 Then
			' Example: maxItems 50 with 30 items gives 30; maxItems 0 or less gives all 30.
			maxItems = Math.Min(maxItems, ImportItems.Count)
		Else
			maxItems = ImportItems.Count
		End If

		' bracketCount is one per 20 items, rounded down, so 45 items give 2. Take is lazy and
		' yields the first maxItems items in list order.
		Dim bracketCount = CInt(Int(maxItems / 20)), bracket = 1, importItemsToProcess = ImportItems.Take(maxItems)

		Dim itemAttributesToAdd As ConcurrentDictionary(Of ListFileBase, ConcurrentDictionary(Of MediaFieldEnum, ListFileHeader))

		itemAttributesToAdd = New ConcurrentDictionary(Of ListFileBase, ConcurrentDictionary(Of MediaFieldEnum, ListFileHeader))

		' Restarts sequential allocation from the configured start id on every summary, so ids
		' handed out by an earlier summary are not skipped.
		_RollingSpecificId = StartMediaId

		' Stays cleared until CreateErrorSummary rebuilds it at the end.
		ErrorSummary = Nothing

		' Runs sequentially on this thread, so the captured goodCount is incremented without
		' races; each processed item is reset to OK with no pending overwrite, and items beyond
		' maxItems keep their old status.
		Dim processImportItemsAction = Sub(importItem As MediaImportItem)
										   Dim status As MediaImportItem.StatusEnum = MediaImportItem.StatusEnum.OK

										   Dim settingsToNormalize = If(toSettingsType = CreateSummaryEnum.DestSettings, importItem.DestSettings, importItem.SourceSettings)
										   importItem.WillOverwrite = False
										   importItem.Status = status
										   goodCount += 1
									   End Sub


		For Each similar In importItemsToProcess
			processImportItemsAction(similar)
		Next


		' When ids are allocated, AllocateDestMediaIdsAsync sets the three count properties itself
		' from its own pass.
		If allocateMediaId Then
			Await AllocateDestMediaIdsAsync(toSettingsType, maxItems)
		Else
			GoodItemCount = goodCount
			BadItemCount = badCount
			WillOverwriteItemCount = willOverwriteCount
		End If

		' The per-status breakdown is only produced when ids were allocated, since before that
		' every processed item is OK.
		CreateErrorSummary(allocateMediaId)
	End Function

#End Region

	''' <summary>
	''' Checks up to maxItems items (all when 0) and, when asked, allocates their destination media
	''' ids. Status is CreatingSummary meanwhile and goes back to Idle.
	''' </summary>
	Public Async Function CreateSummaryAsync(toSettingsType As CreateSummaryEnum, findAttributes As Boolean, allocateMediaId As Boolean, maxItems As Integer) As Task
		Status = ImporterStatusEnum.CreatingSummary
		Try
			Await CreateSummaryInternalAsync(toSettingsType, findAttributes, allocateMediaId, maxItems)
		Finally
			' Runs even when the summary throws, so the importer does not stay in CreatingSummary.
			Status = ImporterStatusEnum.Idle
		End Try
	End Function

	''' <summary>
	''' Asks a running import to stop after the item it is on.
	''' </summary>
	Public Sub CancelImport()
		' Any other state is left unchanged, so calling this while idle or summarising does
		' nothing.
		If Status = ImporterStatusEnum.Importing Then Status = ImporterStatusEnum.Cancelling
	End Sub

#Region "Allocate Destination Media IDs"

	''' <summary>
	''' Walks the first maxItems import items, chooses a destination media id for each OK item
	''' according to MediaAllocationType, sets its Status, WillImport and WillOverwrite, writes the
	''' id into the chosen settings, and stores the good, bad and overwrite counts.
	''' </summary>
	Private Async Function AllocateDestMediaIdsAsync(toSettingsType As CreateSummaryEnum, maxItems As Integer) As Task
		' Per item type, the pool of free ids fetched from the database; created on first use and
		' drained as items take ids.
		Dim availableMediaIdsByItemType As New Lazy(Of Dictionary(Of MyriadItemTypes, HashSet(Of Integer)))(Function() New Dictionary(Of MyriadItemTypes, HashSet(Of Integer))())

		If MediaAllocationType = MediaIdAllocationEnum.AutoFromItemType Then
			MyriadDatabase.Media.ReadMediaRanges()
		End If

		' itemMediaId is declared once for the whole loop, so it holds the previous item's value
		' until a branch assigns it; it is only written to settings when the status stays OK.
		Dim itemMediaId As Integer?, updatedCount As Integer, badCount As Integer,
			willOverwriteCount As Integer, mediaIdsInUse As List(Of Integer) = Nothing, mediaIdsWillUse As HashSet(Of Integer) = Nothing

		If MediaAllocationType = MediaIdAllocationEnum.UseFilename Then
			' Records ids claimed by earlier items in this pass, so two files that map to the same
			' id cannot both import.
			mediaIdsWillUse = New HashSet(Of Integer)(Items.Count)
		End If

		Dim progressActionText = My.Resources.DatabaseResources.AllocatingMediaIdsEllipsisText
		CreateSummaryProgress.CurrentActionCaption = progressActionText
		' Example: maxItems 0 with 40 items gives 40; maxItems 10 gives 10.
		maxItems = If(maxItems = 0, Items.Count, Math.Min(maxItems, Items.Count))

		If MediaAllocationType = MediaIdAllocationEnum.StartFromSpecificId Then
			If OverwriteMode = OverwriteModeEnum.OverwriteAll Then
				' Reads the ids already used in the block this pass can fill, e.g. start 1000 with
				' 25 items reads 1000 to 1024; a null result becomes an empty list so the Contains
				' checks below work.
				mediaIdsInUse = MyriadDatabase.Media.ReadIdsInUse(StartMediaId, maxItems + StartMediaId - 1, False, False)
				If mediaIdsInUse Is Nothing Then
					mediaIdsInUse = New List(Of Integer)(0)
				End If
			End If
		End If

		For itemIndex = 0 To maxItems - 1
			Dim importItem As MediaImportItem = ImportItems(itemIndex), status As MediaImportItem.StatusEnum
			' Example: index 5 of 20 reports 25 percent.
			CreateSummaryProgress.CurrentActionProgress = itemIndex / maxItems * 100
			' Skipped items are counted as neither good nor bad below.
			If importItem.Status <> MediaImportItem.StatusEnum.OK Then
				'  Keep existing error.
				Continue For
			End If
			status = MediaImportItem.StatusEnum.OK

			Dim itemSettings As MediaImportItemSettings

			itemSettings = If(toSettingsType = CreateSummaryEnum.SourceSettings, importItem.SourceSettings, importItem.DestSettings)

			Select Case MediaAllocationType
				Case MediaIdAllocationEnum.AutoFromItemType
					If Not SetItemType AndAlso Not itemSettings.ForceItemType.HasValue Then
						' Import likely requires that the item type be found by joining to a related table on StarNet.
						status = MediaImportItem.StatusEnum.NoItemType
						Exit Select
					End If
					' Each item type's pool is fetched once, asking for as many ids as items
					' remain, e.g. first seen at index 5 of 20 asks for 15. A null or empty result
					' is not cached, so the next item of that type queries again.
					Dim itemType = CType(itemSettings.ForceItemType.Value, MyriadItemTypes)
					If (Not availableMediaIdsByItemType.IsValueCreated OrElse
						 Not availableMediaIdsByItemType.Value.ContainsKey(itemType)) Then
						Dim availableIds = Await MyriadDatabase.Media.ReadAvailableMediaIdsByItemTypeAsync(itemSettings.ForceItemType.Value, Nothing, maxItems - itemIndex)
						If availableIds Is Nothing Then
							status = MediaImportItem.StatusEnum.NoDestMediaId
							Exit Select
						ElseIf Not ModGeneral.HasItems(availableIds.Result) Then
							status = MediaImportItem.StatusEnum.NoDestMediaId
							Exit Select
						Else
							availableMediaIdsByItemType.Value.Add(itemType,
																			  New HashSet(Of Integer)(availableIds.Result))
						End If
					End If
					If Not ModGeneral.HasItems(availableMediaIdsByItemType.Value(itemType)) Then
						status = MediaImportItem.StatusEnum.NoDestMediaId
					Else
						' Removing the taken id keeps two items from receiving the same id.
						itemMediaId = availableMediaIdsByItemType.Value(itemType).FirstOrDefault()
						' A drained set or a non-positive id leaves the item without a
						' destination.
						If Not itemMediaId > 0 Then
							status = MediaImportItem.StatusEnum.NoDestMediaId
						Else
							availableMediaIdsByItemType.Value(itemType).Remove(itemMediaId.Value)
						End If
					End If

				Case MediaIdAllocationEnum.StartFromSpecificId
					Select Case OverwriteMode
						Case OverwriteModeEnum.OverwriteAll
							If UpdateExistingMediaMode Then
								' In update mode the item keeps its own id (0 when it has none);
								' otherwise it takes the next sequential id. Either way
								' WillOverwrite comes from the in-use block read before the loop.
								itemMediaId = itemSettings.MediaId.GetValueOrDefault()
								importItem.WillOverwrite = mediaIdsInUse.Contains(itemMediaId.Value)
							Else
								itemMediaId = _RollingSpecificId
								importItem.WillOverwrite = mediaIdsInUse.Contains(itemMediaId.Value)
							End If
						Case OverwriteModeEnum.OverwriteIfNewer
							itemMediaId = _RollingSpecificId
							status = CheckIfItemWillOverwrite(importItem, _RollingSpecificId)
						Case Else
							' Other overwrite modes search forward from the rolling id for a free
							' one. A failure counts as out of range only once the rolling id has
							' reached MaxMediaId.
							itemMediaId = MyriadDatabase.Media.ReadFirstAvailableId(_RollingSpecificId, True)
							If Not itemMediaId > 0 Then
								If _RollingSpecificId >= MyriadDatabase.MaxMediaId Then
									' No more free id's to be had.
									status = MediaImportItem.StatusEnum.MediaIdOutOfRange
								Else
									status = MediaImportItem.StatusEnum.NoDestMediaId
								End If
							End If
					End Select
					If itemMediaId > 0 Then
						' The next item searches from just past this one, e.g. taking 1004 moves
						' the rolling id to 1005; this also happens when the overwrite-if-newer
						' check rejects the id, so that id is skipped.
						_RollingSpecificId = (itemMediaId + 1).Value
					End If
					If status = MediaImportItem.StatusEnum.OK AndAlso Not MyriadDatabase.IsMediaIdValid(itemMediaId.Value) Then
						status = MediaImportItem.StatusEnum.MediaIdOutOfRange
					End If

				Case MediaIdAllocationEnum.UseCutId
					If Not itemSettings.MediaId.HasValue Then
						status = MediaImportItem.StatusEnum.NoSourceMediaId
						Exit Select
					Else
						itemMediaId = itemSettings.MediaId.Value
						If UseMediaIdOffset Then
							' With an offset, a source id of 5 and an offset of -5 give 0, which
							' is rejected just below; without an offset, ids of 0 or less are
							' rejected at once.
							itemMediaId += MediaIdOffset
						ElseIf itemSettings.MediaId.Value <= 0 Then
							status = MediaImportItem.StatusEnum.NoSourceMediaId
							Exit Select
						End If
					End If

					If itemMediaId = 0 Then
						status = MediaImportItem.StatusEnum.NoDestMediaId

					ElseIf Not MyriadDatabase.Media.IsMediaIdValid(itemMediaId.Value) Then
						status = MediaImportItem.StatusEnum.MediaIdOutOfRange

					Else

						Dim destMediaIdInUse = MyriadDatabase.Media.ReadIdsInUse(itemMediaId.Value, itemMediaId.Value, False, True)
						' A match above zero means the id is already taken in the database, and
						' the overwrite mode decides the outcome.
						If destMediaIdInUse.FirstOrDefault(Function(x) x = itemMediaId) > 0 Then
							' The item will overwrite.
							Select Case OverwriteMode
								Case OverwriteModeEnum.OverwriteAll
									importItem.WillOverwrite = True
								Case OverwriteModeEnum.OverwriteIfNewer
									' Determine whether source item is newer than the existing item.
									status = CheckIfItemWillOverwrite(importItem, itemMediaId.Value)
								Case Else
									' The media ID is already in use and won't be overwritten.
									status = MediaImportItem.StatusEnum.DestMediaIdInUse
							End Select

						End If

					End If

				Case MediaIdAllocationEnum.UseFilename
					' The id comes from the media file's name without extension, as parsed by
					' FirstDigitsGroup, plus the offset when enabled.
					itemMediaId = MediaImportItem.FirstDigitsGroup(Path.GetFileNameWithoutExtension(importItem.MediaFile))
					If UseMediaIdOffset Then
						itemMediaId += MediaIdOffset
					End If
					If Not itemMediaId > 0 Then
						status = MediaImportItem.StatusEnum.NoDestMediaId
					ElseIf Not MyriadDatabase.Media.IsMediaIdValid(itemMediaId.Value) Then
						status = MediaImportItem.StatusEnum.MediaIdOutOfRange
					Else
						' Enumerate mediaIdsWillUse to determine whether the corresponding media ID is already in use
						'  (either by an existing item which won't be overwritten, or by an earlier item in the spreadsheet).
						If mediaIdsWillUse.Contains(itemMediaId.Value) Then
							status = MediaImportItem.StatusEnum.DestMediaIdInUse

						ElseIf MyriadDatabase.Media.ReadIdsInUse(itemMediaId.Value, itemMediaId.Value, False, True).
								 FirstOrDefault > 0 Then
							Select Case OverwriteMode
								Case OverwriteModeEnum.OverwriteAll
									importItem.WillOverwrite = True
									' The id is claimed only when this item will actually write to
									' it; a refused id is not added.
									mediaIdsWillUse.Add(itemMediaId.Value)
								Case OverwriteModeEnum.OverwriteIfNewer
									'Determine whether source item is newer than the existing item.
									status = CheckIfItemWillOverwrite(importItem, itemMediaId.Value)
									If status = MediaImportItem.StatusEnum.OK Then
										mediaIdsWillUse.Add(itemMediaId.Value)
									End If
								Case Else
									' The media ID is already in use and won't be overwritten.
									status = MediaImportItem.StatusEnum.DestMediaIdInUse
							End Select

						Else
							mediaIdsWillUse.Add(itemMediaId.Value)
						End If
					End If

				Case MediaIdAllocationEnum.FindByExternalReference
					If String.IsNullOrWhiteSpace(itemSettings.ForceExternalReference) Then
						status = MediaImportItem.StatusEnum.NoDestMediaId
					Else
						itemMediaId = MyriadDatabase.Media.FindMediaIdByExternalReference(itemSettings.ForceExternalReference, True)
						If Not itemMediaId > 0 Then
							status = MediaImportItem.StatusEnum.NoDestMediaId
						End If
					End If
			End Select
			' The id is stored in the chosen settings only when allocation succeeded. The
			' edit-rights check for CurrentUser can still turn the item into a bad one.
			importItem.Status = status
			If importItem.Status = MediaImportItem.StatusEnum.OK Then
				itemSettings.MediaId = itemMediaId

				If Not DbCoreShared.CanEditMediaItem(itemMediaId.Value, CurrentUser, True) Then
					importItem.Status = MediaImportItem.StatusEnum.AccessDenied
					importItem.WillImport = False
					badCount += 1
				Else
					importItem.WillImport = True
					updatedCount += 1
					If importItem.WillOverwrite Then
						willOverwriteCount += 1
					End If
				End If
			Else
				'  Import item has a problem and will not be imported.
				importItem.WillImport = False
				badCount += 1
			End If
		Next

		' These counts cover only items examined in this pass; items skipped for an earlier error
		' appear in neither.
		GoodItemCount = updatedCount
		BadItemCount = badCount
		WillOverwriteItemCount = willOverwriteCount
	End Function

	''' <summary>
	''' For the overwrite-if-newer mode: OK when the id is free, or when the item's source file is
	''' newer than the item already there (which the import then overwrites); else the id is in use.
	''' </summary>
	Private Function CheckIfItemWillOverwrite(importItem As MediaImportItem, mediaId As Integer) As MediaImportItem.StatusEnum
		' Nothing returned means no item holds this id, so the import simply uses it.
		Dim existing = MyriadDatabase.Media.ReadLengthAndLastModified(mediaId)
		If existing Is Nothing Then Return MediaImportItem.StatusEnum.OK
		Dim sourceFile As String = importItem.ResolvedMediaFile
		' A missing path, a file that no longer exists, or a write time that is not strictly later
		' in UTC leaves the id in use. Example: a file written at 10:05 UTC against a stored 10:00
		' overwrites; equal times do not.
		If sourceFile > "" AndAlso File.Exists(sourceFile) AndAlso File.GetLastWriteTimeUtc(sourceFile) > existing.LastModifiedUtc Then
			importItem.WillOverwrite = True
			Return MediaImportItem.StatusEnum.OK
		End If
		Return MediaImportItem.StatusEnum.DestMediaIdInUse
	End Function

#End Region

	''' <summary>
	''' Sets ErrorSummary: once ids are allocated, how many items have each status that keeps them
	''' from importing; then how many have errors in their list file row.
	''' </summary>
	Private Sub CreateErrorSummary(idsAllocated As Boolean)
		Dim lines As New List(Of String)
		If HasItems(Me.Items) Then
			If idsAllocated Then
				' These statuses mean the item can still import, so they are left out of the
				' breakdown.
				Dim okStatuses = {MediaImportItem.StatusEnum.Idle, MediaImportItem.StatusEnum.Waiting, MediaImportItem.StatusEnum.OK, MediaImportItem.StatusEnum.Success}
				' One line per failing status, ordered by enum value, e.g. "3: " followed by that
				' status's description.
				For Each statusGroup In Me.Items.Where(Function(it) Not okStatuses.Contains(it.Status)).GroupBy(Function(it) it.Status).OrderBy(Function(g) g.Key)
					lines.Add($"{statusGroup.Count}: {EnumDescription(statusGroup.Key)}")
				Next
			End If
			' Parse errors are counted whether or not ids were allocated.
			Dim withParseErrors As Integer = Me.Items.Where(Function(it) HasItems(it.ParseErrors)).Count
			If withParseErrors > 0 Then lines.Add($"{withParseErrors}: {My.Resources.DatabaseResources.ParseErrorsInListFileText}")
		End If
		' Nothing rather than an empty string when there is nothing to report; otherwise one line
		' per group.
		ErrorSummary = If(lines.Count = 0, Nothing, String.Join(Environment.NewLine, lines))
	End Sub

#End Region

End Class
End Namespace
