Imports System.ComponentModel
Imports System.Runtime.CompilerServices

Imports GaldeLio.Common6
Imports GaldeLio.Directory6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6.Schedule.Rules
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadPublicData.Core
Imports GaldeLio.MyriadPublicData.Core.Messages

Namespace Schedule


Partial Public Class Scheduler
    Implements INotifyPropertyChanged

#Region "Category Item Attribute Checks"

    ''' <summary>
    ''' Returns the first rejection found for the candidate, or Nothing when it may be placed. As a
    ''' side effect, a rejection under a rule that cannot be broken marks selectedCatItem as hard
    ''' rejected.
    ''' </summary>
    Private Function CheckItemAttributeGoals(itemType As MyriadItemTypes, rule As RuleBase, currentRules As StationRules, item As LogItem, selectedCatItem As CategoryItem, selectedCatItemMediaInfo As MediaItemInfo, prevInfo As AdjacentItemsInfo, nextInfo As AdjacentItemsInfo, schedulePlusMode As Boolean) As RejectedItem

        ' Falls back to the category item's own media info when the caller passes none.
        If selectedCatItemMediaInfo Is Nothing Then selectedCatItemMediaInfo = selectedCatItem.MediaInfo

        Dim attributeTypeGoalsToCheck As New List(Of AttributeTypeInfo.AttributesTypeEnum)
        Select Case rule.RuleNumber
            Case RuleBase.RuleNumberEnum.LinkCharacteristicMinMaxSep, RuleBase.RuleNumberEnum.SongCharacteristicMinMaxSep
                attributeTypeGoalsToCheck.AddRange({
       AttributeTypeInfo.AttributesTypeEnum.Language,
       AttributeTypeInfo.AttributesTypeEnum.Style,
       AttributeTypeInfo.AttributesTypeEnum.MusicEra,
       AttributeTypeInfo.AttributesTypeEnum.Gender,
       AttributeTypeInfo.AttributesTypeEnum.Region
          })
            Case Else
                ' The attribute type is the hundreds part of the rule number. For example, rule
                ' 700512 gives 700512 Mod 10000 = 512, and 512 \ 100 = 5. This inverts the rule
                ' number built below, as long as the type is under 100.
                Dim attributeType As AttributeTypeInfo.AttributesTypeEnum = (rule.RuleNumber Mod 10000) \ 100
                ' Outside schedule plus mode the exact day, hour and time-of-day types are not
                ' checked, and the function returns Nothing.
                If schedulePlusMode = False AndAlso (attributeType = AttributeTypeInfo.AttributesTypeEnum.AllowsExactDayOfWeek Or attributeType = AttributeTypeInfo.AttributesTypeEnum.AllowsExactHour Or attributeType = AttributeTypeInfo.AttributesTypeEnum.AllowsExactTimeOfDay) Then Exit Function
                attributeTypeGoalsToCheck.Add(attributeType)
        End Select

        ' Every Return inside this loop leaves the whole function. A later attribute type is
        ' reached when a pass falls through to the bottom or moves on with Continue For.
        For Each attributeTypeToCheck In attributeTypeGoalsToCheck
            'All attributes (except attributes themselves and kill restrictions are based on the goals of the information)
            'For attributes put in the recent attributes list as well

            Select Case attributeTypeToCheck
                Case AttributeTypeInfo.AttributesTypeEnum.Language,
                AttributeTypeInfo.AttributesTypeEnum.Style,
                AttributeTypeInfo.AttributesTypeEnum.MusicEra,
                AttributeTypeInfo.AttributesTypeEnum.Gender,
                AttributeTypeInfo.AttributesTypeEnum.Region

                    ' For these types, once the log item has a scheduled attribute of this type,
                    ' no further goal is checked for it.
                    If Not item Is Nothing AndAlso item.SchedulerSettings.GetFirstScheduledAttribute(attributeTypeToCheck) > 0 Then
                        'One of this attribute type has already been added--we don't check one again until all attributes in the categories got one
                        Continue For
                    End If
                Case AttributeTypeInfo.AttributesTypeEnum.Tags
                    'Tags are checked per tag below
                Case Else
                    ' Information is read at one past the attribute type value.
                    If Not item Is Nothing AndAlso item.Information(1 + attributeTypeToCheck) > 0 Then
                        Return Nothing
                    End If
            End Select

            ' Every attribute of the checked type must be a SimpleItemAttribute, or DirectCast
            ' throws. ToList never returns Nothing, so only the count matters below.
            Dim cachedAttributes = selectedCatItemMediaInfo.ItemAttributes.Where(Function(a) a.AttributeType = attributeTypeToCheck).Select(Function(a) DirectCast(a, SimpleItemAttribute).AttributeNumber).ToList
            If cachedAttributes Is Nothing OrElse cachedAttributes.Count = 0 Then
                'No attributes in this category of this type...move on to the next one
                Continue For
            End If

            ' A missing rule set or missing settings also yields Nothing here, which means no
            ' restriction.
            Dim attributeCriteria As Dictionary(Of Integer, PerAttributeCriteria) = currentRules?.Settings?.GetAttributeTypeCriteria(itemType, attributeTypeToCheck)
            If attributeCriteria Is Nothing Then
                'this is normal...just don't have any rules for this type/attribute...such as kill restrictions
                'NOTE: THIS MENAS IF NO ATTRIBUTE CRITERIA THERE AREN'T ANY RESTRICTIONS ON THIS ATTRIBUTE
                Continue For
            End If

            'Lets put together the goals we will be checking against and put them in a dictionary (priority in category #. goal)
            Dim goalsToCheck As New Dictionary(Of Integer, PerAttributeCriteria)
            For Each desiredAttributeNumber In cachedAttributes
                Dim goal As PerAttributeCriteria = Nothing
                ' Attribute numbers of 0 or below, and numbers without criteria, are dropped. A
                ' duplicate number is kept once.
                If desiredAttributeNumber > 0 AndAlso attributeCriteria.TryGetValue(desiredAttributeNumber, goal) Then
                    If Not goalsToCheck.ContainsKey(desiredAttributeNumber) Then goalsToCheck.Add(desiredAttributeNumber, goal)
                End If
            Next

            ' Tags without prevInfo skip this per-tag pass and go on to the weight check.
            If Not prevInfo Is Nothing AndAlso attributeTypeToCheck = AttributeTypeInfo.AttributesTypeEnum.Tags Then
                'If we are checking tags, then check for each tag in goals individually
                For Each goalItem In goalsToCheck
                    ' TagsInARow must return an entry for each goal tag, because Count is read
                    ' without a Nothing check.
                    Dim prevTagInfo As AdjacentItemAttributeInfo = prevInfo.TagsInARow(goalItem.Key)
                    Dim nextTagInfo As AdjacentItemAttributeInfo = If(nextInfo Is Nothing, Nothing, nextInfo.TagsInARow(goalItem.Key))
                    Dim countOfTagInARow As Integer = 0
                    ' Example: 2 tagged before, this item, and 1 after gives 4, which a MaxInRow
                    ' of 3 rejects.
                    If prevTagInfo.Count > 0 Then countOfTagInARow += prevTagInfo.Count
                    '1 for the # five songs..this song...
                    countOfTagInARow += 1
                    '...and the # five songs
                    If nextTagInfo IsNot Nothing AndAlso nextTagInfo.Count > 0 Then countOfTagInARow += nextTagInfo.Count

                    ' A MaxInRow of 0 means no limit.
                    If goalItem.Value.MaxInRow > 0 AndAlso countOfTagInARow > goalItem.Value.MaxInRow Then
                        'Too many in a row...
                        If Not rule.IsBreakable Then selectedCatItem.AlreadyHardRejected = True
                        ' Item types other than Link and Song leave the rule number at 0.
                        Dim ruleNumber As RuleBase.RuleNumberEnum
                        Select Case itemType
                            Case MyriadItemTypes.Link : ruleNumber = RuleBase.RuleNumberEnum.LinkTagMax
                            Case MyriadItemTypes.Song : ruleNumber = RuleBase.RuleNumberEnum.SongTagMax
                        End Select
                        ' The tag number goes into the rejection so the caller can see which tag
                        ' failed.
                        Dim reason As New RejectedItem(_StationId, itemType, selectedCatItemMediaInfo.MediaId, ruleNumber, 0, goalItem.Key) With {.RuleReason = RejectedItem.RuleReasonEnum.AttributeCriteriaMaxInARow}
                        Return reason
                    End If
                Next
                Return Nothing
            End If

            'Get the goals not marked as milestone by category
            Dim goalNotMarkedAsMileStone = goalsToCheck.FirstOrDefault(Function(c) c.Value.Weighting = 0)
            If goalNotMarkedAsMileStone.Key > 0 Then
                'We found an attribtue without that has no weight (only max in a row) (Nothing should happen, as we have to fill it eventually)
                'this category is now hard rejected if not breakable
                If Not rule.IsBreakable Then selectedCatItem.AlreadyHardRejected = True
                Dim ruleNumber As RuleBase.RuleNumberEnum
                Select Case itemType
                    Case MyriadItemTypes.Link : ruleNumber = CType(300000, RuleBase.RuleNumberEnum)
                    Case MyriadItemTypes.Song : ruleNumber = CType(700000, RuleBase.RuleNumberEnum)
                End Select

                Select Case rule.RuleNumber
                    Case RuleBase.RuleNumberEnum.LinkCharacteristicMinMaxSep,
                        RuleBase.RuleNumberEnum.SongCharacteristicMinMaxSep
                        ' The code used for the rejection is base + type * 100 + 12. For a song of
                        ' attribute type 5 that is 700000 + 500 + 12 = 700512. Both branches add
                        ' the same offset, so the code does not depend on which rule triggered the
                        ' check.
                        ruleNumber += (attributeTypeToCheck * 100) + 10 + 2
                    Case Else
                        ruleNumber += (attributeTypeToCheck * 100) + 10 + 2
                End Select

                Dim reason As New RejectedItem(_StationId, itemType, selectedCatItemMediaInfo.MediaId, ruleNumber, 0, goalNotMarkedAsMileStone.Key) With {.RuleReason = RejectedItem.RuleReasonEnum.AttributeCriteriaAllMilestonesWithNoWeight}
                Return reason

            End If

            ' Without prevInfo only the checks above apply.
            If prevInfo Is Nothing Then
                'We are not checking in a row
                'This is pretty normal....should only happen when called by GetRejectedCategoryItemList
                Return Nothing
            End If

            ' AttributeInARow must return an entry, because its members are read without a Nothing
            ' check.
            Dim attributeInARow As AdjacentItemAttributeInfo = prevInfo.AttributeInARow(attributeTypeToCheck)
            Dim lastAttributeNumber As Integer = attributeInARow.AttributeNumber

            Dim nextAttributeInARow As AdjacentItemAttributeInfo = If(nextInfo Is Nothing, Nothing, nextInfo.AttributeInARow(attributeTypeToCheck))
            ' 0 stands for no following item, so it never matches a real attribute number.
            Dim nextAttributeNumber As Integer = If(nextAttributeInARow Is Nothing, 0, nextAttributeInARow.AttributeNumber)

            Dim lastAttributeGoalsInfo As PerAttributeCriteria = Nothing
            If lastAttributeNumber > 0 AndAlso attributeCriteria.TryGetValue(lastAttributeNumber, lastAttributeGoalsInfo) Then
                'Schedule plus allows this to occur (it should adjust the next items).

                If cachedAttributes.Contains(lastAttributeNumber) Then
                    ' The previous run has not yet reached its minimum, so continuing it is
                    ' accepted without a max check.
                    If lastAttributeGoalsInfo.MinInRow > 0 AndAlso attributeInARow.Count < lastAttributeGoalsInfo.MinInRow Then
                        'Don't check a min if the previous one is "kill"
                        'Notice this is more a reason for the category item to get rejected in a group
                        Return Nothing
                    Else
                        Dim countOfAttributeInARow As Integer = 0
                        If attributeInARow.Count > 0 Then countOfAttributeInARow += attributeInARow.Count
                        '1 for the # five songs..this song...
                        countOfAttributeInARow += 1
                        ' When nextAttributeNumber equals lastAttributeNumber it is above 0, so
                        ' nextAttributeInARow is not Nothing here. Example: previous run 3, this
                        ' item, next run 1 gives 5, and a MaxInRow of 4 rejects.
                        If nextAttributeNumber = lastAttributeNumber AndAlso nextAttributeInARow.Count > 0 Then
                            '...and the # five songs
                            countOfAttributeInARow += nextAttributeInARow.Count
                        End If

                        If lastAttributeGoalsInfo.MaxInRow > 0 AndAlso countOfAttributeInARow > lastAttributeGoalsInfo.MaxInRow Then
                            'This enforcement is done in the pick arts...but that is a different box--not the previous art

                            'this category is now hard rejected if not breakable
                            If Not rule.IsBreakable Then selectedCatItem.AlreadyHardRejected = True

                            Dim ruleNumber As RuleBase.RuleNumberEnum
                            Select Case itemType
                                Case MyriadItemTypes.Link : ruleNumber = CType(300000, RuleBase.RuleNumberEnum)
                                Case MyriadItemTypes.Song : ruleNumber = CType(700000, RuleBase.RuleNumberEnum)
                            End Select

                            Select Case rule.RuleNumber
                                Case RuleBase.RuleNumberEnum.LinkCharacteristicMinMaxSep,
                                    RuleBase.RuleNumberEnum.SongCharacteristicMinMaxSep
                                    ruleNumber += (attributeTypeToCheck * 100) + 10 + 2
                                Case Else
                                    ruleNumber += (attributeTypeToCheck * 100) + 10 + 2
                            End Select

                            Dim reason As New RejectedItem(_StationId, itemType, selectedCatItemMediaInfo.MediaId, ruleNumber, 0, lastAttributeNumber) With {.RuleReason = RejectedItem.RuleReasonEnum.AttributeCriteriaMaxInARow}
                            Return reason
                        End If
                    End If
                    ' When the candidate continues the previous item's attribute, the next-item
                    ' and separation checks are never reached.
                    Return Nothing
                Else
                    'We are above the goal that is being used, so skip this one

                    If lastAttributeGoalsInfo.MinInRow > 0 AndAlso attributeInARow.Count < lastAttributeGoalsInfo.MinInRow Then
                        'Don't check a min if the previous one is "kill"
                        'Notice this is more a reason for the category item to get rejected in a group

                        'this category is now hard rejected if not breakable
                        If Not rule.IsBreakable Then selectedCatItem.AlreadyHardRejected = True

                        ' Here the candidate lacks the previous attribute while that run is still
                        ' under its MinInRow, so placing it would cut the run short.
                        Dim ruleNumber As RuleBase.RuleNumberEnum
                        Select Case itemType
                            Case MyriadItemTypes.Link : ruleNumber = CType(300000, RuleBase.RuleNumberEnum)
                            Case MyriadItemTypes.Song : ruleNumber = CType(700000, RuleBase.RuleNumberEnum)
                        End Select

                        Select Case rule.RuleNumber
                            Case RuleBase.RuleNumberEnum.LinkCharacteristicMinMaxSep,
                                 RuleBase.RuleNumberEnum.SongCharacteristicMinMaxSep
                                ruleNumber += (attributeTypeToCheck * 100) + 10 + 2
                            Case Else
                                ruleNumber += (attributeTypeToCheck * 100) + 10 + 2
                        End Select

                        Dim reason As New RejectedItem(_StationId, itemType, selectedCatItemMediaInfo.MediaId, ruleNumber, 0, lastAttributeNumber) With {.RuleReason = RejectedItem.RuleReasonEnum.AttributeCriteriaMinInARow}
                        Return reason
                    End If
                End If
            End If

            Dim nextAttributeGoalsInfo As PerAttributeCriteria = Nothing
            ' Reached only when the candidate does not continue a limited previous run. The run
            ' ahead is then counted as the next run plus this item, without the previous run.
            If nextAttributeNumber > 0 AndAlso attributeCriteria.TryGetValue(nextAttributeNumber, nextAttributeGoalsInfo) AndAlso cachedAttributes.Contains(nextAttributeNumber) Then

                'Schedule plus allows this to occur (it should adjust the next items).

                'NOTE: MinInRow is ignored for next tracks...it is only checked so many spots ahead if a "-"
                Dim countOfAttributeInARow As Integer = 0
                ' A count of 0 or below adds nothing, so this item alone counts as 1.
                If nextAttributeInARow.Count > 0 Then countOfAttributeInARow += nextAttributeInARow.Count
                '1 for the # five songs..this song...
                countOfAttributeInARow += 1
                If nextAttributeGoalsInfo.MaxInRow > 0 AndAlso countOfAttributeInARow > nextAttributeGoalsInfo.MaxInRow Then
                    'reject for Max in row ahead
                    'this category is now hard rejected if not breakable
                    If Not rule.IsBreakable Then selectedCatItem.AlreadyHardRejected = True

                    Dim ruleNumber As RuleBase.RuleNumberEnum
                    Select Case itemType
                        Case MyriadItemTypes.Link : ruleNumber = CType(300000, RuleBase.RuleNumberEnum)
                        Case MyriadItemTypes.Song : ruleNumber = CType(700000, RuleBase.RuleNumberEnum)
                    End Select

                    Select Case rule.RuleNumber
                        Case RuleBase.RuleNumberEnum.LinkCharacteristicMinMaxSep,
                            RuleBase.RuleNumberEnum.SongCharacteristicMinMaxSep
                            ruleNumber += (attributeTypeToCheck * 100) + 10 + 2
                        Case Else
                            ruleNumber += (attributeTypeToCheck * 100) + 10 + 2
                    End Select

                    Dim reason As New RejectedItem(_StationId, itemType, selectedCatItemMediaInfo.MediaId, ruleNumber, 0, nextAttributeNumber) With {.RuleReason = RejectedItem.RuleReasonEnum.AttributeCriteriaMaxInARow}
                    Return reason
                End If

                ' Once the next attribute is one the candidate carries, separation is not checked,
                ' whether or not the max was hit.
                Return Nothing
            End If

            ' Separation is enforced only in schedule plus mode.
            If schedulePlusMode Then

                ' AttributeSeparation must not return Nothing for the previous items. For the next
                ' items, Nothing is allowed and skips that side.
                Dim attributeTypeLastAttributeSeparationInfo = prevInfo.AttributeSeparation(attributeTypeToCheck)
                Dim attributeTypeNextAttributeSeparationInfo = If(nextInfo Is Nothing, Nothing, nextInfo.AttributeSeparation(attributeTypeToCheck))

                For Each goalItem In goalsToCheck
                    Dim desiredAttributeNumber = goalItem.Key

                    If desiredAttributeNumber > 0 Then
                        'NOTE: For Separation, we look ahead for the MinInRow just in case we accidently play more than the MinInRow values (which will normally happen)
                        Dim lastCategorySeparationInfo As AdjacentItemAttributeInfo = Nothing
                        ' Only a count from 1 to Separation - 1 rejects. A count of 0 is ignored,
                        ' and a Separation of 0 never rejects. Example: Separation 4 with a count
                        ' of 2 rejects.
                        If attributeTypeLastAttributeSeparationInfo.TryGetValue(desiredAttributeNumber, lastCategorySeparationInfo) AndAlso
                            lastCategorySeparationInfo.Count > 0 AndAlso lastCategorySeparationInfo.Count < goalItem.Value.Separation Then
                            '    <NOTE: Enforced only on attribues that came previously (category items earlier in list.)

                            'this category is now hard rejected if not breakable
                            If Not rule.IsBreakable Then selectedCatItem.AlreadyHardRejected = True

                            Dim ruleNumber As RuleBase.RuleNumberEnum
                            Select Case itemType
                                Case MyriadItemTypes.Link : ruleNumber = CType(300000, RuleBase.RuleNumberEnum)
                                Case MyriadItemTypes.Song : ruleNumber = CType(700000, RuleBase.RuleNumberEnum)
                            End Select

                            Select Case rule.RuleNumber
                                Case RuleBase.RuleNumberEnum.LinkCharacteristicMinMaxSep,
                                    RuleBase.RuleNumberEnum.SongCharacteristicMinMaxSep
                                    ruleNumber += (attributeTypeToCheck * 100) + 10 + 2
                                Case Else
                                    ruleNumber += (attributeTypeToCheck * 100) + 10 + 2
                            End Select

                            Dim reason As New RejectedItem(_StationId, itemType, selectedCatItemMediaInfo.MediaId, ruleNumber, 0, desiredAttributeNumber, lastCategorySeparationInfo.Count, Nothing) With {.RuleReason = RejectedItem.RuleReasonEnum.AttributeCriteriaMinInSeparation}
                            Return reason
                        Else
                            Dim nextCategorySeparationInfo As AdjacentItemAttributeInfo = Nothing
                            ' The same separation test is applied to the items that follow the
                            ' slot.
                            If attributeTypeNextAttributeSeparationInfo IsNot Nothing AndAlso attributeTypeNextAttributeSeparationInfo.TryGetValue(desiredAttributeNumber, nextCategorySeparationInfo) AndAlso
                                nextCategorySeparationInfo.Count > 0 AndAlso nextCategorySeparationInfo.Count < goalItem.Value.Separation Then
                                'Schedule plus allows this to occur (it should adjust the next items).
                                'NOTE: MinInRow is ignored for next tracks...it is only checked so many spots ahead if a "-"
                                'this category is now hard rejected if not breakable
                                If Not rule.IsBreakable Then selectedCatItem.AlreadyHardRejected = True

                                Dim ruleNumber As RuleBase.RuleNumberEnum
                                Select Case itemType
                                    Case MyriadItemTypes.Link : ruleNumber = CType(300000, RuleBase.RuleNumberEnum)
                                    Case MyriadItemTypes.Song : ruleNumber = CType(700000, RuleBase.RuleNumberEnum)
                                End Select

                                ' Both branches add the same offset, so the rule tested here does
                                ' not change the code.
                                Select Case rule.RuleNumber
                                    Case RuleBase.RuleNumberEnum.LinkCharacteristicFollow,
                                        RuleBase.RuleNumberEnum.SongCharacteristicFollow
                                        ruleNumber += (attributeTypeToCheck * 100) + 10 + 2
                                    Case Else
                                        ruleNumber += (attributeTypeToCheck * 100) + 10 + 2
                                End Select

                                Dim reason As New RejectedItem(_StationId, itemType, selectedCatItemMediaInfo.MediaId, ruleNumber, 0, desiredAttributeNumber, nextCategorySeparationInfo.Count, Nothing) With {.RuleReason = RejectedItem.RuleReasonEnum.AttributeCriteriaMinInSeparation}
                                Return reason
                            End If
                        End If
                    End If
                Next


            End If

        Next
        ' Reached when no attribute type produced a rejection.
        Return Nothing
    End Function

#End Region


End Class


End Namespace
