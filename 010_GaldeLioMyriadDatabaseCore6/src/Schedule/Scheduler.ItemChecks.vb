' Vets a candidate category item before it is placed in the log, and records scheduled plays in
' the scheduler's history caches. The check functions (follow goals, date and hour limits,
' required and prevented attributes) each return the first RejectedItem they find, or Nothing when
' the candidate passes. They may also set AlreadyHardRejected on the candidate.
' UpdateHistoriesWithScheduledItem feeds the media, title, album, artist and artist-group history
' dictionaries, and also their hour-protection twins when Schedule Plus is on.
' GetOrReadMediaItemFromCache fills the media item cache, and ClearCachesAndRules empties these
' caches together.
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadDatabaseCore6.Schedule.Rules

Namespace Schedule

	Partial Public Class Scheduler
		Implements ComponentModel.INotifyPropertyChanged

#Region "Fields"

#End Region

#Region "Constructor"


		Partial Public Class ReadNearestResults

			''' <summary>
			''' Pairs the history type with the item number it refers to.
			''' </summary>
			Public HistoryType As HistoryTypeEnum
			Public ItemNumber As Integer


			''' <summary>
			''' ReadOnly fixes only the list references; each instance starts with its own empty
			''' lists, whose contents can still be changed.
			''' </summary>
			Public ReadOnly PreviousPlaysUtc As New List(Of DateTime)
			Public ReadOnly NextPlaysUtc As New List(Of DateTime)

		End Class

#End Region


		''' <summary>
		''' Finds the attribute types to test, then for each one looks at the item just before and
		''' just after the candidate. It rejects when a PreventFollowBy list forbids the two
		''' attributes from being adjacent. A follow rule checks all five NonFU types in turn; any
		''' other rule checks the single type encoded in its rule number.
		''' </summary>
		Private Function CheckItemFollowGoals(itemType As MyriadItemTypes, rule As RuleBase,
											  currentRules As StationRules, item As LogItem,
											  selectedCatItem As CategoryItem, selectedCatItemMediaInfo As MediaItemInfo,
											  prevInfo As AdjacentItemsInfo, nextInfo As AdjacentItemsInfo,
											  schedulePlusMode As Boolean) As RejectedItem
			' The caller may pass the media info it already holds; otherwise the candidate's own
			' MediaInfo is used.
			If selectedCatItemMediaInfo Is Nothing Then selectedCatItemMediaInfo = selectedCatItem.MediaInfo

			Dim attributeTypesToCheck As New List(Of AttributeTypeInfo.AttributesTypeEnum)

			Select Case rule.RuleNumber
				Case RuleBase.RuleNumberEnum.LinkCharacteristicFollow, RuleBase.RuleNumberEnum.SongCharacteristicFollow
					'Multi-attribute rule
					attributeTypesToCheck.AddRange({
						AttributeTypeInfo.AttributesTypeEnum.ArtistGroupNonFU,
						AttributeTypeInfo.AttributesTypeEnum.ArtistNonFU,
						AttributeTypeInfo.AttributesTypeEnum.AlbumNonFU,
						AttributeTypeInfo.AttributesTypeEnum.ItemTitleNonFU,
						AttributeTypeInfo.AttributesTypeEnum.MediaItemNonFU})
				Case Else
					'Single-attribute rule

					Dim attributeTypeToCheck = CType((rule.RuleNumber Mod 10000) \ 100, AttributeTypeInfo.AttributesTypeEnum)
					' Outside Schedule Plus, single-attribute artist-group, artist and album rules
					' are not checked here at all.
					If Not schedulePlusMode AndAlso (attributeTypeToCheck = AttributeTypeInfo.AttributesTypeEnum.ArtistGroup _
					 Or attributeTypeToCheck = AttributeTypeInfo.AttributesTypeEnum.Artist _
					 Or attributeTypeToCheck = AttributeTypeInfo.AttributesTypeEnum.Album) Then
						Return Nothing
					End If
					attributeTypesToCheck.Add(attributeTypeToCheck)
			End Select

			For Each attributeTypeToCheck In attributeTypesToCheck
				' Column in item.Information for this attribute type, one past the enum value:
				' type 3 reads column 4.
				Dim col1 As Integer = 1 + CType(attributeTypeToCheck, Integer)

				Select Case attributeTypeToCheck
					Case AttributeTypeInfo.AttributesTypeEnum.ArtistGroupNonFU, AttributeTypeInfo.AttributesTypeEnum.ArtistNonFU,
					  AttributeTypeInfo.AttributesTypeEnum.AlbumNonFU, AttributeTypeInfo.AttributesTypeEnum.ItemTitleNonFU, AttributeTypeInfo.AttributesTypeEnum.MediaItemNonFU

						' This type is skipped; later attribute types in a multi-attribute rule
						' are still tested.
						If Not item Is Nothing AndAlso item.SchedulerSettings.GetFirstScheduledAttribute(attributeTypeToCheck) > 0 Then
							'Single rule and the information was already selected in the Log Item --> Ignore (This is the scenario in regular mode (non Schedule Plus) where the information has been selected once for the current category, preventing to select it twice)
							Continue For
						End If

					' Undefined has no precondition and goes straight to the adjacency checks.
					Case AttributeTypeInfo.AttributesTypeEnum.Undefined

					' Unlike the NonFU case above, a filled column here ends the whole check
					' rather than just this type.
					Case Else
						If Not item Is Nothing AndAlso item.Information(col1) > 0 Then
							'Single rule and the information was already selected in the Log Item --> Ignore (This is the scenario in regular mode (non Schedule Plus) where the information has been selected once for the current category, preventing to select it twice)
							Return Nothing
						End If

				End Select

				' Takes the candidate's positive attribute numbers of attributeTypeToCheck. Each
				' such attribute must be a SimpleItemAttribute or the cast throws.
				Dim idsToAvoid = selectedCatItemMediaInfo.ItemAttributes.Where(Function(a) a.AttributeType = attributeTypeToCheck AndAlso CType(a, SimpleItemAttribute).AttributeNumber > 0).Select(Function(a) CType(a, SimpleItemAttribute).AttributeNumber).ToList

				' ToList never yields Nothing. A candidate with no positive attributes of this type
				' moves on to the next type.
				If idsToAvoid Is Nothing OrElse idsToAvoid.Count = 0 Then Continue For

				' Null-conditional access yields Nothing when there are no current rules or
				' settings, which skips the type below.
				Dim attributeCriteria = currentRules?.Settings?.GetAttributeTypeCriteria(itemType, attributeTypeToCheck)

				' No criteria for this attribute type moves on to the next type.
				If attributeCriteria Is Nothing Then Continue For

				'Keep only rejected categories relevant to this item
				Dim attributeCriteriaToAvoid = New Dictionary(Of Integer, PerAttributeCriteria)

				' Maps each candidate attribute id that has criteria to those criteria, once per
				' id. Only the next-item check uses this map.
				For Each aId In idsToAvoid

					Dim catCriteria As PerAttributeCriteria = Nothing

					If Not aId <= 0 AndAlso attributeCriteria.TryGetValue(aId, catCriteria) AndAlso Not attributeCriteriaToAvoid.ContainsKey(aId) Then
						attributeCriteriaToAvoid.Add(aId, catCriteria)
					End If

				Next

				' Without previous-item information the check passes at once, even for types not
				' yet tested and without looking at the next item.
				If prevInfo Is Nothing Then Return Nothing

				Dim previousAttributeId = prevInfo.AttributeInARow(attributeTypeToCheck).AttributeNumber

				' A missing next info or next attribute gives 0, which turns off the next-item
				' test below.
				Dim nextAttributeId = If(nextInfo?.AttributeInARow(attributeTypeToCheck)?.AttributeNumber, 0)

				'---only prevent immediate sequential play (not general repetition here)
				If previousAttributeId > 0 AndAlso Not idsToAvoid.Contains(previousAttributeId) AndAlso
				   attributeCriteria.TryGetValue(previousAttributeId, Nothing) AndAlso
				   Not attributeCriteria(previousAttributeId).PreventFollowBy Is Nothing AndAlso
				   attributeCriteria(previousAttributeId).PreventFollowBy.Count > 0 Then
					' The previous item's attribute (when the candidate does not share it) blocks
					' the candidate if its PreventFollowBy list holds any candidate id. For
					' example, previous artist 7 with PreventFollowBy {12, 30} and candidate
					' artists {30, 45} give 30. An empty intersection gives 0 and no rejection.
					Dim blockingAttributeWeb = attributeCriteria(previousAttributeId).PreventFollowBy.Intersect(idsToAvoid).FirstOrDefault
					If blockingAttributeWeb <> 0 Then
						' Only an unbreakable rule marks the candidate as hard-rejected; a
						' breakable one just returns the rejection.
						If Not rule.IsBreakable Then selectedCatItem.AlreadyHardRejected = True
						' Item types other than Cut and Link leave the base at the enum's zero
						' value before the offset is added.
						Dim rejectionReason As RuleBase.RuleNumberEnum
						Select Case itemType
							Case MyriadItemTypes.Cut
								rejectionReason = RuleBase.RuleNumberEnum.CutsCharacteristicFollow
							Case MyriadItemTypes.Link
								rejectionReason = RuleBase.RuleNumberEnum.LinksCharacteristicFollow
						End Select
						' Every branch adds the same offset, attribute type * 100 + 14, e.g. type
						' 5 adds 514 to the base.
						Select Case rule.RuleNumber
							Case RuleBase.RuleNumberEnum.LinkCharacteristicFollow
								rejectionReason += (CType(attributeTypeToCheck, Integer) * 100 + 10 + 4)
							Case RuleBase.RuleNumberEnum.SongCharacteristicFollow
								rejectionReason += (CType(attributeTypeToCheck, Integer) * 100 + 10 + 4)
							Case Else
								rejectionReason += (CType(attributeTypeToCheck, Integer) * 100 + 10 + 4)
						End Select
						' Reports the previous item's attribute and the candidate attribute it
						' forbids.
						Return New RejectedItem(
						_StationId,
						itemType,
						selectedCatItemMediaInfo.MediaId,
						rejectionReason,
						0,
						previousAttributeId,
						blockingAttributeWeb,
						Nothing)
					End If
				End If

				'---only prevent immediate sequential play (not general repetition here)
				If nextAttributeId > 0 AndAlso Not idsToAvoid.Contains(nextAttributeId) Then
					' The reverse direction: the candidate cannot precede the next item if any of
					' its own attributes lists the next attribute in PreventFollowBy. The first
					' matching pair in the map's enumeration order is reported.
					For Each critPair In attributeCriteriaToAvoid
						If Not critPair.Value.PreventFollowBy Is Nothing AndAlso critPair.Value.PreventFollowBy.IndexOf(nextAttributeId) >= 0 Then
							If Not rule.IsBreakable Then selectedCatItem.AlreadyHardRejected = True
							Dim rejectionReason As RuleBase.RuleNumberEnum
							Select Case itemType
								Case MyriadItemTypes.Cut
									rejectionReason = RuleBase.RuleNumberEnum.CutsCharacteristicFollow
								Case MyriadItemTypes.Link
									rejectionReason = RuleBase.RuleNumberEnum.LinksCharacteristicFollow
							End Select
							Select Case rule.RuleNumber
								Case RuleBase.RuleNumberEnum.LinkCharacteristicFollow
									rejectionReason += (CType(attributeTypeToCheck, Integer) * 100 + 10 + 4)
								Case RuleBase.RuleNumberEnum.SongCharacteristicFollow
									rejectionReason += (CType(attributeTypeToCheck, Integer) * 100 + 10 + 4)
								Case Else
									rejectionReason += (CType(attributeTypeToCheck, Integer) * 100 + 10 + 4)
							End Select
							' Reports the candidate's attribute and the next item's attribute it
							' forbids.
							Return New RejectedItem(
							_StationId,
							itemType,
							selectedCatItemMediaInfo.MediaId,
							rejectionReason,
							0,
							critPair.Key,
							nextAttributeId,
							Nothing)
						End If
					Next
				End If

			Next

			' Reached only when no attribute type produced a rejection.
			Return Nothing

		End Function

		''' <summary>
		''' Tests the candidate's valid date range first and then its allowed hours at the given UTC
		''' time. Either failure hard-rejects the candidate, since no rule breakability applies
		''' here.
		''' </summary>
		Private Function CheckItemDateTimeRestrictions(itemType As MyriadItemTypes, selectedCatItem As CategoryItem, selectedCatItemMediaInfo As MediaItemInfo, testDateTimeUtc As Date) As RejectedItem
			If selectedCatItemMediaInfo Is Nothing Then selectedCatItemMediaInfo = selectedCatItem.MediaInfo

			If Not selectedCatItemMediaInfo.IsValidForDateTime(testDateTimeUtc) Then
				selectedCatItem.AlreadyHardRejected = True
				Return New RejectedItem(
							  _StationId,
							  itemType,
							  selectedCatItemMediaInfo.MediaId,
							  RuleBase.RuleNumberEnum.StartEndDateRestriction,
							  0,
							  0,
							  testDateTimeUtc)

			End If

			' Only reached when the date range passed, so a rejection carries a single reason.
			If Not selectedCatItemMediaInfo.IsValidForHour(testDateTimeUtc) Then
				selectedCatItem.AlreadyHardRejected = True
				Return New RejectedItem(
							  _StationId,
							  itemType,
							  selectedCatItemMediaInfo.MediaId,
							  RuleBase.RuleNumberEnum.HourRestriction,
							  0,
							  0,
							  testDateTimeUtc)

			End If

			Return Nothing

		End Function


		''' <summary>
		''' For each listed attribute type, checks first the log item's required attributes and then
		''' its prevented ones, and returns on the first failure. The item must not be Nothing
		''' because its settings are read unconditionally.
		''' </summary>
		Private Function CheckItemRequiredAttributes(item As LogItem, selectedCatItem As CategoryItem, selectedCatItemMediaInfo As MediaItemInfo, attributesToCheck As List(Of AttributeTypeInfo.AttributesTypeEnum)) As RejectedItem

			If selectedCatItemMediaInfo Is Nothing Then selectedCatItemMediaInfo = selectedCatItem.MediaInfo

			For Each checkAttribute In attributesToCheck

				Dim requiredAttributes = item.SchedulerSettings.GetScheduledAttributes(checkAttribute)
				' Nothing or an empty required list means this type imposes no requirement.
				If Not requiredAttributes Is Nothing AndAlso requiredAttributes.Count > 0 AndAlso Not selectedCatItemMediaInfo.HasAttribute(_AttributesStationId, checkAttribute, requiredAttributes.Select(Function(a) a.AttributeNumber).ToList) Then
					selectedCatItem.AlreadyHardRejected = True
					' Counts the test on the deck item when the candidate has one.
					selectedCatItem.MediaDeckItem?.IncrementCurrentTimesTested()

					Dim rejectionReason As RuleBase.RuleNumberEnum
					Select Case item.ItemType
						Case MyriadItemTypes.Cut
							rejectionReason = RuleBase.RuleNumberEnum.CutsRequiredCharacteristic
						Case MyriadItemTypes.Link
							rejectionReason = RuleBase.RuleNumberEnum.LinksRequiredCharacteristic
					End Select
					' Required rejections add attribute type * 100 + 1, e.g. type 4 gives base +
					' 401.
					rejectionReason += (CType(checkAttribute, Integer) * 100 + 1)
					' The last argument names the requirement only when exactly one was set;
					' otherwise it is 0.
					Return New RejectedItem(
					_StationId,
					item.ItemType,
					selectedCatItemMediaInfo.MediaId,
					rejectionReason,
					0,
					If(requiredAttributes.Count = 1, requiredAttributes.First, 0))
				End If

				Dim preventedAttributes = item.SchedulerSettings.GetPreventedAttributes(checkAttribute)
				' The candidate is rejected here when HasAttribute reports any of the prevented
				' attributes.
				If Not preventedAttributes Is Nothing AndAlso preventedAttributes.Count > 0 AndAlso selectedCatItemMediaInfo.HasAttribute(_AttributesStationId, checkAttribute, preventedAttributes.Select(Function(a) a.AttributeNumber).ToList) Then
					selectedCatItem.AlreadyHardRejected = True
					selectedCatItem.MediaDeckItem?.IncrementCurrentTimesTested()

					Dim rejectionReason As RuleBase.RuleNumberEnum
					Select Case item.ItemType
						Case MyriadItemTypes.Cut
							rejectionReason = RuleBase.RuleNumberEnum.CutsRemoveCharacteristic
						Case MyriadItemTypes.Link
							rejectionReason = RuleBase.RuleNumberEnum.LinksRemoveCharacteristic
					End Select
					' Prevented rejections add attribute type * 100 + 2, one past the required
					' code for the same type, e.g. type 4 gives base + 402.
					rejectionReason += (CType(checkAttribute, Integer) * 100 + 1 + 1)
					Return New RejectedItem(
					_StationId,
					item.ItemType,
					selectedCatItemMediaInfo.MediaId,
					rejectionReason,
					0,
					If(preventedAttributes.Count = 1, preventedAttributes.First, 0))
				End If
			Next

			Return Nothing

		End Function

		''' <summary>
		''' Ignores a missing list or item, and skips an item the list already contains by Contains
		''' equality, so each rejection is listed once.
		''' </summary>
		Private Shared Sub AddToRejectedItems(rejectedItems As List(Of RejectedItem), rejectedItem As RejectedItem)
			If rejectedItems Is Nothing OrElse rejectedItem Is Nothing OrElse rejectedItems.Contains(rejectedItem) Then Exit Sub
			rejectedItems.Add(rejectedItem)
		End Sub

		''' <summary>
		''' Records one scheduled play against the media item, its title, its album, each artist,
		''' and each group those artists belong to. Zero media, title and album ids are skipped, but
		''' artist ids are not filtered, and itemArtistIds must not be Nothing. An artist in two
		''' groups updates both groups; two artists in one group update it twice with the same time.
		''' </summary>
		Friend Sub UpdateHistoriesWithScheduledItem(mediaId As Integer, scheduledDateTimeUtc As DateTime, itemTitleId As Integer, itemArtistIds As List(Of Integer), itemAlbumId As Integer)

			If mediaId <> 0 Then
				' The entry is read, removed and added back so the modified struct is stored; Add
				' alone would throw on an existing key.
				Dim historyStruct = New Scheduler.ItemHistoryStruct
				If _MediaItemHistoryCache.ContainsKey(mediaId) Then
					historyStruct = _MediaItemHistoryCache(mediaId)
					_MediaItemHistoryCache.Remove(mediaId)
				End If
				' A first play (last-checked still MinValue) also stamps
				' HistoryLastCheckedDateUtc; later plays keep that date and only move
				' PreviousPlayUtc.
				If historyStruct.HistoryLastCheckedDateUtc = DateTime.MinValue Then
					historyStruct.HistoryLastCheckedDateUtc = scheduledDateTimeUtc
					historyStruct.PreviousPlayUtc = scheduledDateTimeUtc
				Else
					historyStruct.PreviousPlayUtc = scheduledDateTimeUtc
				End If
				_MediaItemHistoryCache.Add(mediaId, historyStruct)

				' Hour-protection history is kept only in Schedule Plus mode, created on first use
				' for the id.
				If IsSchedulePlusEnabled Then
					Dim hourHistory As HourProtectionHistory = Nothing
					If Not _MediaItemHourProtectionHistoryCache.TryGetValue(mediaId, hourHistory) Then
						hourHistory = New HourProtectionHistory(mediaId)
						_MediaItemHourProtectionHistoryCache.Add(mediaId, hourHistory)
					End If
					hourHistory.AddOrUpdateHourPlay(scheduledDateTimeUtc)
				End If
			End If

			If itemTitleId <> 0 Then
				Dim historyStruct = New Scheduler.ItemHistoryStruct
				If _ItemTitleHistoryCache.ContainsKey(itemTitleId) Then
					historyStruct = _ItemTitleHistoryCache(itemTitleId)
					_ItemTitleHistoryCache.Remove(itemTitleId)
				End If
				If historyStruct.HistoryLastCheckedDateUtc = DateTime.MinValue Then
					historyStruct.HistoryLastCheckedDateUtc = scheduledDateTimeUtc
					historyStruct.PreviousPlayUtc = scheduledDateTimeUtc
				Else
					historyStruct.PreviousPlayUtc = scheduledDateTimeUtc
				End If
				_ItemTitleHistoryCache.Add(itemTitleId, historyStruct)

				If IsSchedulePlusEnabled Then
					Dim hourHistory As HourProtectionHistory = Nothing
					If Not _ItemTitleHourProtectionHistoryCache.TryGetValue(itemTitleId, hourHistory) Then
						hourHistory = New HourProtectionHistory(itemTitleId)
						_ItemTitleHourProtectionHistoryCache.Add(itemTitleId, hourHistory)
					End If
					hourHistory.AddOrUpdateHourPlay(scheduledDateTimeUtc)
				End If

			End If

			If itemAlbumId <> 0 Then
				Dim historyStruct = New Scheduler.ItemHistoryStruct
				If _ItemAlbumHistoryCache.ContainsKey(itemAlbumId) Then
					historyStruct = _ItemAlbumHistoryCache(itemAlbumId)
					_ItemAlbumHistoryCache.Remove(itemAlbumId)
				End If
				If historyStruct.HistoryLastCheckedDateUtc = DateTime.MinValue Then
					historyStruct.HistoryLastCheckedDateUtc = scheduledDateTimeUtc
					historyStruct.PreviousPlayUtc = scheduledDateTimeUtc
				Else
					historyStruct.PreviousPlayUtc = scheduledDateTimeUtc
				End If
				_ItemAlbumHistoryCache.Add(itemAlbumId, historyStruct)

				If IsSchedulePlusEnabled Then
					Dim hourHistory As HourProtectionHistory = Nothing
					If Not _ItemAlbumHourProtectionHistoryCache.TryGetValue(itemAlbumId, hourHistory) Then
						hourHistory = New HourProtectionHistory(itemAlbumId)
						_ItemAlbumHourProtectionHistoryCache.Add(itemAlbumId, hourHistory)
					End If
					hourHistory.AddOrUpdateHourPlay(scheduledDateTimeUtc)
				End If

			End If

			' Each artist id gets the same history update as the media item, and then its groups
			' get one too.
			For Each artistId In itemArtistIds
				Dim historyStruct = New Scheduler.ItemHistoryStruct
				If _ArtistHistoryCache.ContainsKey(artistId) Then
					historyStruct = _ArtistHistoryCache(artistId)
					_ArtistHistoryCache.Remove(artistId)
				End If
				If historyStruct.HistoryLastCheckedDateUtc = DateTime.MinValue Then
					historyStruct.HistoryLastCheckedDateUtc = scheduledDateTimeUtc
					historyStruct.PreviousPlayUtc = scheduledDateTimeUtc
				Else
					historyStruct.PreviousPlayUtc = scheduledDateTimeUtc
				End If
				_ArtistHistoryCache.Add(artistId, historyStruct)

				If IsSchedulePlusEnabled Then
					Dim hourHistory As HourProtectionHistory = Nothing
					If Not _ArtistHourProtectionHistoryCache.TryGetValue(artistId, hourHistory) Then
						hourHistory = New HourProtectionHistory(artistId)
						_ArtistHourProtectionHistoryCache.Add(artistId, hourHistory)
					End If
					hourHistory.AddOrUpdateHourPlay(scheduledDateTimeUtc)
				End If

				Dim artistGroupMemberInfo As List(Of ArtistGroupInfo) = Nothing
				' Artists with no group membership entry update no group history.
				If _ArtistGroupMembership.TryGetValue(artistId, artistGroupMemberInfo) Then
					For Each artistGroup In artistGroupMemberInfo
						historyStruct = New Scheduler.ItemHistoryStruct
						If _ArtistGroupHistoryCache.ContainsKey(artistGroup.ArtistGroupId) Then
							historyStruct = _ArtistGroupHistoryCache(artistGroup.ArtistGroupId)
							_ArtistGroupHistoryCache.Remove(artistGroup.ArtistGroupId)
						End If
						If historyStruct.HistoryLastCheckedDateUtc = DateTime.MinValue Then
							historyStruct.HistoryLastCheckedDateUtc = scheduledDateTimeUtc
							historyStruct.PreviousPlayUtc = scheduledDateTimeUtc
						Else
							historyStruct.PreviousPlayUtc = scheduledDateTimeUtc
						End If
						_ArtistGroupHistoryCache.Add(artistGroup.ArtistGroupId, historyStruct)

						If IsSchedulePlusEnabled Then
							Dim hourHistory As HourProtectionHistory = Nothing
							If Not _ArtistGroupHourProtectionHistoryCache.TryGetValue(artistGroup.ArtistGroupId, hourHistory) Then
								hourHistory = New HourProtectionHistory(artistGroup.ArtistGroupId)
								_ArtistGroupHourProtectionHistoryCache.Add(artistGroup.ArtistGroupId, hourHistory)
							End If
							hourHistory.AddOrUpdateHourPlay(scheduledDateTimeUtc)
						End If

					Next
				End If

			Next

		End Sub


		''' <summary>
		''' Builds a list of about 3600 category slots, with each category taking a share
		''' proportional to its weighting. For example, weights 1 and 3 give 3600 * 0.25 = 900 and
		''' 3600 * 0.75 = 2700 copies of their keys. Categories weighted 0 or less get no slots, so
		''' an all-zero set never divides and returns an empty list.
		''' </summary>
		Private Function BuildWeightedSlots(itemType As MyriadItemTypes, requestedCategories As Dictionary(Of Integer, PerAttributeCriteria)) As List(Of Short)
			Dim granularitySeconds = 3600
			Dim sSlots As New List(Of Short)()
			Dim totalCategoryWeighting As Integer = requestedCategories.Select(Function(c) c.Value.Weighting).Sum()
			For Each pair In requestedCategories
				If pair.Value.Weighting > 0 Then
					' VB's / is floating-point division, so the share is fractional before the
					' result, passed with 1 to ModGeneral.Max, is converted to Integer.
					Dim categorySlots As Integer = ModGeneral.Max(granularitySeconds * (pair.Value.Weighting / totalCategoryWeighting), 1)
					For count = 0 To categorySlots - 1
						Select Case itemType
							Case MyriadItemTypes.Cut
								' CShort throws an OverflowException for keys outside the Short
								' range; item types other than Cut and Link add no slots.
								sSlots.Add(CShort(pair.Key))
							Case MyriadItemTypes.Link
								sSlots.Add(CShort(pair.Key))
						End Select
					Next
				End If
			Next

			Return sSlots

		End Function

		''' <summary>
		''' Returns a deep copy so the caller's edits never touch the cached item. The key ignores
		''' attributesStationId and silentMode, so a hit returns whatever was read first.
		''' </summary>
		Private Function GetOrReadMediaItemFromCache(mediaId As Integer, attributesStationId As Integer, silentMode As Boolean) As MediaItem

			With _MediaItemCache

				If .ContainsKey(mediaId) Then
					Return _MediaItemCache(mediaId).DeepCopy
				End If

				' On a miss, reads the item with basic full info plus extended codes; a missing
				' storage chain gives Nothing.
				Dim mi = _ScheduleStorage?.MyriadDatabase?.Media?.ReadItem(mediaId, attributesStationId, MediaItemAdditionalInfoEnum.BasicItemFullInfo + MediaItemAdditionalInfoEnum.ReadExtendedCodes, True, silentMode)
				If Not mi Is Nothing Then
					' A failed read is not cached, so the next call for the same id tries the
					' database again.
					.Add(mi.MediaId, mi)
					Return mi.DeepCopy
				Else
					Return Nothing
				End If

			End With

		End Function

		''' <summary>
		''' Empties every history, hour-protection and media item cache, so the next checks start
		''' from empty histories and re-read media items.
		''' </summary>
		Friend Sub ClearCachesAndRules()
			_MediaItemHistoryCache.Clear()

			_ItemTitleHistoryCache.Clear()
			_ItemTitleHourProtectionHistoryCache.Clear()

			_ArtistHistoryCache.Clear()
			_ArtistHourProtectionHistoryCache.Clear()

			_ArtistGroupHistoryCache.Clear()
			_ArtistGroupHourProtectionHistoryCache.Clear()

			_ItemAlbumHistoryCache.Clear()
			_ItemAlbumHourProtectionHistoryCache.Clear()

			_MediaItemCache.Clear()
			_MediaItemHourProtectionHistoryCache.Clear()

		End Sub

	End Class

End Namespace
