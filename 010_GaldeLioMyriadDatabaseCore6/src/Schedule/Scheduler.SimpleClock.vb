Imports System.Data.SqlClient
Imports System.Threading

Imports GaldeLio.Common6
Imports GaldeLio.Common6.UI
Imports GaldeLio.Directory6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadPublicData.Core
Imports GaldeLio.MyriadMediaEngineCore6.AttributeTypeInfo
Imports GaldeLio.MyriadDatabaseCore6.Schedule.Rules
Imports System.IO.IsolatedStorage

Namespace Schedule
Partial Public Class Scheduler
    Implements ComponentModel.INotifyPropertyChanged

#Region "Main Log Choose Method For Simple Playlist"
    Private Async Function ChooseSimpleClockItemsAsync(ByVal params As ChooseClockItemsParams,
                                               ByVal runningDuration As TimeSpan, ByVal ct As CancellationToken) As Task(Of Boolean)
        ___BRDebug.EnterMethod2(DebugMode.Method, $"Clock: {params?.ChooseItemParams?.Clock?.ClockName}, Duration:{runningDuration.ToString}")

        With params

            'select the required clock
            Dim settings As ClockSettings = .ChooseItemParams.Clock.Settings

            ' One Random is shared by all category choices in this call.
            Dim random As New Random
            Dim itemCounter As Integer = 0

            ' Rules are checked against projected air time. This starts at the separation time and
            ' moves on by each item's length as items are added.
            Dim currentTimeForRules As Date = .ChooseItemParams.DateTimeUtcToSeparateFrom

            Dim currentDefaultRules As StationRules = _DefaultStationRules
            ' Active rules are fetched once per clock and then used for every item chosen in this
            ' loop.
            Dim activeStationRules = Await GetActiveStationRulesAsync(params.ChooseItemParams.Clock)

            'attempt to choose other items until time is up
            Do Until runningDuration > settings.MinimumDuration Or .LogItems.Count >= 10000

                ' Items already added stay in LogItems when cancelling. The False result tells the
                ' caller the clock was not completed.
                If ct.IsCancellationRequested Then
                    ___BRDebug.ExitMethod2(DebugMode.Method, "Cancelled during simple clock item choice")
                    Return False
                End If

                If .ChooseItemParams.ChooseItemsProgress IsNot Nothing Then
                    ' Progress stays at 95 or below, since the loop only runs while
                    ' runningDuration is not above the minimum. For example, 1800 s of a 3600 s
                    ' minimum gives 47.5. Math.Max stops a division by zero when the minimum is
                    ' zero.
                    .ChooseItemParams.ChooseItemsProgress.Progress =
                        95 * (runningDuration.TotalSeconds / Math.Max(1, settings.MinimumDuration.TotalSeconds))
                End If

                '*** This part picks a link item and schedules it directly from here in the code
                '***    This could be re-arranged to fit in with picking Song items used below
                '***    However if this is kept separate, then the two sections could be modified
                '***         to pick multiple items if required
                '***     Possibly only a single link will ever be played at this point
                '***         So no merit in picking multiple

                ' "UseAutoAddLinkInterval" is held in the database
                If settings.UseAutoAddLinkInterval And itemCounter >= settings.AutoAddLinkInterval Then

                    '> If there are link slots to the clock, then schedule at least one link item
                    '*** Currently we do not support any more than one link scheduled following playback
                    '    of a song item - This could be change to be as many links as required provided
                    '    they have a BoundItemPosition of zero and would fit into the homogeneous period
                    '    in terms of timing
                    '(But we could only do this if there was no relay line feed)
                    If .LinkSlots.Count > 0 Then

                        ___BRDebug.Append($"Inserting Link after {itemCounter} items", DebugMode.Method)

                        'Select category
                        Dim categoryId As Integer = ChooseCategory(MyriadItemTypes.Link, .LinkSlots,
                                                                             currentDefaultRules, random)

                        If .AllLinkItemsPerCategory.ContainsKey(categoryId) Then

                            Dim allItemsInCategory As List(Of CategoryItem) = .AllLinkItemsPerCategory(categoryId)

                            If params.ChooseItemParams.ChooseItemsProgress IsNot Nothing Then
                                ' The caption falls back to the numeric category id when the
                                ' station has no matching attribute.
                                Dim categoryCaption As String = categoryId.ToString
                                Dim attribute As StationAttribute =
                                    _ScheduleStorage.MyriadDatabase.GetStationAttribute(params.ChooseItemParams.AttributesStationId, MediaItemTypes.Link,
                                                                             AttributesTypeEnum.Category, categoryId)
                                If attribute IsNot Nothing Then
                                    categoryCaption = attribute.Description
                                End If
                                params.ChooseItemParams.ChooseItemsProgress.Caption =
                                    String.Format(My.Resources.DatabaseResources.Choosing0ItemEllipsisText,
                                                   categoryCaption)
                            End If

                            ' result.LogItem may be Nothing, in which case nothing is added.
                            Dim result = Await ScheduleLogItemAsync(params.ChooseItemParams, params.PlayoutLog, .LogItems,
                                 params.SchedulePlusMode, currentTimeForRules,
                                 MyriadItemTypes.Link, categoryId, allItemsInCategory, activeStationRules, Nothing)

                            'check the UI can handle the link
                            Dim clip As LogItem = result.LogItem
                            ' A Bad or missing link is dropped without a placeholder, and no time
                            ' is counted for it.
                            If clip IsNot Nothing _
       AndAlso clip.ItemStatus <> LogItemStatusEnum.Bad Then

                                .LogItems.Add(clip)
                                runningDuration += clip.EffectiveMainLength
                                currentTimeForRules = currentTimeForRules + clip.EffectiveMainLength

                                'did the clip have an associated item?
                                If clip.MediaItem?.HasBoundItem = True _
                                AndAlso Not (params.ChooseItemParams.ForceAllRulesToBeBreakable) Then

                                    'retrieve a clip of the associated item 
                                    Dim subLogItem As LogItem = params.PlayoutLog.GetNewLogItemFromMediaId(clip.MediaItem.BoundItemMediaId)

                                    If subLogItem IsNot Nothing Then
                                        subLogItem.SaveNeeded = True

                                        'determine where to put the item. Start/End or after the clip
                                        Dim logIndex As Integer = .LogItems.IndexOf(clip)
                                        ' A BoundItemPosition of -1 puts the bound item before the
                                        ' link; any other value puts it straight after. Its length
                                        ' also counts towards the clock.
                                        If clip.MediaItem.BoundItemPosition = -1 Then
                                            .LogItems.Insert(logIndex, subLogItem)
                                        Else
                                            .LogItems.Insert(logIndex + 1, subLogItem)
                                        End If
                                        runningDuration += subLogItem.EffectiveMainLength
                                        currentTimeForRules = currentTimeForRules + subLogItem.EffectiveMainLength
                                    End If
                                End If

                            End If

                        End If


                    End If

                    ' The counter resets whether or not a link was placed, including when there
                    ' are no link slots or the category has no items. Links are therefore
                    ' attempted at most once per interval.
                    itemCounter = 0
                End If

                '*** End of Link Code ***

                'Choose a song
                If .SongSlots.Count > 0 Then
                    Dim nextCategoryId As Integer
                    nextCategoryId = ChooseCategory(MyriadItemTypes.Song, .SongSlots, currentDefaultRules, random)
                    ' When the chosen category is 0 and all rules may be broken, a slot is picked
                    ' at random instead. Random.Next excludes the upper bound, so the index is
                    ' always in range.
                    If nextCategoryId = 0 AndAlso params.ChooseItemParams.ForceAllRulesToBeBreakable AndAlso
                    .SongSlots.Count > 0 Then
                        'select replacement song in case some of the slots in the clock have been suppressed (category=0)

                        Dim ind As Integer = random.Next(0, .SongSlots.Count)
                        nextCategoryId = .SongSlots(ind)

                    End If

                    ___BRDebug.Append($"Choosing for Category '{nextCategoryId}'", DebugMode.Verbose)

                    If .AllSongItemsPerCategory.ContainsKey(nextCategoryId) Then

                        Dim allItemsInCategory As List(Of CategoryItem) = .AllSongItemsPerCategory(nextCategoryId)

                        If params.ChooseItemParams.ChooseItemsProgress IsNot Nothing Then
                            Dim categoryCaption As String = nextCategoryId.ToString
                            Dim attribute As StationAttribute =
                                _ScheduleStorage.MyriadDatabase.GetStationAttribute(params.ChooseItemParams.AttributesStationId, MediaItemTypes.Song,
                                                                         AttributesTypeEnum.Category, nextCategoryId)
                            If attribute IsNot Nothing Then
                                categoryCaption = attribute.Description
                            End If
                            params.ChooseItemParams.ChooseItemsProgress.Caption =
                                String.Format(My.Resources.DatabaseResources.Choosing0ItemEllipsisText,
                                               categoryCaption)
                        End If

                        Dim result = Await ScheduleLogItemAsync(params.ChooseItemParams, params.PlayoutLog, .LogItems,
                             params.SchedulePlusMode, currentTimeForRules,
                             MyriadItemTypes.Song, nextCategoryId, allItemsInCategory, activeStationRules, Nothing)

                        'check the UI can handle the song
                        Dim clip As LogItem = result.LogItem
                        If clip IsNot Nothing Then

                            ' A Bad result still goes into the log as a placeholder. It is counted
                            ' at the category's average length, or 3.5 minutes when there is no
                            ' weighting or the average is zero or less, so the clock still fills.
                            ' Its slots are not reduced.
                            If clip.ItemStatus = LogItemStatusEnum.Bad Then
                                'create a 'dummy' record for the song.
                                Dim defaultSongLength As TimeSpan
                                ' The weighting may be Nothing, which leaves defaultSongLength at
                                ' zero so the fallback below applies.
                                Dim categoryWeight = .ChooseItemParams.Clock.Settings.GetCategoryWeighting(MediaItemTypes.Song, nextCategoryId)
                                If categoryWeight IsNot Nothing Then
                                    defaultSongLength = categoryWeight.AverageLength
                                End If
                                If defaultSongLength <= TimeSpan.Zero Then defaultSongLength = TimeSpan.FromMinutes(3.5)

                                ' write log item
                                .LogItems.Add(clip)
                                runningDuration += defaultSongLength
                                currentTimeForRules = currentTimeForRules + defaultSongLength
                                itemCounter += 1
                                ' Continue Do skips the shared increment further down, which is
                                ' why itemCounter is bumped just above.
                                Continue Do
                            Else
                                .LogItems.Add(clip)

                                'did the clip have an associated item?
                                If clip.MediaItem?.HasBoundItem = True _
                                AndAlso Not (params.ChooseItemParams.ForceAllRulesToBeBreakable) Then

                                    'retrieve a clip of the associated item
                                    Dim subLogItem As LogItem = params.PlayoutLog.GetNewLogItemFromMediaId(clip.MediaItem.BoundItemMediaId)

                                    If subLogItem IsNot Nothing Then
                                        subLogItem.SaveNeeded = True

                                        'determine where to put the item. Start/End or after the clip
                                        Dim logIndex As Integer = .LogItems.IndexOf(clip)
                                        ' A BoundItemPosition of -1 puts the bound item before the
                                        ' song; any other value puts it after. IndexOf finds the
                                        ' song that was just added.
                                        If clip.MediaItem.BoundItemPosition = -1 Then
                                            .LogItems.Insert(logIndex, subLogItem)
                                        Else
                                            .LogItems.Insert(logIndex + 1, subLogItem)
                                        End If
                                        runningDuration += subLogItem.EffectiveMainLength
                                        currentTimeForRules = currentTimeForRules + subLogItem.EffectiveMainLength
                                    End If
                                End If

                                ' The song's own length is added after any bound item's length, so
                                ' both count towards the minimum.
                                runningDuration += clip.EffectiveMainLength
                                currentTimeForRules = currentTimeForRules + clip.EffectiveMainLength

                                'Remove the category from the slots in this clock
                                'When only one is left the category will no longer be allowed and everything should finish ok
                                'Reduce the amount depending on how long the item is
                                Dim defaultBlocks As Integer = ModGeneral.Max(Math.Floor(clip.EffectiveMainLength.TotalSeconds), 1)
                                ' Each accepted song removes up to one slot of its category per
                                ' whole second of length, but never the last one. For example, a
                                ' 200 s song with four slots of category 5 removes three and
                                ' leaves one, so the category stays choosable.
                                Dim slotCount As Integer = .SongSlots.Where(Function(slot) slot = nextCategoryId).Count

                                'Decrement defaultBlocks until we run out of slots or the song has been blocked
                                For i As Integer = 1 To defaultBlocks
                                    If (slotCount <= 1) OrElse
                                       (.SongSlots.Remove(nextCategoryId) = False) Then
                                        Exit For
                                    End If
                                    slotCount -= 1
                                Next

                            End If
                        End If

                    Else
                        'create a 'dummy' record for the song.
                        Dim bad As New LogItem With {.ItemType = MyriadItemTypes.Song, .ItemStatus = LogItemStatusEnum.Bad,
                                                      .ChainType = CInt(IIf(params.PlayoutLog.StationSettings.LogEditing.NewItemsStopAtEnd,
                                                                            LogItemChainTypeEnum.Stop, LogItemChainTypeEnum.Auto))}
                        ' The placeholder records a rejection under the song category min/max
                        ' separation rule.
                        bad.AddRejectedItem(New RejectedItem(
                    _StationId, MyriadItemTypes.Song, 0,
                    RuleBase.RuleNumberEnum.SongCategoryMinMaxSep, 0))
                        ' This placeholder adds no time to runningDuration. Only the 10000-item
                        ' cap in the loop condition ends the loop if no chosen category has items.
                        .LogItems.Add(bad)
                        StorePreviousItem(bad)
                    End If
                End If
                ' Songs that are scheduled, that fail to be found, or that come from an empty
                ' category all count towards the link interval.
                itemCounter += 1
            Loop

        End With
        ___BRDebug.ExitMethod2(DebugMode.Method, "")

        ' True is returned once the minimum duration is passed or the 10000-item cap is reached.
        Return True
    End Function
#End Region

End Class
End Namespace
