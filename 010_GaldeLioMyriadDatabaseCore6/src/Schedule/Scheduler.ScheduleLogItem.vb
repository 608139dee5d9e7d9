' Chooses a category item to fill one playout log slot and returns it together with the reasons
' other candidates were turned down. ScheduleLogItemAsync first scans the log entries after the
' slot, stopping at a commercial break. It records the next song, the next media item, and how
' many following same-type items share each attribute and tag, storing these in shared next-item
' fields that the goal checks read. It then walks the category list in passes: each candidate gets
' the clock checks and is then tested against the rule set from the highest remaining index down.
' After a failed pass, the highest-index rule is dropped while it is breakable. A winning
' candidate fills or creates the log item, runs any due future moves, is moved down the category
' by its throw depth and is recorded in the histories; if no pass succeeds, a Bad placeholder item
' is returned.
Imports System.ComponentModel
Imports GaldeLio.Common6
Imports GaldeLio.Common6.UI
Imports GaldeLio.Licensing6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6.Schedule.Rules
Imports GaldeLio.MyriadMediaEngineCore6

Namespace Schedule
  Partial Public Class Scheduler
    Implements INotifyPropertyChanged

#Region "Private and Friend Methods"

#Region "ScheduleLogItem"

    ''' <summary>
    ''' Returns Nothing only when itemsInCat is Nothing; otherwise it returns a result holding
    ''' either the chosen log item or a Bad placeholder. When item is given it is filled in place;
    ''' when it is Nothing a new log item is created from the chosen media, and the adjacent scan,
    ''' the clock checks and LogReference on rejections are skipped because they need an existing
    ''' item. itemsInCat is reordered and may lose entries, and its entries' hard-reject flags are
    ''' changed.
    ''' </summary>
    Friend Async Function ScheduleLogItemAsync(chooseItemParams As ChooseItemsParams,
                                               playoutLog As MyriadLog,
                                               adjacentItems As LogItemsList,
                                               schedulePlusMode As Boolean,
                                               testDateTimeUtc As Date,
                                               itemType As MyriadItemTypes,
                                               categoryNumber As Integer,
                                               itemsInCat As List(Of CategoryItem),
                                               currentRules As StationRules,
                                               Optional item As LogItem = Nothing) As Task(Of ScheduleLogItemResult)

      ___BRDebug.EnterMethod2(Common6.DebugMode.All, $"itemType:{itemType.ToString},categoryNumber:{categoryNumber}")

      ' A null category list gives Nothing rather than a failed result, so callers must handle
      ' both outcomes.
      If itemsInCat Is Nothing Then
        ___BRDebug.ExitMethod2(Common6.DebugMode.All, "itemsInCat is null")
        Return Nothing
      End If

      ' A Nothing rule set falls back to the scheduler's default station rules, so a rule set
      ' lookup is still made for this type and category.
      If currentRules Is Nothing Then currentRules = _DefaultStationRules

      ' currentRuleSet may still be Nothing; then no rules are tested and only the clock checks
      ' can reject a candidate.
      Dim currentRuleSet As RuleSet = currentRules.GetRuleSet(itemType, categoryNumber)

      ___BRDebug.Append($"ItemsCount: {itemsInCat.Count}", Common6.DebugMode.All, DebugIndent.None)
      If Not currentRuleSet Is Nothing Then
        ___BRDebug.Append($"RuleSource: {EnumFunctions.EnumDescription(currentRuleSet.SetType)}", Common6.DebugMode.All, DebugIndent.None)
      End If

      Dim pChooseItemParams As ChooseItemsParams = chooseItemParams

      'Have to get RejectedItems lists from Log Item
      Dim pRejectedItemsList As List(Of RejectedItem) = If(item Is Nothing, Nothing, item.RejectedItems)

      ' The rejected list is shared with the log item: an existing list on item is appended to,
      ' and a new one is created and attached to item only when rejected items are asked for. When
      ' they are not asked for and item has no list, pRejectedItemsList stays Nothing and is
      ' passed on as such.
      If pChooseItemParams.ReturnRejectedItems Then
        If pRejectedItemsList Is Nothing Then
          pRejectedItemsList = New List(Of RejectedItem)
          'CurrentItem should NEVER be Nothing (in the true spirit of sarcasm).
          If Not item Is Nothing Then
            item.RejectedItems = pRejectedItemsList
          End If
        End If
      End If

      ' A separate list from the rule set's own collection, so the reordering below does not
      ' change the order stored in the rule set.
      Dim currentRuleList As List(Of RuleBase) = Nothing
      If Not currentRuleSet Is Nothing Then
        currentRuleList = currentRuleSet.Rules.ToList
      End If

      ' Song and link slots each use their own pair of scheduler fields: the previous-item
      ' information is read by the goal checks, and the next-item information is rebuilt by the
      ' scan below, so it is cleared first to drop values left by the last call.
      Dim lastAdjacentItemsInfo As AdjacentItemsInfo = If(itemType = MyriadItemTypes.Song, _PreviousSongInformation, _PreviousLinkInformation)
      Dim adjacentItemsInfo As AdjacentItemsInfo = If(itemType = MyriadItemTypes.Song, _NextSongInformation, _NextLinkInformation)
      adjacentItemsInfo.ClearInformation()

      ' Uses the log item's estimated start when one has been set (later than Date.MinValue),
      ' otherwise the test time; this time goes to the history and hour protection checks and is
      ' stored in the histories on success.
      Dim logDateTimeUtc As Date = If(Not item Is Nothing AndAlso DateTime.Compare(item.EstimatedStartDateTimeUtc, Date.MinValue) > 0, item.EstimatedStartDateTimeUtc, testDateTimeUtc)

      ' Keep the log time within the day being tested.
      If DateTime.Compare(logDateTimeUtc.Date, testDateTimeUtc.Date) > 0 Then
        ' For example, a test time of 10:00 on one day and an estimated start of 00:30 on the next
        ' day give 23:59:59 on the test day; an estimated start earlier than the test day is kept
        ' as is.
        logDateTimeUtc = testDateTimeUtc.Date.AddDays(1).AddSeconds(-1)
      End If

      '''''''''''''''''''''''''''''''''
      'Check Adjacent Items attribute
      ''''''''''''''''''''''''''''''''
      Dim pNextSong As LogItem = Nothing
      Dim pNextLink As LogItem = Nothing

      'Find out the next Song and next Link after current itemToSchedule
      If Not item Is Nothing AndAlso Not adjacentItems Is Nothing AndAlso adjacentItems.Count > 0 Then

        ' One flag per available attribute type and per tag: True while the run of following items
        ' still matches the first following item, False once a different value breaks the run.
        Dim followAttributeCount As New Dictionary(Of AttributeTypeInfo.AttributesTypeEnum, Boolean)
        For Each aAttributeType In Storage.GetAvailableAttributeTypes(IsSchedulePlusEnabled, True, False)
          followAttributeCount.Add(aAttributeType, True)
        Next
        Dim followCategoryCount As New Dictionary(Of Integer, Boolean)
        For Each tagInARow In adjacentItemsInfo.TagsInARow.Keys
          followCategoryCount.Add(tagInARow, True)
        Next
        ' Counts the same-type items found after the slot, starting at 0 for the first one, so it
        ' serves as the distance recorded in the separation counts.
        Dim itemNumber As Integer = -1
        ' If item is not in adjacentItems, IndexOf gives -1 and the scan starts from the first
        ' entry.
        Dim itemToScheduleLogPosition As Integer = adjacentItems.IndexOf(item)

        ' Starting at position of Item to Schedule, gets Next Song, skipping non-Myriad Items
        For Each aSearchItem In adjacentItems.Skip(itemToScheduleLogPosition + 1)
          If aSearchItem Is Nothing Then Continue For
          ' pNextLink takes the first following entry that is a Myriad media item of any type, and
          ' pNextSong the first song; either stays Nothing if none is found before the scan stops
          ' at a commercial break.
          If pNextLink Is Nothing AndAlso MediaEngCoreShared.IsMyriadTypeMediaItem(aSearchItem.ItemType, True) Then
            pNextLink = aSearchItem
          End If
          Select Case aSearchItem.ItemType
            Case MyriadItemTypes.CommercialBreak
              'Not a link -- we cannot go past these items
              Exit For
            Case MyriadItemTypes.Song
              If pNextSong Is Nothing Then
                pNextSong = aSearchItem
              End If
          End Select
          ' Only items of the slot's own type count toward the in-a-row and separation figures;
          ' entries of other types are passed over without breaking a run.
          If aSearchItem.ItemType = itemType Then

            itemNumber += 1
            ' ToList takes a snapshot of the keys, so the follow flags can be changed inside the
            ' loop.
            For Each aAttributeType In followAttributeCount.Keys.ToList
              Dim attributeNumber As Integer = 0

              Select Case aAttributeType
                ' Artist types, and types at or past the log item's information array size, are
                ' read from the media item's attributes for the attribute station; the rest come
                ' from the log item's Information array, offset by one from the attribute type
                ' value.
                Case AttributeTypeInfo.AttributesTypeEnum.FirstArtist,
                     AttributeTypeInfo.AttributesTypeEnum.SecondArtist,
                     AttributeTypeInfo.AttributesTypeEnum.ThirdArtist,
                     AttributeTypeInfo.AttributesTypeEnum.FourthArtist,
                     AttributeTypeInfo.AttributesTypeEnum.FifthArtist,
                     Is >= LogItem.INFORMATION_ARRAYSIZE
                  Dim aArtistId As Integer? = aSearchItem.MediaItem?.GetFirstAttribute(_AttributesStationId, aAttributeType)
                  If aArtistId.HasValue Then
                    attributeNumber = aArtistId.Value
                  End If
                Case Else
                  attributeNumber = CInt(aSearchItem.Information(1 + aAttributeType))
              End Select

              ' Falls back to the attribute the clock scheduled for that log entry when the item
              ' carries none; a negative result is then treated as no attribute (0).
              If attributeNumber <= 0 Then
                attributeNumber = aSearchItem.SchedulerSettings.GetFirstScheduledAttribute(aAttributeType)
              End If

              If attributeNumber < 0 Then
                attributeNumber = 0
              End If

              If attributeNumber > 0 Then
                ' Only values already tracked in the separation map are recorded, and only once
                ' (Count -1 meaning not yet seen): the count becomes the number of same-type items
                ' before the first following occurrence, 0 if it is the next item and 2 if it is
                ' the third.
                If adjacentItemsInfo.AttributeSeparation(aAttributeType).ContainsKey(attributeNumber) Then
                  Dim pAttributeinfo As AdjacentItemAttributeInfo = adjacentItemsInfo.AttributeSeparation(aAttributeType).Item(attributeNumber)
                  If pAttributeinfo.Count = -1 Then pAttributeinfo.Count = itemNumber
                  pAttributeinfo = Nothing
                End If
              End If
              ' The first following item starts each run with a count of 1; each later item
              ' extends the run while its value matches, and the first mismatch stops counting for
              ' that type. For example, following genders 2, 2, 5, 2 count the second 2 and stop
              ' at 5, so the last 2 is not counted.
              If itemNumber = 0 Then
                With adjacentItemsInfo.AttributeInARow(aAttributeType)
                  .AttributeNumber = attributeNumber
                  .Count = 1
                End With
              Else
                If followAttributeCount(aAttributeType) Then
                  With adjacentItemsInfo.AttributeInARow(aAttributeType)
                    If .AttributeNumber = attributeNumber Then
                      .IncrementCount()
                    Else
                      followAttributeCount(aAttributeType) = False
                    End If
                  End With
                End If
              End If
            Next

            ' Tags use the same run logic as attributes: the first following item's tags seed
            ' TagsInARow, and each tag stays counted only while every later same-type item also
            ' carries it. A later item with no media item gives Nothing and ends every tag run.
            Dim itemTags As List(Of Integer) = aSearchItem.MediaItem?.GetAttributeNumbers(_AttributesStationId, AttributeTypeInfo.AttributesTypeEnum.TagCategory)
            If itemNumber = 0 Then
              adjacentItemsInfo.SetTagsInARow(itemTags)
            Else
              For Each tagInARow In adjacentItemsInfo.TagsInARow
                If followCategoryCount.Item(tagInARow.Key) Then
                  If Not itemTags Is Nothing AndAlso itemTags.Contains(tagInARow.Key) Then
                    'Increment Item Count for this tag
                    tagInARow.Value.IncrementCount()
                  Else
                    'No more checks can be done on this tag
                    followCategoryCount.Item(tagInARow.Key) = False
                  End If
                End If
              Next
            End If
          End If

        Next aSearchItem

      End If

      '''''''''''''''''''''''''''''''''
      'End Adjacent Items attribute
      ''''''''''''''''''''''''''''''''

      Dim itemAttributes As New List(Of AttributeTypeInfo.AttributesTypeEnum)({
        AttributeTypeInfo.AttributesTypeEnum.TagCategory,
        AttributeTypeInfo.AttributesTypeEnum.FirstArtist,
        AttributeTypeInfo.AttributesTypeEnum.SecondArtist,
        AttributeTypeInfo.AttributesTypeEnum.ThirdArtist,
        AttributeTypeInfo.AttributesTypeEnum.FourthArtist,
        AttributeTypeInfo.AttributesTypeEnum.FifthArtist
      })

      ' These attribute types are passed to the required-attribute check; era, gender and type are
      ' added only when schedulePlusMode is set.
      If schedulePlusMode Then
        itemAttributes.AddRange({
          AttributeTypeInfo.AttributesTypeEnum.Era,
          AttributeTypeInfo.AttributesTypeEnum.Gender,
          AttributeTypeInfo.AttributesTypeEnum.Type
        })
      End If

      Dim calculatedItemsToCheck As Integer

      Dim rule As RuleBase
      Dim passedChecks As Boolean

      Dim siScheduleItemSeparationRule As SeparationRule
      Dim siScheduleItemHourProtectionRule As HourProtectionRule
      Dim siScheduleItemArtistSeparationRule As SeparationRule
      Dim siScheduleItemArtistHourProtectionRule As HourProtectionRule
      Dim siScheduleItemArtistGroupSeparationRule As SeparationRule
      Dim siScheduleItemArtistGroupHourProtectionRule As HourProtectionRule

      Dim itemMediaId As Integer
      Dim itemTitleId As Integer
      Dim itemArtistIds As List(Of Integer)
      Dim itemAlbumId As Integer

      ' By default every category entry may be tried in each pass. A positive SearchDepth cuts
      ' this to that percentage, rounded up and capped at the list size: a depth of 33 on 20 items
      ' gives 7 (6.6 rounded up).
      calculatedItemsToCheck = itemsInCat.Count

      '*************PerAttributeCriteria is a class to record values that are common for each
      'attribute type.  It is used to avoid calling the same repeated database function over and
      'over to get the same answer each time.  Instead, we call the function the first time and 
      'store the results in PerAttributeCriteria.************
      Dim attributeTypeCriteria As PerAttributeCriteria = Nothing
      '****SearchDepth is a percent of the number of items that you want to look at before quitting
      ' the search.  For example, look at 50% of 20 items in the category, then stop searching and
      'reject the category.*********
      If currentRules?.Settings?.GetAttributeTypeCriteria(itemType, AttributeTypeInfo.AttributesTypeEnum.GeneralCategory)?.TryGetValue(categoryNumber, attributeTypeCriteria) AndAlso attributeTypeCriteria.SearchDepth > 0 Then
        'specifies number of items we should look at before giving up
        calculatedItemsToCheck = CInt(Math.Min(itemsInCat.Count, Math.Ceiling(attributeTypeCriteria.SearchDepth * calculatedItemsToCheck / 100)))
        ___BRDebug.Append($"SearchDepth: {attributeTypeCriteria.SearchDepth} - numberItemsToCheck: {calculatedItemsToCheck}", Common6.DebugMode.All, DebugIndent.None)
      End If

      'A message is added so the rejected items show that this category was rejected.
      If calculatedItemsToCheck <= 0 Then
        ' Reached when the category is empty or the search depth gives no items. One rejection
        ' with the song or link code and the category number is recorded, and the method goes
        ' straight to the failure result.
        AddToRejectedItems(pRejectedItemsList,
                           New RejectedItem(chooseItemParams.StationId, itemType, 0, CType(If(itemType = MyriadItemTypes.Song, 700105, 300105), RuleBase.RuleNumberEnum), 0, categoryNumber))
        GoTo Return1
      End If

      ' This is the index of the highest rule tested in the current pass. A value of -1 means no
      ' rules are tested, which happens with no rule set, an empty one, or after every rule has
      ' been dropped.
      Dim maxRuleCount_CategoryRules As Integer = -1
      If currentRuleList IsNot Nothing Then
        'Non-breakable rules are evaluated first. The LINQ OrderBy on the 'IsBreakable' property
        'sorts False before True, so the non-breakable rules come first.
        currentRuleList = currentRuleList.OrderBy(Function(r) r.IsBreakable).ToList

        'Keep track of the highest rule index to check.
        maxRuleCount_CategoryRules = currentRuleList.Count - 1
        ___BRDebug.Append($"RuleCount: {currentRuleList.Count}", Common6.DebugMode.All, DebugIndent.None)

        ' ToList copied only the list, so this sets IsBreakable on the rule set's own rule
        ' objects. It runs after sorting, so the order still reflects the flags the rules had
        ' before.
        If chooseItemParams.ForceAllRulesToBeBreakable Then
          For Each cgRule In currentRuleList
            cgRule.IsBreakable = True
          Next
        End If
      End If

      'Next, clear any previous category-level hard rejects - the List will change at each pass.
      For Each catItem In itemsInCat.Where(Function(i) i.AlreadyHardRejected = True)
        ' Clears flags left by an earlier call so they do not skip items now; during this call
        ' they mark entries that later passes must skip.
        catItem.AlreadyHardRejected = False
      Next

      Dim passNumber As Integer = 0
      'The whole pass is run ONCE with all rules, then if no success, the list is reiterated
      'with the last breakable rule lopped off, e.g. if there are 6 rules, run the first pass with all 6, then
      'if unsuccessful loop round with only 5 rules... until we are only testing with the non-breakable rules.

Pass:
      ' Each failed pass jumps back here with one fewer rule; the hard-reject flags, the list
      ' order and the rejected list all carry over between passes.
      passNumber += 1

      If ___BRDebug.DebugMode >= Common6.DebugMode.All Then ___BRDebug.Append2(Common6.DebugMode.All, $"Starting pass: {passNumber} (category rule count: {If(currentRuleList Is Nothing, "0", currentRuleList.Count)})")

      ' Positions at or beyond calculatedItemsToCheck are never tried in any pass.
      For catItemNumber = 0 To calculatedItemsToCheck - 1

        ' Takes the first entry at or after this position that has media info, so an entry without
        ' media info is replaced by the next one that has it.
        Dim catItem As CategoryItem = itemsInCat.Skip(catItemNumber).FirstOrDefault(Function(i) i.MediaInfo IsNot Nothing)

        If catItem?.MediaInfo Is Nothing Then
          Continue For
        End If

        ' Set by a failed non-breakable rule, or by the year or ending checks, in an earlier pass
        ' or an earlier packet scan; dropping breakable rules cannot help such an entry.
        If catItem.AlreadyHardRejected Then
          'We DON'T REMOVE the ITEM so repeat passing work.
          Continue For
        End If

        If ___BRDebug.DebugMode >= Common6.DebugMode.All Then ___BRDebug.Append2(Common6.DebugMode.All, $"Considering {catItem.ToString} (pass: {passNumber})")

        Dim mediaItemInfo As MediaItemInfo = catItem.MediaInfo
        ' A non-packet candidate is tried once with its own media info, and packetItemIndex only
        ' matters for packets.
        Dim packetItemIndex As Integer = 0
        Dim numberOfTimesToScanPacketItem As Integer = 1

        'If the catItem is a media packet then get the item info from the packet
        If mediaItemInfo.MediaId < 0 Then

          'If packet doesn't have any items left then skip this item
          If catItem.MediaPacket?.Items.HasItems = True Then
            ' A negative MediaId marks a packet; the packet itself chooses which of its items is
            ' tried first.
            packetItemIndex = catItem.MediaPacket.GetNextPacketItemIndex
            mediaItemInfo = catItem.MediaPacket.Items(packetItemIndex)
            ' A diggable packet may try each of its items in this pass; a normal packet offers
            ' only the item it picked.
            If (catItem.MediaPacket.Flags And Packets.MediaPacketInfo.PacketFlags.Diggable) <> Packets.MediaPacketInfo.PacketFlags.None Then
              numberOfTimesToScanPacketItem = catItem.MediaPacket.Items.Count
            End If
          Else
            ' An empty packet is rejected for this pass only, without a hard reject, and the loop
            ' moves to the next category entry.
            Dim aRejectedItem As New RejectedItem(chooseItemParams.StationId,
                                                  itemType,
                                                  mediaItemInfo.MediaId,
                                                  RuleBase.RuleNumberEnum.PacketIsEmpty,
                                                  passNumber)
            If item IsNot Nothing Then aRejectedItem.LogReference = item.Reference
            AddToRejectedItems(pRejectedItemsList, aRejectedItem)

            If ___BRDebug.DebugMode >= Common6.DebugMode.All Then
              ___BRDebug.Append2(Common6.DebugMode.All, $"Rejected {catItem.ToString} due to Item Attribute follow requirements")
            End If

            Continue For
          End If

        End If

        'Diggable packets are scanned through all their items, repeating
        'until all items have been tried. Item index serves as marker on return from an Item.
        For nTimesScanned = 1 To numberOfTimesToScanPacketItem
          ' Later scans step through the packet and wrap at the end: with 4 items and a starting
          ' index of 2, the items tried are 2, 3, 0 and 1. A Continue For inside this loop moves
          ' on to the next packet item, or to the next category entry when there is only one scan.
          If nTimesScanned > 1 Then
            packetItemIndex += 1
            If packetItemIndex >= catItem.MediaPacket.Items.Count Then
              packetItemIndex = 0
            End If
            mediaItemInfo = catItem.MediaPacket.Items(packetItemIndex)
          End If

          ' These clock checks run on every pass, and only when a log item is given. Year
          ' and ending failures set the hard-reject flag, so later passes keep skipping those
          ' items. Other failures here are checked again on each pass.
          If item IsNot Nothing Then

            If itemType = MyriadItemTypes.Link Then
              ' Only links whose restrictions name attributes for the following song are checked;
              ' foundNextLink set to True here means the link is rejected.
              If mediaItemInfo?.MediaItemRestrictions?.ItemFollowedByAttributes.HasItems = True Then
                'The next song must carry all the attributes the link wants to be followed by.
                Dim foundNextLink As Boolean = False
                Dim nextSongAttributes As List(Of ItemAttribute) = pNextSong?.MediaItem?.GetAttributesForStation(chooseItemParams.StationId)
                ' The link is rejected when there is no next song, or when the next song has no
                ' attributes for the station.
                If Not nextSongAttributes.HasItems Then
                  foundNextLink = True
                Else
                  ' The link is also rejected when another media item comes before the next song,
                  ' because the link would then not be directly followed by that song.
                  If pNextLink IsNot Nothing AndAlso pNextLink.ItemSequence.IsBefore(pNextSong.ItemSequence) Then
                    foundNextLink = True
                  Else
                    ' The link is rejected when any wanted attribute, matched on both type and
                    ' number, is missing from the next song; for example, a link wanting gender 2
                    ' and era 3 is rejected when the song carries only gender 2.
                    If mediaItemInfo.MediaItemRestrictions.ItemFollowedByAttributes.Where(Function(iNa) Not nextSongAttributes.Any(Function(a) iNa.AttributeType = a.AttributeType AndAlso iNa.AttributeNumber = a.AttributeNumber)).ToList.HasItems Then
                      foundNextLink = True
                    End If

                  End If

                End If

                ' The rejection stores the next song's media ID, or 0 when there is no next song.
                If foundNextLink Then
                  Dim aRejectedItem As New RejectedItem(chooseItemParams.StationId,
                    itemType,
                    mediaItemInfo.MediaId,
                    RuleBase.RuleNumberEnum.ItemFollowedByAttributesRestriction,
                    passNumber,
                    If(pNextSong Is Nothing, 0, pNextSong.MediaId))
                  aRejectedItem.LogReference = item.Reference
                  AddToRejectedItems(pRejectedItemsList, aRejectedItem)

                  If ___BRDebug.DebugMode >= Common6.DebugMode.All Then
                    ___BRDebug.Append2(Common6.DebugMode.All, $"Rejected {catItem.ToString} due to Item Attribute follow requirements")
                  End If

                  Continue For

                End If
              End If

            End If

            ' These restrictions are checked against the test time, not logDateTimeUtc, and their
            ' failures do not set the hard-reject flag.
            Dim aEmbargoRejectedItem = CheckItemDateTimeRestrictions(itemType, catItem, mediaItemInfo, testDateTimeUtc)

            If aEmbargoRejectedItem IsNot Nothing Then
              aEmbargoRejectedItem.PassNumber = passNumber
              aEmbargoRejectedItem.LogReference = item.Reference
              AddToRejectedItems(pRejectedItemsList, aEmbargoRejectedItem)

              If ___BRDebug.DebugMode >= Common6.DebugMode.All Then
                ___BRDebug.Append2(Common6.DebugMode.All, $"Rejected {catItem.ToString} on DateTime restrictions")
              End If

              'These are IGNORABLE RULES so next CategoryItem and not check Item Rules further.
              'This means we do not check to see if the same item rejected on any other rule that is yet to be checked.
              '(which may come back with a different FinalResult)
              Continue For
            End If

            'Check the release year range set by the clock.
            If schedulePlusMode Then
              ' UseItemAttribute leaves the year to the item's own attributes; otherwise the clock
              ' range applies, and a missing end year means the start year alone.
              If Not item.SchedulerSettings.StartYear Is Nothing AndAlso item.SchedulerSettings.StartYear <> ClockReleaseYearType.UseItemAttribute Then
                Dim releaseYearStart As Short = item.SchedulerSettings.StartYear.Value
                Dim releaseYearEnd As Short = item.SchedulerSettings.EndYear.GetValueOrDefault(releaseYearStart)
                ' A negative start takes the asked year from the parameters as a one-year range;
                ' without an asked year the start stays negative, and the next test then rejects
                ' every candidate.
                If releaseYearStart < 0 Then
                  If chooseItemParams?.SelectedAskedYear.HasValue Then
                    releaseYearStart = chooseItemParams.SelectedAskedYear.Value
                    releaseYearEnd = releaseYearStart
                  End If
                End If
                ' For example, a clock range of 1980 to 1989 rejects an item first released in
                ' 1975, and also one with no release year. The rejection is hard, so later passes
                ' skip the entry.
                If releaseYearStart <= 0 OrElse Not mediaItemInfo.FirstReleaseYear.HasValue OrElse Not IsInRange(mediaItemInfo.FirstReleaseYear.Value, releaseYearStart, releaseYearEnd) Then
                  catItem.AlreadyHardRejected = True
                  AddToRejectedItems(pRejectedItemsList,
                                     New RejectedItem(chooseItemParams.StationId, itemType, mediaItemInfo.MediaId, CType(If(itemType = MyriadItemTypes.Song, 70005, 30005), RuleBase.RuleNumberEnum), passNumber, mediaItemInfo.FirstReleaseYear))
                  If ___BRDebug.DebugMode >= Common6.DebugMode.All Then
                    ___BRDebug.Append2(Common6.DebugMode.All, $"Rejected {catItem.ToString} as doesn't match Clock Year ({releaseYearStart}-{releaseYearEnd}")
                  End If
                  'These are IGNORABLE RULES so next CategoryItem and not check Item Rules further.
                  Continue For
                End If
              End If
            End If

            'Finding out the ItemEnding type whether it is sweeper or end sponsor or false.
            If item.SchedulerSettings.EndingType <> MediaEndingEnum.UseItemAttribute Then
              ' When the clock asks for a specific ending, an item with any other ending is
              ' hard-rejected.
              If mediaItemInfo.Ending <> item.SchedulerSettings.EndingType Then
                catItem.AlreadyHardRejected = True
                AddToRejectedItems(pRejectedItemsList,
                                   New RejectedItem(chooseItemParams.StationId, itemType, mediaItemInfo.MediaId, CType(If(itemType = MyriadItemTypes.Song, 70009, 30009), RuleBase.RuleNumberEnum), passNumber, mediaItemInfo.Ending, item.SchedulerSettings.EndingType, Nothing))
                If ___BRDebug.DebugMode >= Common6.DebugMode.All Then
                  ___BRDebug.Append2(Common6.DebugMode.All, $"Rejected {catItem.ToString} as doesn't match Clock Ending type ({item.SchedulerSettings.EndingType}")
                End If
                Continue For
              End If
            End If

            'Added check for required attributes after restrictions. 
            Dim aReqdAttrRejectedItem As RejectedItem
            ' Uses the itemAttributes list built above, so the required attribute types depend on
            ' schedulePlusMode. A failure here is not a hard reject.
            aReqdAttrRejectedItem = CheckItemRequiredAttributes(item, catItem, mediaItemInfo, itemAttributes)
            If aReqdAttrRejectedItem IsNot Nothing Then
              aReqdAttrRejectedItem.PassNumber = passNumber
              aReqdAttrRejectedItem.LogReference = item.Reference
              AddToRejectedItems(pRejectedItemsList, aReqdAttrRejectedItem)

              If ___BRDebug.DebugMode >= Common6.DebugMode.All Then
                ___BRDebug.Append2(Common6.DebugMode.All, $"Rejected {catItem.ToString} on Required Attributes")
              End If
              Continue For
            End If

          End If

          ' The IDs are taken from the media or packet item actually being tried, and are used to
          ' update the histories on success.
          itemMediaId = mediaItemInfo.MediaId
          itemTitleId = mediaItemInfo.ItemTitleId
          itemArtistIds = mediaItemInfo.ArtistIds
          itemAlbumId = mediaItemInfo.AlbumId

          ' Reset for each candidate; with no rules to test it stays True and the candidate wins.
          passedChecks = True

          'Next we need to loop round the rules and actually test the item here. All tests must pass for a rule to pass.
          For ruleIndex = maxRuleCount_CategoryRules To 0 Step -1
            ' Rules are tested from the highest remaining index down, so the breakable rules,
            ' which sit at the end, are tested before the non-breakable ones. The first failure
            ' stops testing for this candidate.
            rule = currentRuleList.Item(ruleIndex)

            If rule IsNot Nothing Then
              ___BRDebug.Append($"Testing Item {catItem.ToString} against {rule.ToString} (RuleIndex {ruleIndex})", Common6.DebugMode.All, DebugIndent.None)

              ' Each case casts the rule to the type its check needs. A rule of the wrong class,
              ' or a rule number with no case here, is passed over and counts as passed.
              Select Case rule.RuleNumber
                Case Is = RuleBase.RuleNumberEnum.SongArtistSeparation,
               RuleBase.RuleNumberEnum.SongArtistAdjacentDaySeparation,
               RuleBase.RuleNumberEnum.SongArtistLastNextWeekdaySeparation,
               RuleBase.RuleNumberEnum.SongArtistLastNextWeekendSeparation,
               RuleBase.RuleNumberEnum.SongArtistNearestPlaySeparation
                  siScheduleItemArtistSeparationRule = TryCast(rule, SeparationRule)

                  If siScheduleItemArtistSeparationRule Is Nothing Then
                    Exit Select
                  Else

                    ' The check is given the rejected list and the pass number; only the
                    ' hard-reject flag is handled here.
                    passedChecks = Await CheckItemAgainstArtistHistoryAsync(siScheduleItemArtistSeparationRule, catItem, itemType, chooseItemParams, pRejectedItemsList, logDateTimeUtc, schedulePlusMode, passNumber)

                    If passedChecks = False Then
                      ' A failed non-breakable rule can never pass in a later pass, so the entry
                      ' is hard-rejected and not tested again.
                      If Not siScheduleItemArtistSeparationRule.IsBreakable Then
                        catItem.AlreadyHardRejected = True
                      End If
                      Exit For
                    End If
                  End If


                Case Is = RuleBase.RuleNumberEnum.SongArtistHourProtection,
               RuleBase.RuleNumberEnum.SongArtistAdjacentDayHourProtection,
               RuleBase.RuleNumberEnum.SongArtistLastNextWeekdayHourProtection,
               RuleBase.RuleNumberEnum.SongArtistLastNextWeekendHourProtection,
               RuleBase.RuleNumberEnum.SongArtistNearestPlayHourProtection,
               RuleBase.RuleNumberEnum.SongArtistDriveTimeHourProtection,
               RuleBase.RuleNumberEnum.SongArtistDriveTimeWeekdayHourProtection,
               RuleBase.RuleNumberEnum.SongArtistDriveTimeWeekendHourProtection

                  siScheduleItemArtistHourProtectionRule = TryCast(rule, HourProtectionRule)

                  If siScheduleItemArtistHourProtectionRule Is Nothing Then
                    Exit Select
                  Else

                    passedChecks = Await CheckItemAgainstHourProtectionAsync(siScheduleItemArtistHourProtectionRule, catItem, itemType, chooseItemParams, pRejectedItemsList, logDateTimeUtc, schedulePlusMode, passNumber)
                    If passedChecks = False Then
                      If Not siScheduleItemArtistHourProtectionRule.IsBreakable Then
                        catItem.AlreadyHardRejected = True
                      End If
                      Exit For
                    End If
                  End If


                Case Is = RuleBase.RuleNumberEnum.SongArtistGroupSeparation,
               RuleBase.RuleNumberEnum.SongArtistGroupAdjacentDaySeparation,
               RuleBase.RuleNumberEnum.SongArtistGroupLastNextWeekdaySeparation,
               RuleBase.RuleNumberEnum.SongArtistGroupLastNextWeekendSeparation,
               RuleBase.RuleNumberEnum.SongArtistGroupNearestPlaySeparation
                  ' Artist group separation is applied only when schedulePlusMode is set;
                  ' otherwise the rule counts as passed.
                  If Not schedulePlusMode Then
                    Exit Select
                  Else

                    siScheduleItemArtistGroupSeparationRule = TryCast(rule, SeparationRule)

                    If siScheduleItemArtistGroupSeparationRule Is Nothing Then
                      Exit Select
                    Else

                      passedChecks = Await CheckItemAgainstArtistGroupHistoryAsync(siScheduleItemArtistGroupSeparationRule, catItem, itemType, chooseItemParams, pRejectedItemsList, logDateTimeUtc, schedulePlusMode, passNumber)
                      If passedChecks = False Then
                        If Not siScheduleItemArtistGroupSeparationRule.IsBreakable Then
                          catItem.AlreadyHardRejected = True
                        End If
                        Exit For
                      End If

                    End If
                  End If

                Case Is = RuleBase.RuleNumberEnum.SongArtistGroupHourProtection,
               RuleBase.RuleNumberEnum.SongArtistGroupAdjacentDayHourProtection,
               RuleBase.RuleNumberEnum.SongArtistGroupLastNextWeekdayHourProtection,
               RuleBase.RuleNumberEnum.SongArtistGroupLastNextWeekendHourProtection,
               RuleBase.RuleNumberEnum.SongArtistGroupNearestPlayHourProtection,
               RuleBase.RuleNumberEnum.SongArtistGroupDriveTimeHourProtection,
               RuleBase.RuleNumberEnum.SongArtistGroupDriveTimeWeekdayHourProtection,
               RuleBase.RuleNumberEnum.SongArtistGroupDriveTimeWeekendHourProtection

                  siScheduleItemArtistGroupHourProtectionRule = TryCast(rule, HourProtectionRule)

                  If siScheduleItemArtistGroupHourProtectionRule Is Nothing Then
                    Exit Select
                  Else

                    passedChecks = Await CheckItemAgainstArtistGroupHourProtectionAsync(siScheduleItemArtistGroupHourProtectionRule, catItem, itemType, chooseItemParams, pRejectedItemsList, logDateTimeUtc, schedulePlusMode, passNumber)
                    If passedChecks = False Then
                      If Not siScheduleItemArtistGroupHourProtectionRule.IsBreakable Then
                        catItem.AlreadyHardRejected = True
                      End If
                      Exit For
                    End If
                  End If

                Case Is = RuleBase.RuleNumberEnum.LinkSeparation,
               RuleBase.RuleNumberEnum.LinkAdjacentDaySeparation,
               RuleBase.RuleNumberEnum.LinkLastNextWeekdaySeparation,
               RuleBase.RuleNumberEnum.LinkLastNextWeekendSeparation,
               RuleBase.RuleNumberEnum.LinkNearestPlaySeparation,
               RuleBase.RuleNumberEnum.SongSeparation,
               RuleBase.RuleNumberEnum.SongAdjacentDaySeparation,
               RuleBase.RuleNumberEnum.SongLastNextWeekdaySeparation,
               RuleBase.RuleNumberEnum.SongLastNextWeekendSeparation,
               RuleBase.RuleNumberEnum.SongNearestPlaySeparation,
               RuleBase.RuleNumberEnum.SongTitleSeparation,
               RuleBase.RuleNumberEnum.SongTitleAdjacentDaySeparation,
               RuleBase.RuleNumberEnum.SongTitleLastNextWeekdaySeparation,
               RuleBase.RuleNumberEnum.SongTitleLastNextWeekendSeparation,
               RuleBase.RuleNumberEnum.SongTitleNearestPlaySeparation,
               RuleBase.RuleNumberEnum.SongAlbumSeparation,
               RuleBase.RuleNumberEnum.SongAlbumAdjacentDaySeparation,
               RuleBase.RuleNumberEnum.SongAlbumLastNextWeekdaySeparation,
               RuleBase.RuleNumberEnum.SongAlbumLastNextWeekendSeparation,
               RuleBase.RuleNumberEnum.SongAlbumNearestPlaySeparation
                  siScheduleItemSeparationRule = TryCast(rule, SeparationRule)

                  If siScheduleItemSeparationRule Is Nothing Then
                    Exit Select
                  Else

                    passedChecks = Await CheckItemAgainstHistoryAsync(siScheduleItemSeparationRule, catItem, itemType, chooseItemParams, pRejectedItemsList, logDateTimeUtc, schedulePlusMode, passNumber)
                    If passedChecks = False Then
                      If Not siScheduleItemSeparationRule.IsBreakable Then
                        catItem.AlreadyHardRejected = True
                      End If
                      Exit For
                    End If

                  End If

                Case Is = RuleBase.RuleNumberEnum.LinkHourProtection,
               RuleBase.RuleNumberEnum.LinkAdjacentDayHourProtection,
               RuleBase.RuleNumberEnum.LinkLastNextWeekdayHourProtection,
               RuleBase.RuleNumberEnum.LinkLastNextWeekendHourProtection,
               RuleBase.RuleNumberEnum.LinkNearestPlayHourProtection,
               RuleBase.RuleNumberEnum.SongHourProtection,
               RuleBase.RuleNumberEnum.SongAdjacentDayHourProtection,
               RuleBase.RuleNumberEnum.SongLastNextWeekdayHourProtection,
               RuleBase.RuleNumberEnum.SongLastNextWeekendHourProtection,
               RuleBase.RuleNumberEnum.SongNearestPlayHourProtection,
               RuleBase.RuleNumberEnum.SongDriveTimeHourProtection,
               RuleBase.RuleNumberEnum.SongDriveTimeWeekdayHourProtection,
               RuleBase.RuleNumberEnum.SongDriveTimeWeekendHourProtection,
               RuleBase.RuleNumberEnum.SongTitleHourProtection,
               RuleBase.RuleNumberEnum.SongTitleAdjacentDayHourProtection,
               RuleBase.RuleNumberEnum.SongTitleLastNextWeekdayHourProtection,
               RuleBase.RuleNumberEnum.SongTitleLastNextWeekendHourProtection,
               RuleBase.RuleNumberEnum.SongTitleNearestPlayHourProtection,
               RuleBase.RuleNumberEnum.SongTitleDriveTimeHourProtection,
               RuleBase.RuleNumberEnum.SongTitleDriveTimeWeekdayHourProtection,
               RuleBase.RuleNumberEnum.SongTitleDriveTimeWeekendHourProtection
                  siScheduleItemHourProtectionRule = TryCast(rule, HourProtectionRule)

                  If siScheduleItemHourProtectionRule Is Nothing Then
                    Exit Select
                  Else

                    passedChecks = Await CheckItemAgainstHourProtectionAsync(siScheduleItemHourProtectionRule, catItem, itemType, chooseItemParams, pRejectedItemsList, logDateTimeUtc, schedulePlusMode, passNumber)
                    If passedChecks = False Then
                      If Not siScheduleItemHourProtectionRule.IsBreakable Then
                        catItem.AlreadyHardRejected = True
                      End If
                      Exit For
                    End If

                  End If

                Case Is = RuleBase.RuleNumberEnum.LinkTagMax,
               RuleBase.RuleNumberEnum.LinkEraMinMaxSep,
               RuleBase.RuleNumberEnum.LinkTypeMinMaxSep,
               RuleBase.RuleNumberEnum.LinkCharacteristicMinMaxSep,
               RuleBase.RuleNumberEnum.LinkGenderMinMaxSep,
               RuleBase.RuleNumberEnum.SongEraMinMaxSep,
               RuleBase.RuleNumberEnum.SongTypeMinMaxSep,
               RuleBase.RuleNumberEnum.SongCharacteristicMinMaxSep,
               RuleBase.RuleNumberEnum.SongGenderMinMaxSep,
               RuleBase.RuleNumberEnum.SongTagMax

                  ' Attribute goal checks compare the candidate against the previous-item
                  ' information and the next-item run counts gathered above. A failure is recorded
                  ' here with the pass number, and never sets the hard-reject flag, even for a
                  ' non-breakable rule.
                  Dim aRejectedItem As RejectedItem = CheckItemAttributeGoals(itemType, rule, currentRules, item, catItem, mediaItemInfo, lastAdjacentItemsInfo, adjacentItemsInfo, schedulePlusMode)

                  If aRejectedItem Is Nothing Then
                    Exit Select
                  Else
                    aRejectedItem.PassNumber = passNumber
                    If item IsNot Nothing Then aRejectedItem.LogReference = item.Reference
                    AddToRejectedItems(pRejectedItemsList, aRejectedItem)

                    If ___BRDebug.DebugMode >= Common6.DebugMode.All Then
                      ___BRDebug.Append2(Common6.DebugMode.All, $"Rejected {catItem.ToString} on AttributeGoals")
                    End If

                    'Dont continue the rest of the rule checks. Current item failed.
                    passedChecks = False
                    Exit For

                  End If

                Case Is = RuleBase.RuleNumberEnum.LinkCharacteristicFollow,
               RuleBase.RuleNumberEnum.LinkTypeFollow,
               RuleBase.RuleNumberEnum.LinkGenderFollow,
               RuleBase.RuleNumberEnum.LinkEraFollow,
               RuleBase.RuleNumberEnum.SongCharacteristicFollow,
               RuleBase.RuleNumberEnum.SongTypeFollow,
               RuleBase.RuleNumberEnum.SongGenderFollow,
               RuleBase.RuleNumberEnum.SongEraFollow

                  ' Follow goals use the same previous and next information. As with attribute
                  ' goals, a failure is recorded here but is not a hard reject.
                  Dim aRejectedItem As RejectedItem = CheckItemFollowGoals(itemType, rule, currentRules, item, catItem, mediaItemInfo, lastAdjacentItemsInfo, adjacentItemsInfo, schedulePlusMode)

                  If aRejectedItem Is Nothing Then
                    Exit Select
                  Else
                    aRejectedItem.PassNumber = passNumber
                    If item IsNot Nothing Then aRejectedItem.LogReference = item.Reference
                    AddToRejectedItems(pRejectedItemsList, aRejectedItem)

                    If ___BRDebug.DebugMode >= Common6.DebugMode.All Then
                      ___BRDebug.Append2(Common6.DebugMode.All, $"Rejected {catItem.ToString} on FollowGoals")
                    End If

                    'Dont continue the rest of the rule checks. Current item failed.
                    passedChecks = False
                    Exit For

                  End If

              End Select

            End If
          Next

          'Now if we make it out here and all checks passed, we have found a match.

          If passedChecks Then
            If ___BRDebug.DebugMode >= Common6.DebugMode.All Then
              ___BRDebug.Append2(Common6.DebugMode.All, $"Success for {catItem.ToString}")
            End If

            ' If the media item cannot be read, a given log item is left unfilled, but the scheduling
            ' steps below still run. Without a log item, the candidate is passed over.
            Dim schedulingItem As MediaItem = GetOrReadMediaItemFromCache(mediaItemInfo.MediaId, pChooseItemParams.AttributesStationId, pChooseItemParams.SilentMode)

            If Not schedulingItem Is Nothing Then
              If Not item Is Nothing Then
                ' Sweepers fill the existing log item with the sweeper chain type; everything else
                ' uses the songs chain type.
                playoutLog.FillExistingLogItemFromMediaItem(item, schedulingItem, If(schedulingItem.IsSweeper, MyriadLog.FillLogItemChainTypeEnum.sweeper_items, MyriadLog.FillLogItemChainTypeEnum.songs_adv))
              Else
                ' A new log item takes over the rejected list, so the result and the item share
                ' it.
                item = playoutLog.GetNewLogItemFromMediaItem(schedulingItem)
                If Not item Is Nothing Then item.RejectedItems = pRejectedItemsList
              End If
            End If

            ' Without a log item the candidate cannot be placed, so the next packet item or
            ' category entry is tried, and this candidate's times-tested count is not increased.
            If item Is Nothing Then Continue For

            'Have to check if the category got filled in by picked item against section in clock.
            With item
              ' Writes the clock category into the item when it differs, unless categoryNumber is
              ' -101, and refreshes the stored category description from the station attribute; a
              ' category of 0 gets no description lookup.
              If .Information(2) <> categoryNumber AndAlso categoryNumber <> -101 Then
                .Information(2) = categoryNumber
                If .Information(2) <> 0 Then
                  Dim pAttrib As StationAttribute = _ScheduleStorage.MyriadDatabase.GetStationAttribute(chooseItemParams.AttributesStationId,
                                                                                                       CType(.ItemType, MediaItemTypes),
                                                                                                       AttributeTypeInfo.AttributesTypeEnum.GeneralCategory,
                                                                                                       CInt(.Information(2)))

                  If pAttrib IsNot Nothing Then
                    .InformationString(2) = pAttrib.Description
                  End If
                End If
              End If
            End With

            catItem.MediaDeckItem?.HandleItemHasBeenSuccessfullyScheduled()

            ' Only the item the packet picked itself (the first scan) is marked played; an item
            ' found by digging further is not marked.
            If Not catItem.MediaPacket Is Nothing AndAlso nTimesScanned = 1 Then catItem.MediaPacket.MarkPacketItemPlayed(packetItemIndex)

            If mediaItemInfo.LinkedFutureMoves.HasItems = True Then

              For Each futureMove As FutureMoves.MediaItemFutureMove In mediaItemInfo.LinkedFutureMoves
                ' Only pending moves with a play count are considered. The count compared is the
                ' packet item's plays for packet items and the deck item's plays otherwise.
                If futureMove Is Nothing OrElse futureMove.Status <> FutureMoves.FutureMoveStatusEnum.Pending Then Continue For

                If futureMove.MovePlays.HasValue Then
                  Dim currentTimesPlayed As Integer = If(TypeOf mediaItemInfo Is SchedulingMediaPacketItemInfo, DirectCast(mediaItemInfo, SchedulingMediaPacketItemInfo).MediaPacketItem.CurTimesPlayed, catItem.MediaDeckItem.CurTimesPlayed)

                  ' For example, a move set for 5 plays runs once the count reaches 5 or more, and
                  ' is marked completed only if it succeeds.
                  If currentTimesPlayed >= futureMove.MovePlays.Value Then
                    Dim handleMoveResult As MyriadMedia.PerformMediaItemFutureMoveResult = Await _ScheduleStorage.MyriadDatabase.Media.PerformMediaItemFutureMoveAsync(futureMove)

                    If handleMoveResult.Success Then
                      futureMove.Status = FutureMoves.FutureMoveStatusEnum.Completed

                      'Handles a move that changes the category of the item.
                      If Not handleMoveResult.IsInCategory(playoutLog.AttributesStationId, categoryNumber) Then
                        'Remove item from list if not new category
                        If TypeOf mediaItemInfo Is SchedulingMediaPacketItemInfo Then
                          ' After a move that takes the item out of this category, the packet item
                          ' or the category entry is removed, so it is not offered again from this
                          ' list.
                          catItem.MediaPacket?.Items?.Remove(DirectCast(mediaItemInfo, SchedulingMediaPacketItemInfo))
                        Else
                          itemsInCat.Remove(catItem)
                        End If

                      End If

                    End If
                  End If
                End If
              Next
            End If

            'Move item further down the category according to its throw depth
            If itemsInCat.IndexOf(catItem) < itemsInCat.Count - 1 Then

              ' A throw depth of 100 sends the entry to the end of the list. The category
              ' attribute's own throw depth is used when it is positive, and the result is clamped
              ' to 1..100.
              Dim pThrowDepth As Integer = 100

              Dim throwAtt = mediaItemInfo.ItemAttributes.FirstOrDefault(Function(iA) iA.AttributeType = AttributeTypeInfo.AttributesTypeEnum.GeneralCategory AndAlso iA.AttributeNumber = categoryNumber)
              If Not throwAtt Is Nothing Then
                If throwAtt.ThrowDepth > 0 Then
                  pThrowDepth = throwAtt.ThrowDepth
                End If
              End If

              If pThrowDepth < 1 Then pThrowDepth = 100

              pThrowDepth = ToRange(pThrowDepth, 1, 100)

              ' The target index is the list count times the depth percentage, less one, and not
              ' below 0: 20 entries at depth 50 give index 9, and at depth 100 they give index 19.
              Dim positionsForItemInCategory As Long = (itemsInCat.Count * (pThrowDepth / 100) \ 1) - 1
              If positionsForItemInCategory < 0 Then positionsForItemInCategory = 0

              ' The deck position is set to 30 past that of the entry now at the target index, so
              ' the stored positions agree with the new list order.
              If Not catItem.MediaDeckItem Is Nothing AndAlso positionsForItemInCategory < itemsInCat.Count Then
                Dim nearestLessy As CategoryItem = itemsInCat(CInt(positionsForItemInCategory))
                If nearestLessy IsNot Nothing Then
                  ' When the entry at the target index is Nothing, the last entry's position plus
                  ' 30 is used, or 30 when no position is found.
                  catItem.MediaDeckItem.Position = nearestLessy.MediaDeckItem.Position + 30
                Else
                  catItem.MediaDeckItem.Position = (itemsInCat.LastOrDefault?.MediaDeckItem?.Position).GetValueOrDefault + 30
                End If

              End If

              ' Moves the entry within the list to the target index; a single-entry list is left
              ' as is.
              If itemsInCat.Count > 1 Then
                CloneObject.Move(itemsInCat, catItem, CInt(positionsForItemInCategory))
              End If

            End If

            ' Updates the previous-item information read by the goal checks in the next call, then
            ' records the pick in the histories at logDateTimeUtc so that later slots see it.
            StorePreviousItem(item)

            UpdateHistoriesWithScheduledItem(itemMediaId, logDateTimeUtc, itemTitleId, itemArtistIds, itemAlbumId)

            ___BRDebug.ExitMethod2(Common6.DebugMode.All, $"Returning {If(item Is Nothing, "Nothing", item.ToString)}")
            Return New ScheduleLogItemResult(item, pRejectedItemsList)

          End If

          ' Reached only when a rule failed; candidates rejected earlier by the clock checks skip
          ' this count.
          catItem.MediaDeckItem?.IncrementCurrentTimesTested()

        Next

      Next 'Next category item

      'Keep reiterating the pass through the list of rules which can be considered breakable until we have only looked at the
      'non-breakable ones. Each new pass drops the last breakable rule.
      If maxRuleCount_CategoryRules >= 0 AndAlso currentRuleList IsNot Nothing AndAlso currentRuleList(maxRuleCount_CategoryRules).IsBreakable Then
        ' After a failed pass, the highest rule is dropped only if it is breakable. Sorting put
        ' the non-breakable rules first, so with 6 rules of which 2 are non-breakable, passes run
        ' with 6, 5, 4, 3 and 2 rules. If all rules are breakable, a last pass runs with none.
        maxRuleCount_CategoryRules -= 1
        ' This test holds after every decrement, since the counter was at least 0 before it.
        If maxRuleCount_CategoryRules >= -1 Then GoTo Pass
      End If

Return1:

      ' On failure the slot's log item is still stored as the previous item, so the goal checks in
      ' the next call see it.
      If item IsNot Nothing Then
        StorePreviousItem(item)
      End If

      '***********************************
      'We CANNOT CHOOSE AN ITEM if we get here (we wd have returned it already).
      Dim pFailedItemInfo As New LogItem With {.ItemStatus = LogItemStatusEnum.Bad,
                                               .ItemType = itemType,
                                               .ActualLength = TimeSpan.Zero,
                                               .RejectedItems = pRejectedItemsList}
      ' The placeholder is a Bad item of the slot's type with zero length, and it carries the same
      ' rejected list as the result.
      ___BRDebug.ExitMethod2(Common6.DebugMode.All, "Failed to schedule an item")
      Return New ScheduleLogItemResult(pFailedItemInfo, pRejectedItemsList)

    End Function

#End Region

#End Region

  End Class

End Namespace
