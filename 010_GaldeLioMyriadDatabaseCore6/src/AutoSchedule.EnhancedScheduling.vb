' Fills a range of hours in a destination log in several passes that share one dictionary of
' SchedulingHour records keyed by each hour's UTC start. The first pass visits every hour in the
' range. For each hour it reads what the log already holds and picks a clock from the cached clock
' assignment sets, earlier answers or a user prompt. It imports log files for log-import clocks
' and has a Scheduler build brand-new hours from advanced clocks before adding them to the log.
' With SchedulePlus and simulcast import on, the simulcast files behind hours that still have
' missing simulcast items are read once per distinct file. Category passes then walk the hours
' again for each item type and active category, filling Bad items from that category's deck while
' applying deck shuffles, kicks and due future moves. Finally each hour's unsaved items are
' written, start times are recalculated, decks are squashed, and the history entry, hours-changed
' event and result are produced.
Imports System.ComponentModel
Imports System.Threading
Imports System.Windows
Imports GaldeLio.Common6
Imports GaldeLio.Common6.Extensions
Imports GaldeLio.Common6.UI
Imports GaldeLio.Directory6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6.Auditing
Imports GaldeLio.MyriadDatabaseCore6.FutureMoves
Imports GaldeLio.MyriadDatabaseCore6.Media
Imports GaldeLio.MyriadDatabaseCore6.Scheduling
Imports GaldeLio.MyriadDatabaseCore6.Schedule
Imports GaldeLio.MyriadDatabaseCore6.Schedule.Rules
Imports GaldeLio.MyriadDatabaseCore6.Stations
Imports GaldeLio.MyriadMediaEngineCore6

Partial Public Class AutoSchedule

#Region "Enhanced Auto Schedule"

    ''' <summary>
    ''' Both startHourUtc and endHourUtc are hour starts and both are inclusive, because every walk
    ''' steps one hour while the time is less than or equal to endHourUtc; for example 06:00 to
    ''' 08:00 visits three hours. The result reports SchedulingResult True only when the last
    ''' decision about a clock succeeded and no later failure or cancellation replaced it. Failures
    ''' before the main Try return early, and an exception while caching clock assignment sets is
    ''' rethrown to the caller.
    ''' </summary>
    Private Async Function ScheduleHoursIntoLogEnhancedAsync(params As AutoScheduleParams, thisStation As StationInfo, startHourUtc As Date, endHourUtc As Date, destinationLog As MyriadLog, ct As CancellationToken) As Task(Of AutoScheduleResult)

        EnterMethod2(DebugMode.Progress, "")

        ' Inside this block a leading dot refers to params, so .SilentMode and params.SilentMode
        ' are the same value; both spellings are used below.
        With params

            ' True only when this method requested the docked progress bar itself, so only then
            ' does it release that bar on the way out; a bar handed in through params.Progress is
            ' left to its owner.
            Dim havePriorScheduleProgress As Boolean = False
            Dim schedulingProgress As ProgressClass = params.Progress
            ' True when the range covers more than two hour starts. For example start 06:00 and
            ' end 07:00 gives False, while end 08:00 gives True. It only decides whether the
            ' hour-template progress line is shown.
            Dim daySystem As Boolean = (endHourUtc > startHourUtc.AddHours(1))

            ' A bar is requested only when the caller supplied none, the run is interactive and an
            ' application callback exists; in silent mode all three progress items stay Nothing.
            If schedulingProgress Is Nothing AndAlso Not .SilentMode AndAlso .AppCallback IsNot Nothing Then
                havePriorScheduleProgress = True
                schedulingProgress = .AppCallback.RequestDockedProgressBar(.Sender, IAppCallback.RequestProgressBarStyleEnum.MultiLine)
                schedulingProgress.MultiLineCaption = My.Resources.SchedulingResources.ScheduleAutoAddHoursText
                schedulingProgress.ShowSuccess = True
                .AppCallback.DisplayDockedProgressBar(.Sender, schedulingProgress)
            End If

            ' The enabler code is read for the family station; a missing record is treated as not
            ' SchedulePlus.
            Dim enablerInfo = Await MyriadDatabase.ReadStationEnablerCodeAsync(thisStation.FamilyStationId, False, False, .SilentMode)

            Dim schedulePlus As Boolean = enablerInfo IsNot Nothing AndAlso enablerInfo.SchedulePlus

            ' These two lists stay Nothing without SchedulePlus, which leaves every category
            ' without shuffle or kick shifts and gives the future-move steps nothing to enact.
            Dim rawStationShifts As List(Of CategoryDeckShifts) = Nothing
            Dim rawPendingMoves As List(Of MediaItemFutureMove) = Nothing

            If schedulePlus Then

                rawStationShifts = Await MyriadDatabase.ScheduleStorage.ReadDeckShiftsAsync(thisStation.StationId, Nothing, Nothing, Nothing, .SilentMode)

                ' Pending future moves are read only for a station that has no parent and is not a
                ' training station, and they are read for the log's attributes station.
                If Not thisStation.HasParentStation AndAlso Not thisStation.IsTrainingStation Then

                    Dim pendingMoves = Await MyriadDatabase.Media.ReadPendingStationMediaItemFutureMovesAsync(destinationLog.AttributesStationId)
                    ' The null-conditional keeps rawPendingMoves at Nothing when the read itself
                    ' returns Nothing.
                    rawPendingMoves = pendingMoves?.Result

                End If

            End If

            ' Category attributes, including the simulcast pseudo-category built below, are keyed
            ' by the family station's attributes id rather than by the station id.
            Dim stationAttributesId = MyriadDatabase.GetStationAttributesId(thisStation.FamilyStationId)

            Await MyriadDatabase.CacheAllStationAttributesAsync()

            MyriadDatabase.ScheduleStorage.ReadStationsItemCounts(destinationLog.AttributesStationId, params.SilentMode)

            ' Category orders supplied by the caller are kept as they are; only a missing song or
            ' link order is built here from the station's category attributes.
            If .SongCategoryScheduleOrder Is Nothing OrElse .LinkCategoryScheduleOrder Is Nothing Then

                Dim categories = Await MyriadDatabase.ReadStationAttributesAsync(stationAttributesId, MediaItemTypes.All, AttributeTypeInfo.AttributesTypeEnum.Category, .SilentMode)

                If categories IsNot Nothing Then

                    If .SongCategoryScheduleOrder Is Nothing Then
                        ' Only song categories that carry a numeric value are used, ordered by
                        ' attribute number, so attributes numbered 3, 1 and 2 are scheduled as 1,
                        ' 2, 3.
                        Dim songCategories = categories.Where(Function(a) a.ItemType = MyriadItemTypes.Song AndAlso a.HasNumericValue).OrderBy(Function(a) a.AttributeNumber).Select(Function(a) New Scheduling.ScheduleLogParams.CategoryDisplayTask(a, True)).ToList
                        If destinationLog.StationSettings.LogImport.EnableSimulcastLogImport Then
                            ' The simulcast pseudo-category uses number -2 and is put first, so
                            ' the category pass that copies items from simulcast files runs before
                            ' any regular category fills Bad items in the same hours.
                            songCategories.Insert(0, New Scheduling.ScheduleLogParams.CategoryDisplayTask(New StationAttribute(stationAttributesId, MediaItemTypes.Song, AttributeTypeInfo.AttributesTypeEnum.Category, -2, "(Simulcast)", Nothing), True))
                        End If
                        If destinationLog.StationSettings.Scheduling.EnableVirtualCategories Then
                            ' The virtual category is added after all real song categories; the
                            ' category pass treats number -101 as virtual and takes its deck from
                            ' the active station rules instead of a stored deck.
                            songCategories.Add(New Scheduling.ScheduleLogParams.CategoryDisplayTask(GetNewVirtualCategoryStationAttribute(stationAttributesId, MediaItemTypes.Song), True))
                        End If
                        .SongCategoryScheduleOrder = songCategories
                    End If

                    If .LinkCategoryScheduleOrder Is Nothing Then
                        ' Links are built the same way as songs, including the leading simulcast
                        ' entry, but no virtual category is added for them.
                        Dim linkCategories = categories.Where(Function(a) a.ItemType = MyriadItemTypes.Link AndAlso a.HasNumericValue).OrderBy(Function(a) a.AttributeNumber).Select(Function(a) New Scheduling.ScheduleLogParams.CategoryDisplayTask(a, True)).ToList
                        If destinationLog.StationSettings.LogImport.EnableSimulcastLogImport Then
                            linkCategories.Insert(0, New Scheduling.ScheduleLogParams.CategoryDisplayTask(New StationAttribute(stationAttributesId, MediaItemTypes.Link, AttributeTypeInfo.AttributesTypeEnum.Category, -2, "(Simulcast)", Nothing), True))
                        End If
                        .LinkCategoryScheduleOrder = linkCategories
                    End If

                End If

            End If

            ' All three stay Nothing when there is no progress bar, which is why each use below is
            ' guarded by a null check.
            Dim createHoursProgress As ProgressItem = Nothing
            Dim addHourToLogProgress As ProgressItem = Nothing
            Dim chooseItemsProgress As ProgressItem = Nothing

            If schedulingProgress IsNot Nothing Then
                If daySystem Then
                    createHoursProgress = New ProgressItem(My.Resources.DatabaseResources.CreatingHourTemplatesText)
                    schedulingProgress.AddAction(createHoursProgress)
                End If
                ' The per-hour and per-item lines are added only when at least one of songs and
                ' links is to be scheduled.
                If Not .BypassLinkScheduling OrElse Not .BypassSongScheduling Then
                    addHourToLogProgress = New ProgressItem("")
                    schedulingProgress.AddAction(addHourToLogProgress)
                    chooseItemsProgress = New ProgressItem("")
                    schedulingProgress.AddAction(chooseItemsProgress)
                End If
            End If

            ' One Random instance is shared by every deck read in this call, including the
            ' re-reads after future moves.
            Dim deckRandom As New Random

            ' The clock assignment set cache is a field of this instance and survives between
            ' calls; it is filled only while empty, so a later call reuses sets read earlier,
            ' including any full sets swapped in below.
            If _ClockAssignmentSetCache.Count = 0 Then

                Dim scheduleElements = Await MyriadDatabase.ScheduleStorage.ReadScheduleElementsAsync(Storage.ScheduleElementTypeEnum.ClockAssignmentSets, thisStation.FamilyStationId, False, Nothing, .SilentMode)

                ' Nothing back from storage means scheduling cannot continue; this exit is outside
                ' the main Try, so the bar created above is released here by hand.
                If scheduleElements Is Nothing Then
                    If Not .SilentMode Then
                        If .WaitCursor IsNot Nothing Then
                            .WaitCursor.DisableCursorOverride = True
                        End If
                        MessageBox.Show(My.Resources.DatabaseResources.ThereWereNoClockAssignmentSetsFoundInDatabaseSoSchedulingCouldNotContinueText, GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
                        If .WaitCursor IsNot Nothing Then
                            .WaitCursor.DisableCursorOverride = False
                        End If
                    End If
                    If havePriorScheduleProgress Then
                        .AppCallback.ReleaseDockedProgressBar(.Sender, schedulingProgress)
                    End If
                    ExitMethod2(DebugMode.Progress, "No Clock Assignment Sets")
                    Return New AutoScheduleResult With {.FailureReason = My.Resources.DatabaseResources.NoClockAssignmentSetsFoundText, .SchedulingResult = False}
                End If

                ' Each element is added under its ElementReference; a duplicate reference makes
                ' Dictionary.Add throw, and that exception also goes back to the caller after the
                ' bar is released.
                Try
                    For Each scheduleElement As IScheduleElement In scheduleElements
                        ' Any element that is not a ClockAssignmentSetInfo throws here, outside the
                        ' main Try below, so the exception goes to the caller.
                        _ClockAssignmentSetCache.Add(scheduleElement.ElementReference, DirectCast(scheduleElement, ClockAssignmentSetInfo))
                    Next
                Catch
                    If havePriorScheduleProgress Then
                        .AppCallback.ReleaseDockedProgressBar(.Sender, schedulingProgress)
                    End If
                    Throw
                End Try

            End If

            'The default set is used whenever no specific set applies to an hour
            Dim defaultClockAssignmentSet = (From s As ClockAssignmentSetInfo In _ClockAssignmentSetCache.Values Where s.IsDefault).FirstOrDefault

            ' Without a default set no hour could fall back to a clock assignment, so the run
            ' stops before any hour is touched.
            If defaultClockAssignmentSet Is Nothing Then
                If Not .SilentMode Then
                    If .WaitCursor IsNot Nothing Then
                        .WaitCursor.DisableCursorOverride = True
                    End If
                    MessageBox.Show(My.Resources.DatabaseResources.ClockAssignmentSetCouldNotBeFoundSoSchedulingCouldNotContinueText, GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
                    If .WaitCursor IsNot Nothing Then
                        .WaitCursor.DisableCursorOverride = False
                    End If
                End If
                If havePriorScheduleProgress Then
                    .AppCallback.ReleaseDockedProgressBar(.Sender, schedulingProgress)
                End If
                ExitMethod2(DebugMode.Progress, "Clock Assignment Set missing")
                Return New AutoScheduleResult With {.FailureReason = My.Resources.DatabaseResources.ClockAssignmentSetCouldNotBeFoundText, .SchedulingResult = False}
            End If

            ' A cached entry may hold only the summary ClockAssignmentSetInfo, while
            ' GetHourAssignment needs the full ClockAssignmentSet. The full set is read once and
            ' written back into the cache under its SetReference, so later hours and later calls
            ' get it directly.
            If TypeOf defaultClockAssignmentSet IsNot ClockAssignmentSet Then
                Dim fullClockAssignmentSet = Await MyriadDatabase.ScheduleStorage.ReadClockAssignmentSetAsync(defaultClockAssignmentSet.SetReference, thisStation.FamilyStationId, .SilentMode)
                _ClockAssignmentSetCache(defaultClockAssignmentSet.SetReference) = fullClockAssignmentSet
                defaultClockAssignmentSet = fullClockAssignmentSet
            End If

            ' One result object collects the outcome of the whole run. A silent hour without a
            ' clock writes a FailureReason, and a later hour that does find a clock clears it
            ' again. For example, if hour 06:00 has no clock and 07:00 has one, the run ends with
            ' no failure reason and SchedulingResult True.
            Dim sar As New AutoScheduleResult

            'Keep track of whether anything has actually been scheduled
            Dim schedulingResult As Boolean = False

            Try

                ' Holds one record per hour in the range, restricted hours included, keyed by UTC
                ' hour start. The same dictionary is handed to each Scheduler as
                ' RelatedSchedulingHours and is walked again by the category and save passes.
                Dim schedulingHourInfos As New Dictionary(Of Date, SchedulingHour)

                ' Clocks read during this call, keyed by clock reference, so hours sharing a clock
                ' read it once; entries are the same objects later changed by the emergency and
                ' fallback paths.
                Dim clockCache As New Dictionary(Of Integer, Clock)

                Dim hourDateTimeUtc As Date = startHourUtc

#Region "Hours"

                ' First pass: decide a clock for each hour and create, import or load its log
                ' items.
                Do While hourDateTimeUtc <= endHourUtc

                    'Check if cancelled on the user interface
                    If ct.IsCancellationRequested Then
                        sar.FailureReason = Localisation.My.Resources.GeneralResources.CancelledText
                        sar.SchedulingResult = False
                        ExitMethod2(DebugMode.Progress, "Cancelled during determination phase")
                        Return sar
                    End If

                    ' Fraction of the range already passed, from 0 to 1; for 00:00 to 23:00, hour
                    ' 11:00 gives 11/23, about 0.478.
                    Dim percentComplete As Double = (hourDateTimeUtc.Ticks - startHourUtc.Ticks) / (endHourUtc.Ticks - startHourUtc.Ticks)

                    If .CreateScheduleTemplateProgress IsNot Nothing Then
                        .CreateScheduleTemplateProgress.Progress = 100 * percentComplete
                    End If

                    If createHoursProgress IsNot Nothing Then
                        createHoursProgress.Caption = String.Format(My.Resources.DatabaseResources.CreatingReadingHour0Text, hourDateTimeUtc.ToLocalTime.ToString("g"))
                        ' The hour-creation phase uses the first 10 percent of this line; the
                        ' later phases set it to 10, 80, 90 and finally 100.
                        createHoursProgress.Progress = 0 + 10 * percentComplete
                    End If

                    If addHourToLogProgress IsNot Nothing Then
                        addHourToLogProgress.Caption = ""
                        addHourToLogProgress.Progress = 0
                        addHourToLogProgress.Success = ProgressItem.SuccessEnum.Cancelled
                    End If

                    If chooseItemsProgress IsNot Nothing Then
                        chooseItemsProgress.Caption = ""
                        chooseItemsProgress.Progress = 0
                        chooseItemsProgress.Success = ProgressItem.SuccessEnum.Cancelled
                    End If

                    ' The record is stored before the restriction check, so restricted hours also
                    ' end up in the dictionary, without a clock but with any items the log already
                    ' holds.
                    Dim thisHourInfo As New SchedulingHour With {.HourDateTimeUtc = hourDateTimeUtc}

                    schedulingHourInfos.Add(hourDateTimeUtc, thisHourInfo)

                    ' Reads everything from this hour's hour-start sequence up to its last index.
                    Dim oneHourLogItems As LogItems = destinationLog.ReadItems(MyriadLog.GetSequenceWithHourStartIndex(hourDateTimeUtc), MyriadLog.GetSequenceWithLastIndex(hourDateTimeUtc), LogItemAdditionalInfoEnum.All, Nothing, .SilentMode)

                    If oneHourLogItems IsNot Nothing AndAlso oneHourLogItems.Count > 0 Then

                        ' An existing hour whose hour start lacks the HourScheduled flag is marked
                        ' as needing work.
                        Dim hourStart = (From i In oneHourLogItems Where i.ItemType = MyriadItemTypes.HourStartList).FirstOrDefault
                        If hourStart IsNot Nothing Then
                            If (New ILog.HourStartItem(hourStart).HourFlags And LogItemFlagsEnum.HourScheduled) = 0 Then
                                thisHourInfo.NeedsWork = True
                            End If
                        End If

                        ' Any Bad media item other than a break also marks an existing hour as
                        ' needing work.
                        If oneHourLogItems.Any(Function(i) MediaEngCoreShared.IsMyriadTypeMediaItem(i.ItemType, False) AndAlso i.ItemType <> MyriadItemTypes.BreakItem AndAlso i.ItemStatus = LogItemStatusEnum.Bad) Then
                            thisHourInfo.NeedsWork = True
                        End If

                        ' An existing hour keeps its own items and is not rebuilt by the
                        ' Scheduler; only the category passes touch it.
                        thisHourInfo.IsNew = False

                        thisHourInfo.LogItems = oneHourLogItems.GetAsLogItemsList

                    Else
                        thisHourInfo.IsNew = True 'Its a new hour
                    End If

#Region "Special Restrictions"

                    ' Restricted hours stop here with their record already stored; the category
                    ' pass checks the same restriction again and skips them.
                    If params.IsHourRestricted(hourDateTimeUtc) Then
                        Append($"Skipping {hourDateTimeUtc.ToLocalTime} due to DayHourRestrictions")
                        hourDateTimeUtc += TimeSpan.FromHours(1)
                        Continue Do
                    End If

#End Region

                    ' Every unrestricted hour is marked for the category passes, whatever the
                    ' checks above found.
                    thisHourInfo.NeedsWork = True

                    ' Becomes True as soon as one hour is not restricted; it later decides whether
                    ' a history entry is written at all.
                    schedulingResult = True

                    ' The first cached set that applies to this hour wins, in the dictionary's
                    ' enumeration order; the default set is used only when none applies.
                    Dim hourClockAssignmentSet = (From s As ClockAssignmentSetInfo In _ClockAssignmentSetCache.Values Where s.IsApplicable(hourDateTimeUtc)).FirstOrDefault

                    If hourClockAssignmentSet Is Nothing Then
                        hourClockAssignmentSet = defaultClockAssignmentSet
                    End If

                    If TypeOf hourClockAssignmentSet IsNot ClockAssignmentSet Then
                        Dim fullClockAssignmentSet = Await MyriadDatabase.ScheduleStorage.ReadClockAssignmentSetAsync(hourClockAssignmentSet.SetReference, thisStation.FamilyStationId, .SilentMode)
                        _ClockAssignmentSetCache(hourClockAssignmentSet.SetReference) = fullClockAssignmentSet
                        hourClockAssignmentSet = fullClockAssignmentSet
                    End If

                    Dim clockAssignment As ClockAssignmentItem = Nothing

                    ' The assignment is looked up by local time, so the same UTC hour can map to a
                    ' different clock across a daylight-saving change.
                    clockAssignment = DirectCast(hourClockAssignmentSet, ClockAssignmentSet).GetHourAssignment(hourDateTimeUtc.ToLocalTime, schedulePlus)

                    Dim showClock As Clock = Nothing

                    If clockAssignment IsNot Nothing Then

                        ' The cache key is the assignment's ClockInfo.ClockReference, and a clock
                        ' that cannot be read is not cached, so a later hour tries to read it
                        ' again.
                        If Not clockCache.TryGetValue(clockAssignment.ClockInfo.ClockReference, showClock) Then
                            showClock = Await MyriadDatabase.ScheduleStorage.ReadClockAsync(clockAssignment.ClockInfo.ClockReference, Nothing, destinationLog.AttributesStationId, True, .SilentMode)
                            If showClock IsNot Nothing Then
                                clockCache.Add(clockAssignment.ClockInfo.ClockReference, showClock)
                            End If
                        End If

                        ' A clock whose own reference differs from the assignment's ClockReference
                        ' is dropped and read again from storage, bypassing clockCache.
                        If showClock IsNot Nothing AndAlso showClock.ClockReference <> clockAssignment.ClockReference Then
                            showClock = Nothing
                        End If

                        If showClock Is Nothing Then
                            showClock = Await MyriadDatabase.ScheduleStorage.ReadClockAsync(clockAssignment.ClockInfo.ClockReference, Nothing, destinationLog.AttributesStationId, True, .SilentMode)
                        End If

                    Else
                        showClock = Nothing
                    End If

                    ' Answers given earlier by the caller, keyed by UTC hour start, are used only
                    ' when the assignment yields no clock.
                    If showClock Is Nothing AndAlso params.AskForClockForHoursAnswers IsNot Nothing Then

                        Dim askedClock As Integer = 0

                        If params.AskForClockForHoursAnswers.TryGetValue(hourDateTimeUtc, askedClock) Then
                            showClock = Await MyriadDatabase.ScheduleStorage.ReadClockAsync(askedClock, Nothing, destinationLog.AttributesStationId, True, .SilentMode)
                        End If

                    End If

                    ' Without a clock, an emergency run stops completely, a silent run records why
                    ' and skips just this hour, and an interactive run asks the user through the
                    ' prompt delegate.
                    If showClock Is Nothing Then

                        If .EmergencySchedule Then

                            If havePriorScheduleProgress Then
                                .AppCallback.ReleaseDockedProgressBar(.Sender, schedulingProgress)
                                schedulingProgress = Nothing
                            End If

                            ExitMethod2(DebugMode.Progress, "No Clock specified")
                            Return New AutoScheduleResult(False, My.Resources.DatabaseResources.NoClockSpecifiedText)

                        ElseIf .SilentMode Then

                            sar.FailureReason = String.Format(My.Resources.DatabaseResources.NoClockSpecifiedFor0Text, hourDateTimeUtc.ToLocalTime.ToString("g"))

                            ' The skipped hour keeps its record with IsNew and NeedsWork as set
                            ' above but no clock, and the category pass later reads its Clock.
                            hourDateTimeUtc += TimeSpan.FromHours(1)

                            Continue Do

                        Else

                            ' With no delegate to ask through, the bar is released before the
                            ' message box and the whole run fails.
                            If PromptForClockSettingsAsyncDelegate Is Nothing Then
                                If havePriorScheduleProgress Then
                                    .AppCallback.ReleaseDockedProgressBar(.Sender, schedulingProgress)
                                    schedulingProgress = Nothing
                                End If
                                MessageBox.Show(String.Format(My.Resources.DatabaseResources.ThereNoClockSpecifiedFor0InClockAssignmentGridText, hourDateTimeUtc.ToLocalTime.ToString("g")), GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
                                ExitMethod2(DebugMode.Progress, "Failed - no callback delegate to prompt for clock settings")
                                Return New AutoScheduleResult(False, My.Resources.DatabaseResources.CouldNotAskUserForClockSettingsToUseText)
                            End If

                            MyriadDatabase.ScheduleStorage.ReadStationsItemCounts(destinationLog.AttributesStationId, .SilentMode)

                            If .WaitCursor IsNot Nothing Then 'Set in the UI calling code
                                .WaitCursor.DisableCursorOverride = True
                            End If

                            Dim senderCaller As FrameworkElement = TryCast(.Sender, FrameworkElement)

                            Try
                                ' The delegate receives this instance, the sender as a
                                ' FrameworkElement (Nothing when it is not one), the database, the
                                ' station and the UTC hour; a Nothing result is taken as the user
                                ' cancelling.
                                Dim userClock = Await PromptForClockSettingsAsyncDelegate.Invoke(Me, senderCaller, MyriadDatabase, thisStation, hourDateTimeUtc)

                                If userClock Is Nothing Then
                                    If havePriorScheduleProgress Then
                                        .AppCallback.ReleaseDockedProgressBar(.Sender, schedulingProgress)
                                        schedulingProgress = Nothing
                                    End If
                                    ExitMethod2(DebugMode.Progress, "Failed - user cancelled")
                                    Return New AutoScheduleResult(False, Localisation.My.Resources.GeneralResources.UserCancelledText)
                                End If

                                showClock = userClock
                            Finally
                                If .WaitCursor IsNot Nothing Then
                                    .WaitCursor.DisableCursorOverride = False
                                End If
                            End Try

                        End If

                    End If

                    ' A clock was found, so any failure noted for an earlier skipped hour is
                    ' cleared.
                    sar.FailureReason = Nothing
                    sar.SchedulingResult = True

                    Append2(DebugMode.Progress, $"ClockType: {showClock.ClockType}")

                    ' A year answer must be greater than zero to be used. A stored answer of 0
                    ' still leads to a prompt. A stored negative answer stops the prompt without
                    ' setting a year, because TryGetValue has already copied it into clockAskYear.
                    If showClock.HasAskYear() Then

                        'Check if we already have the year for this hour
                        Dim clockAskYear As Integer = 0

                        If params.AskForClockYearAnswers IsNot Nothing AndAlso params.AskForClockYearAnswers.TryGetValue(hourDateTimeUtc, clockAskYear) AndAlso clockAskYear > 0 Then
                            thisHourInfo.SelectedAskedYear = CShort(clockAskYear)
                        End If

                        If clockAskYear = 0 AndAlso Not .EmergencySchedule AndAlso Not .SilentMode AndAlso showClock.HasAskYear() Then

                            Dim clockYear = ""

                            If params.WaitCursor IsNot Nothing Then
                                params.WaitCursor.DisableCursorOverride = True
                            End If

                            Try
                                Dim senderCaller As FrameworkElement = TryCast(.Sender, FrameworkElement)

                                ' The box accepts up to four digits and keeps only years after
                                ' 1900, so 1985 is stored as 1985 and 1899 leaves the hour without
                                ' a selected year; any exception from the box is swallowed.
                                If GoodInputbox.Show(senderCaller, String.Format(My.Resources.DatabaseResources.OneOrMoreItemsIn0HourAreSetToAskWhatYearDoYouWantToUseQuestionText, hourDateTimeUtc.ToLocalTime.ToString("g")), clockYear, "", My.Resources.DatabaseResources.SelectYearText, New GoodInputBoxParams(GoodInputBoxParams.ValidCharsEnum.Numeric, 4)) AndAlso Val(clockYear) > 1900 Then
                                    thisHourInfo.SelectedAskedYear = CShort(Val(clockYear))
                                End If
                            Catch ex As Exception
                            End Try

                            If params.WaitCursor IsNot Nothing Then
                                params.WaitCursor.DisableCursorOverride = False
                            End If

                        End If

                    End If

                    thisHourInfo.Clock = showClock

                    ' A log-import clock either refreshes the show details of an hour that already
                    ' has items, or imports the hour from log files when it has none.
                    If showClock.ClockType = ClockInfo.ClockTypeEnum.LogImportClock Then

                        If thisHourInfo.LogItems IsNot Nothing Then

                            ' Make sure the imported hour carries this show
                            Dim hourStart As LogItem = (From i In oneHourLogItems Where i.ItemType = MyriadItemTypes.HourStartList).FirstOrDefault

                            If hourStart IsNot Nothing Then

                                Dim needSave As Boolean = False
                                Dim hourStartHelper As ILog.HourStartItem = New ILog.HourStartItem(hourStart)

                                ' Only hour starts flagged as imported are updated; a scheduled
                                ' hour keeps its own show details.
                                If (hourStartHelper.HourFlags And LogItemFlagsEnum.HourImported) <> 0 Then

                                    ' Only a non-empty clock title replaces the hour's title, and
                                    ' the presenters are copied with it.
                                    If thisHourInfo.Clock.ShowTitle > "" AndAlso hourStartHelper.ShowTitle <> thisHourInfo.Clock.ShowTitle Then
                                        hourStartHelper.ShowTitle = thisHourInfo.Clock.ShowTitle
                                        hourStartHelper.ShowPresenters = thisHourInfo.Clock.ShowPresenters
                                        needSave = True
                                    End If

                                    If needSave Then
                                        ' FillLogItem writes the helper's values back into the log
                                        ' item; SaveNeeded lets the save pass write the item
                                        ' later.
                                        hourStartHelper.FillLogItem(hourStart)
                                        hourStart.SaveNeeded = True
                                        thisHourInfo.NeedsWork = True
                                    End If

                                End If

                                hourStartHelper = Nothing

                            End If

                        Else

                            ' Starts False and is shared with the hour-start update after a
                            ' successful import.
                            Dim needSave As Boolean

                            ' The import range ends at the last second of the hour, for example
                            ' 10:59:59 for 10:00, and may be widened below.
                            Dim importEndDateUtc As Date = hourDateTimeUtc.AddHours(1).AddSeconds(-1)

                            Dim importLogFilesLocation As LogFilesLocation = destinationLog.StationSettings.MainLogs

                            ' A clock with its own enabled simulcast location imports only this
                            ' hour from that location, but keeps the station main logs'
                            ' RemoveAdsFromBreaks choice. A Nothing location counts as not
                            ' enabled.
                            If showClock.Settings.SimulcastLogFilesLocation?.IsImportEnabled Then

                                If showClock.Settings.SimulcastLogFilesLocation IsNot Nothing Then
                                    Dim removeAdsFromBreaks = importLogFilesLocation.RemoveAdsFromBreaks
                                    importLogFilesLocation = showClock.Settings.SimulcastLogFilesLocation
                                    importLogFilesLocation.RemoveAdsFromBreaks = removeAdsFromBreaks
                                End If

                            Else

                                'Import following hours that use the same log import clock in one go
                                Dim nextHourUtc As Date = hourDateTimeUtc.AddHours(1)

                                ' Following hours are looked up in this hour's assignment set, not
                                ' selected again per hour. The range grows while each next hour
                                ' uses this clock, or another log-import clock without an enabled
                                ' simulcast location. For example, with 10:00 to 12:00 all on this
                                ' clock, the range becomes 10:00 to 12:59:59 in one import, and
                                ' the outer loop still visits 11:00 and 12:00 afterwards.
                                Do While nextHourUtc <= endHourUtc

                                    Dim nextClockAssignment = DirectCast(hourClockAssignmentSet, ClockAssignmentSet).GetHourAssignment(nextHourUtc.ToLocalTime, schedulePlus)

                                    If nextClockAssignment Is Nothing Then
                                        Exit Do
                                    End If

                                    ' The same clock reference is accepted without reading; only a
                                    ' different clock is read to check its type and location.
                                    If nextClockAssignment.ClockInfo.ClockReference <> showClock.ClockReference Then
                                        Dim nextClock = Await MyriadDatabase.ScheduleStorage.ReadClockAsync(nextClockAssignment.ClockInfo.ClockReference, Nothing, destinationLog.AttributesStationId, True, .SilentMode)
                                        If nextClock Is Nothing OrElse nextClock.ClockType <> ClockInfo.ClockTypeEnum.LogImportClock OrElse (nextClock.Settings.SimulcastLogFilesLocation IsNot Nothing AndAlso nextClock.Settings.SimulcastLogFilesLocation.IsImportEnabled) Then
                                            Exit Do
                                        End If
                                    End If

                                    importEndDateUtc = nextHourUtc.AddHours(1).AddSeconds(-1)
                                    nextHourUtc = nextHourUtc.AddHours(1)

                                Loop

                            End If

                            ' Day-hour restrictions are passed to the import, so restricted hours
                            ' inside a widened range are handled by the import itself.
                            Dim importLogParams As New MyriadLog.ImportLogParams With {.StartDateUtc = hourDateTimeUtc, .EndDateUtc = importEndDateUtc, .Reason = params.Reason,
                                .Reporting = MyriadLog.ImportLogReportingEnum.ProgressActionOnly, .DayHourRestrictions = params.DayHourRestrictions, .LogFilesLocation = importLogFilesLocation}

                            importLogParams.Progress = .Progress

                            ' A clock-update run does not log import failures.
                            If .Reason = ScheduleReasonEnum.ScheduleUpdateClocks Then
                                importLogParams.LogImportFailures = False
                            End If

                            Dim importResult = Await destinationLog.ImportLogAsync(importLogParams)

                            If IsSuccess(importResult) Then

                                ' Takes only this hour's items from the import result; when the
                                ' result has no entry for the hour, LogItems becomes Nothing.
                                importResult.LogItems.TryGetValue(thisHourInfo.HourDateTimeUtc, thisHourInfo.LogItems)

                                Dim haveToMergeSimulcastItems As Boolean = False

                                If thisHourInfo.LogItems IsNot Nothing AndAlso thisHourInfo.LogItems.Count > 0 Then

                                    'Check if we have Simulcast Missing Items - that we need to insert
                                    haveToMergeSimulcastItems = (From i In thisHourInfo.LogItems Where i.ItemStatus = LogItemStatusEnum.Bad AndAlso (i.ItemType = MyriadItemTypes.Link OrElse i.ItemType = MyriadItemTypes.Song)).Any

                                    If thisHourInfo.Clock IsNot Nothing Then

                                        Dim hourStart As LogItem = (From i In thisHourInfo.LogItems Where i.ItemType = MyriadItemTypes.HourStartList).FirstOrDefault

                                        If hourStart IsNot Nothing Then

                                            Dim hourStartHelper As New ILog.HourStartItem(hourStart)

                                            ' The hour start records the clock reference as an
                                            ' invariant string, so it is compared in that form.
                                            If hourStartHelper.ShowReference <> ToInvariantString(thisHourInfo.Clock.ClockReference) Then
                                                hourStartHelper.ShowReference = ToInvariantString(thisHourInfo.Clock.ClockReference)
                                                needSave = True
                                            End If

                                            If thisHourInfo.Clock.ShowTitle > "" AndAlso hourStartHelper.ShowTitle <> thisHourInfo.Clock.ShowTitle Then
                                                hourStartHelper.ShowTitle = thisHourInfo.Clock.ShowTitle
                                                hourStartHelper.ShowPresenters = thisHourInfo.Clock.ShowPresenters
                                                needSave = True
                                            End If

                                            If needSave Then
                                                hourStartHelper.FillLogItem(hourStart)
                                                hourStart.SaveNeeded = True
                                                thisHourInfo.NeedsWork = True
                                            End If
                                        End If 'Hour Start

                                    End If
                                End If

                                ' With simulcast import on, an hour that has gaps or changed
                                ' hour-start details is left as existing work for the category
                                ' passes. Otherwise the hour counts as fully imported, an event is
                                ' tracked and the loop moves on.
                                If destinationLog.StationSettings.LogImport.EnableSimulcastLogImport AndAlso (haveToMergeSimulcastItems Or needSave) Then

                                    'The missing simulcast items are filled in by the category passes
                                    thisHourInfo.IsNew = False
                                    thisHourInfo.NeedsWork = True

                                    hourDateTimeUtc += TimeSpan.FromHours(1)

                                    Continue Do

                                End If

                                Dim additionalEventInfo As New Dictionary(Of String, String)
                                Dim additionalValues As New Dictionary(Of String, Double)

                                additionalEventInfo("ClockType") = showClock.ClockType.EnumName
                                additionalEventInfo("HourMode") = showClock.HourMode.ToString

                                _ObjectWatcher.TrackEvent("ScheduleImportedHour", additionalEventInfo, additionalValues)

                                hourDateTimeUtc += TimeSpan.FromHours(1)

                                Continue Do

                            End If

                            ' A failed import is scheduled as a simple clock in an emergency run,
                            ' skipped in a silent or clock-update run, and otherwise the user
                            ' chooses between skipping and falling back. When the clock came from
                            ' clockCache, the changed type and name also apply to later hours in
                            ' this call that use that clock.
                            If .EmergencySchedule Then
                                showClock.ClockType = ClockInfo.ClockTypeEnum.SimpleClock
                            Else
                                If .SilentMode Or .Reason = ScheduleReasonEnum.ScheduleUpdateClocks Then 'No log could be imported for the hour - move on to the next hour
                                    hourDateTimeUtc += TimeSpan.FromHours(1)
                                    Continue Do
                                End If

                                If .WaitCursor IsNot Nothing Then
                                    .WaitCursor.DisableCursorOverride = True
                                End If

                                If MessageBox.Show(String.Format(My.Resources.DatabaseResources.Hour0CouldNotBeImportedFromLogFilesDoYouWantToScheduleUsingMyriadScheduleInsteadQuestionText, hourDateTimeUtc.ToLocalTime.ToString("g")),
                                                   GetApplicationTitle(), MessageBoxButton.YesNo, MessageBoxImage.Question) = MessageBoxResult.No Then
                                    If .WaitCursor IsNot Nothing Then
                                        .WaitCursor.DisableCursorOverride = False
                                    End If
                                    hourDateTimeUtc += TimeSpan.FromHours(1)
                                    Continue Do
                                End If

                                If .WaitCursor IsNot Nothing Then
                                    .WaitCursor.DisableCursorOverride = False
                                End If

                                showClock.ClockType = ClockInfo.ClockTypeEnum.SimpleClock

                                showClock.ClockName &= My.Resources.DatabaseResources.AutoScheduleFallbackWithBracketsText
                            End If

                        End If

                    End If

                    ' Advanced clocks may fill only what is left of the hour: with 20 minutes
                    ' already present the minimum becomes 40 minutes, and with 75 minutes present
                    ' it becomes zero. Other clocks subtract the existing duration from their own
                    ' minimum, so a 50-minute minimum with 20 minutes present becomes 30. Both
                    ' results are clamped at zero.
                    If showClock.ClockType = ClockInfo.ClockTypeEnum.AdvancedClock Then

                        'Restrict the length of the new block to what is left of the hour
                        showClock.Settings.MinimumDuration = Max(TimeSpan.FromHours(1) - .ExistingHourContentsDuration, TimeSpan.Zero)

                    Else

                        showClock.Settings.MinimumDuration = Max(showClock.Settings.MinimumDuration - .ExistingHourContentsDuration, TimeSpan.Zero)

                    End If

                    'Now, if we dont already have LogItems - go and get some via the scheduler
                    If thisHourInfo.IsNew Then

                        ' Only new hours are built here; a failure inside this block is logged
                        ' against the hour and the loop carries on with the next hour.
                        Try

                            Dim hourScheduler = New Scheduler(MyriadDatabase.ScheduleStorage, thisStation.StationId)

                            ' Media packets are shared through a field: the first scheduler loads
                            ' them and each later scheduler, in this call or a later one, is given
                            ' the same packets before loading.
                            If _MediaPackets IsNot Nothing Then
                                hourScheduler.SetMediaPackets(_MediaPackets)
                            End If

                            Await hourScheduler.LoadFromDatabaseAsync(False, params.SilentMode)

                            If _MediaPackets Is Nothing Then
                                _MediaPackets = hourScheduler.MediaPackets
                            End If

                            ' Template clocks are turned into advanced clocks first, so they are
                            ' built by ScheduleCopyAsync like any advanced clock; other clock
                            ' types produce no new items here.
                            If showClock.ClockType = ClockInfo.ClockTypeEnum.TemplateClock Then
                                showClock.ConvertToAdvancedClock(MyriadDatabase)
                            End If

                            If showClock.ClockType = ClockInfo.ClockTypeEnum.AdvancedClock Then

                                ' The scheduler gets the whole hour dictionary, so choices for
                                ' this hour can take the other hours in the range into account.
                                Dim chooseParams As New Scheduler.ChooseItemsParams With {.RelatedSchedulingHours = schedulingHourInfos, .Clock = showClock,
                                                                                         .SelectedAskedYear = thisHourInfo.SelectedAskedYear, .DestinationDateTimeUtc = hourDateTimeUtc,
                                                                                         .DateTimeUtcToSeparateFrom = hourDateTimeUtc, .StationId = thisStation.StationId,
                                                                                         .AttributesStationId = destinationLog.AttributesStationId, .ExpectedUse = Scheduler.ChooseItemsParams.ExpectedUseEnum.Log,
                                                                                         .ReadItemsProgress = addHourToLogProgress, .ChooseItemsProgress = chooseItemsProgress,
                                                                                         .ReturnRejectedItems = destinationLog.StationSettings.Scheduling.KeepTestedItemsList,
                                                                                         .SilentMode = params.SilentMode}

                                Dim scheduledLogItems = Await hourScheduler.ScheduleCopyAsync(chooseParams, schedulePlus, ct)

                                If ct.IsCancellationRequested Then
                                    sar.FailureReason = Localisation.My.Resources.GeneralResources.CancelledText
                                    sar.SchedulingResult = False
                                    ExitMethod2(DebugMode.Progress, "Cancelled during Schedule Copy")
                                    Return sar
                                End If

                                thisHourInfo.LogItems = scheduledLogItems

                                ' A hour the scheduler could not build is marked as neither new
                                ' nor needing work, so the category passes skip it.
                                If thisHourInfo.LogItems Is Nothing Then
                                    thisHourInfo.IsNew = False
                                    thisHourInfo.NeedsWork = False
                                End If

                            End If

                            If thisHourInfo.LogItems IsNot Nothing AndAlso thisHourInfo.LogItems.Count > 0 Then

                                ' Failing to add an hour ends the whole run; hours already added
                                ' by earlier iterations stay in the log.
                                If Not destinationLog.AddHour(hourDateTimeUtc, thisHourInfo.LogItems, True, String.Format(My.Resources.DatabaseResources.Schedule0Text, showClock.ClockName), False, params.SilentMode) Then

                                    'Something has gone wrong trying to add the hour
                                    If havePriorScheduleProgress Then
                                        .AppCallback.ReleaseDockedProgressBar(.Sender, schedulingProgress)
                                        schedulingProgress = Nothing
                                    End If
                                    ExitMethod2(DebugMode.Progress, "Failed - couldn't add hour to Log")
                                    Return New AutoScheduleResult(False, My.Resources.DatabaseResources.FailedToAddHourToScheduledLogText)
                                End If

                                ' The new hour's Bad placeholders are filled later by the category
                                ' passes.
                                thisHourInfo.NeedsWork = True
                                thisHourInfo.IsNew = False

                                ' Add the changes to the Scheduling Metrics - only if we have added an hour
                                Dim eventInfo As New Dictionary(Of String, String)
                                Dim eventValues As New Dictionary(Of String, Double)

                                eventInfo("ClockType") = showClock.ClockType.EnumName
                                eventInfo("HourMode") = showClock.HourMode.ToString
                                Dim localHour = hourDateTimeUtc.ToLocalTime
                                eventInfo("DayOfWeek") = localHour.DayOfWeek.ToString
                                eventInfo("IsWeekend") = localHour.DayOfWeek.IsWeekend.ToString

                                ' Counts the hour's items per item type; each count is tracked
                                ' under the type's name.
                                Dim itemGrouping = From i In thisHourInfo.LogItems Group i By iType = i.ItemType Into Group Select itemType = iType, itemCount = Group.Count

                                For Each ig In itemGrouping

                                    eventValues(ig.itemType.EnumName) = ig.itemCount

                                Next
                                ' Whole hours between now and the hour start, rounded down, so an
                                ' hour 36.5 hours away gives 36 and an hour already past gives a
                                ' negative value.
                                eventValues("hoursInAdvance") = Math.Floor((hourDateTimeUtc - Date.UtcNow).TotalHours)

                                ' Counts songs whose first scheduled category is the virtual -101;
                                ' the next count does the same for the simulcast -2.
                                Dim virtualSongCategoryCount = (From i In thisHourInfo.LogItems Where i.ItemType = MyriadItemTypes.Song AndAlso i.SchedulerSettings.GetFirstScheduledAttribute(AttributeTypeInfo.AttributesTypeEnum.Category) = -101).Count
                                eventValues("VirtualSongCategoryCount") = virtualSongCategoryCount

                                Dim simulcastSongCategoryCount = (From i In thisHourInfo.LogItems Where i.ItemType = MyriadItemTypes.Song AndAlso i.SchedulerSettings.GetFirstScheduledAttribute(AttributeTypeInfo.AttributesTypeEnum.Category) = -2).Count
                                eventValues("SimulcastSongCategoryCount") = simulcastSongCategoryCount

                                Dim songsInARow As New List(Of Integer)
                                Dim songCount As Integer = 0

                                ' Measures runs of consecutive songs. For Song, Song, Link, Song,
                                ' Break, Song, Song, Song the runs are 2, 1 and 3, giving an
                                ' average of 2, a minimum of 1 and a maximum of 3.
                                For Each item In thisHourInfo.LogItems
                                    If item.ItemType = MyriadItemTypes.Song Then
                                        songCount += 1
                                    Else
                                        If songCount > 0 Then
                                            songsInARow.Add(songCount)
                                            songCount = 0
                                        End If
                                    End If
                                Next
                                ' The trailing run is added here because the loop only closes a
                                ' run when a non-song follows it.
                                If songCount > 0 Then
                                    songsInARow.Add(songCount)
                                End If

                                If songsInARow.Count > 0 Then
                                    eventValues("AverageSongsInARow") = Math.Round(songsInARow.Average, 2)
                                    eventValues("SongsMinInARow") = songsInARow.Min
                                    eventValues("SongsMaxInARow") = songsInARow.Max
                                Else
                                    eventValues("AverageSongsInARow") = 0
                                    eventValues("SongsMinInARow") = 0
                                    eventValues("SongsMaxInARow") = 0
                                End If

                                Dim rawStationRules = Await hourScheduler.GetActiveStationRulesAsync(showClock)

                                If rawStationRules?.Settings IsNot Nothing Then

                                    For Each mit In {MyriadItemTypes.Song, MyriadItemTypes.Link}

                                        For Each att In Storage.GetAvailableAttributeTypes(schedulePlus, True, False)

                                            Dim criteriaOverrides = (From c In rawStationRules.Settings.GetAttributeTypeCriteria(mit, att).Values Where c.Weighting > 0).ToList

                                            Dim criteriaOverridesWithPreventFollowsCount = (From c In criteriaOverrides Where c.PreventFollowBy IsNot Nothing AndAlso c.PreventFollowBy.Any).Count

                                            ' Share of weighted criteria that also prevent
                                            ' follows, in whole percent: 8 weighted criteria with
                                            ' 2 of them preventing follows gives 25, and no
                                            ' weighted criteria gives 0.
                                            eventValues(mit.EnumName & att.EnumName & "WithPreventFollowsPercent") = Math.Round(If(criteriaOverrides.Count = 0, 0, (100 * criteriaOverridesWithPreventFollowsCount) / criteriaOverrides.Count), 0)

                                        Next

                                        Dim categoryRuleSets = If(mit = MyriadItemTypes.Song, rawStationRules.SongCategoriesRuleSet, rawStationRules.LinkCategoriesRuleSet)
                                        If categoryRuleSets IsNot Nothing Then
                                            ' Share of category rule sets that override the
                                            ' default rules, in whole percent; an empty collection
                                            ' gives 0.
                                            eventValues(mit.EnumName & "CategoriesWithRuleOverridePercent") = Math.Round(If(categoryRuleSets.Values.Count = 0, 0, (100 * (From c In categoryRuleSets.Values Where c.OverrideDefaultRules).Count) / categoryRuleSets.Values.Count), 0)
                                        End If

                                    Next

                                End If

                                _ObjectWatcher.TrackEvent("ScheduledHourEnhanced", eventInfo, eventValues)

                            End If

                        Catch ex As Exception
                            ' A failure while building the hour is recorded in the log history
                            ' with the clock name and the exception message, then reported.
                            destinationLog.LogActionWithDatesToHistory(SecurityLogging.ScheduledLogEventIdsEnum.LogAdded, hourDateTimeUtc, hourDateTimeUtc, String.Format(My.Resources.DatabaseResources.CreatingScheduleTemplate01Text, showClock.ClockName, ex.Message), DirectoryEventStatusEnum.Failed)
                            ReportError(String.Format(My.Resources.DatabaseResources.Filling0InLogText, hourDateTimeUtc.ToLocalTime), ex, .SilentMode)
                        End Try

                    End If 'New Hours

                    hourDateTimeUtc += TimeSpan.FromHours(1)  'Iterate to next hour

                Loop 'For each hour

#End Region

                ' Hour creation is finished; the caller's template progress line is completed
                ' before items are chosen.
                If .CreateScheduleTemplateProgress IsNot Nothing Then
                    .CreateScheduleTemplateProgress.Progress = 100
                    .CreateScheduleTemplateProgress.Success = ProgressItem.SuccessEnum.Completed
                End If

                ' Songs are scheduled before links. With both bypassed the list is empty, so the
                ' category and squash passes do nothing while the save pass still runs.
                Dim linkAndSongItemTypes As New List(Of MyriadItemTypes)

                If Not .BypassSongScheduling Then linkAndSongItemTypes.Add(MyriadItemTypes.Song)
                If Not .BypassLinkScheduling Then linkAndSongItemTypes.Add(MyriadItemTypes.Link)

                If createHoursProgress IsNot Nothing Then
                    createHoursProgress.Caption = My.Resources.DatabaseResources.SchedulingItemsText
                    createHoursProgress.Progress = 10
                End If

                ' One scheduler serves every category pass, so its histories, previous items and
                ' metrics build up across categories and are reported once near the end.
                Dim schedulingHelper As New Scheduler(MyriadDatabase.ScheduleStorage, thisStation.StationId)

                If _MediaPackets IsNot Nothing Then
                    schedulingHelper.SetMediaPackets(_MediaPackets)
                End If

                Await schedulingHelper.LoadFromDatabaseAsync(False, params.SilentMode)

                If _MediaPackets Is Nothing Then
                    _MediaPackets = schedulingHelper.MediaPackets
                End If

#Region "Simulcast Files"

                ' Simulcast files are read only with SchedulePlus and with simulcast import on in
                ' the playout log's settings.
                If schedulePlus AndAlso PlayoutLog.StationSettings.LogImport.EnableSimulcastLogImport Then

                    Dim simulcastFilesToRead As New List(Of SimulcastFileToRead)

                    For Each x In schedulingHourInfos.Values

                        If ct.IsCancellationRequested Then
                            sar.FailureReason = Localisation.My.Resources.GeneralResources.CancelledText
                            sar.SchedulingResult = False
                            ExitMethod2(DebugMode.Progress, "Cancelled during simulcast hour resolution")
                            Return sar
                        End If

                        If x.LogItems IsNot Nothing Then

                            ' Only hours that still have a Bad song or link flagged as a simulcast
                            ' item need a file read.
                            If x.LogItems.Any(Function(item) (item.ItemType = MyriadItemTypes.Song OrElse item.ItemType = MyriadItemTypes.Link) AndAlso
                                                  item.ItemStatus = LogItemStatusEnum.Bad AndAlso
                                                  item.SchedulerSettings.IsSimulcastItem) Then

                                Dim eventAdditional As New Dictionary(Of String, String)

                                ' The clock's own enabled location is bound to the destination
                                ' log's database and station; otherwise the station's main logs
                                ' are used.
                                If x.Clock.Settings.SimulcastLogFilesLocation IsNot Nothing AndAlso x.Clock.Settings.SimulcastLogFilesLocation.IsImportEnabled Then
                                    x.SimulcastLogFilesLocation = x.Clock.Settings.SimulcastLogFilesLocation
                                    x.SimulcastLogFilesLocation.SetMyriadDatabaseStation(destinationLog.MyriadDatabase, destinationLog.StationId)
                                    eventAdditional("IsCustomLocation") = CStr(1)
                                Else
                                    x.SimulcastLogFilesLocation = destinationLog.StationSettings.MainLogs
                                    eventAdditional("IsCustomLocation") = CStr(0)
                                End If

                                eventAdditional("LocationType") = x.SimulcastLogFilesLocation.LocationType.EnumName
                                eventAdditional("Suffix") = x.SimulcastLogFilesLocation.Suffix
                                eventAdditional("UseUTCForFilenames") = x.SimulcastLogFilesLocation.UseUTCForFilenames.ToString
                                eventAdditional("HourOffset") = CStr(If(x.SimulcastLogFilesLocation.UseHourOffset, x.SimulcastLogFilesLocation.HourOffset, 0))

                                ' The file hour is the UTC or the local hour start, moved by any
                                ' configured offset. For example, local 14:00 with an offset of -1
                                ' gives the file for 13:00 on the same date.
                                x.SimulcastLogFileHourDateTime = If(x.SimulcastLogFilesLocation.UseUTCForFilenames, x.HourDateTimeUtc, x.HourDateTimeUtc.ToLocalTime)

                                If x.SimulcastLogFilesLocation.UseHourOffset Then
                                    x.SimulcastLogFileHourDateTime = x.SimulcastLogFileHourDateTime.AddHours(x.SimulcastLogFilesLocation.HourOffset)
                                End If

                                ' Only the first file name for that hour is kept, or Nothing when
                                ' the location returns none.
                                x.SimulcastLogFilename = x.SimulcastLogFilesLocation.GetLogFilenames(x.SimulcastLogFileHourDateTime, False)?.FirstOrDefault

                                ' Hours on the same date that resolve to the same file path share
                                ' one read, so a day of affected hours using one location produces
                                ' a single entry.
                                If Not simulcastFilesToRead.Any(Function(o) o.BaseDate = x.SimulcastLogFileHourDateTime.Date AndAlso o.LogFilesLocation.GetLogFilePath(x.SimulcastLogFileHourDateTime.Date) = x.SimulcastLogFilesLocation.GetLogFilePath(o.BaseDate)) Then
                                    simulcastFilesToRead.Add(New SimulcastFileToRead(x.SimulcastLogFilesLocation, x.SimulcastLogFileHourDateTime.Date, x.SimulcastLogFilename))
                                End If

                                _ObjectWatcher.TrackEvent("PartialSimulcastHourImport", eventAdditional, Nothing)

                            End If

                        End If
                    Next

                    If addHourToLogProgress IsNot Nothing Then
                        addHourToLogProgress.Caption = My.Resources.DatabaseResources.ReadingSimulcastFilesText
                        addHourToLogProgress.Progress = 0
                        addHourToLogProgress.Success = ProgressItem.SuccessEnum.Cancelled
                    End If

                    If chooseItemsProgress IsNot Nothing Then
                        chooseItemsProgress.Caption = ""
                        chooseItemsProgress.Progress = 0
                        chooseItemsProgress.Success = ProgressItem.SuccessEnum.Cancelled
                    End If

                    For Each simulcastFile In simulcastFilesToRead

                        If ct.IsCancellationRequested Then
                            sar.FailureReason = Localisation.My.Resources.GeneralResources.CancelledText
                            sar.SchedulingResult = False
                            ExitMethod2(DebugMode.Progress, "Cancelled during simulcast hour file read")
                            Return sar
                        End If

                        If addHourToLogProgress IsNot Nothing Then
                            addHourToLogProgress.Progress = 100 * (simulcastFilesToRead.IndexOf(simulcastFile) / simulcastFilesToRead.Count)
                        End If

                        If chooseItemsProgress IsNot Nothing Then
                            chooseItemsProgress.Caption = String.Format(My.Resources.DatabaseResources.Reading0Text, simulcastFile.BaseDate.ToLocalTime.ToLongDateString)
                            chooseItemsProgress.Progress = 0
                            chooseItemsProgress.Success = ProgressItem.SuccessEnum.Cancelled
                        End If

                        ' Each file is parsed on a thread-pool thread while this method awaits it,
                        ' so files are still read one after another.
                        Await Task.Run(Async Function()

                                           simulcastFile.LogFilesLocation.ReadSimulcastImports(simulcastFile.LogFileName, simulcastFile.BaseDate, chooseItemsProgress)

                                       End Function)

                    Next

                End If

#End Region

#Region "Category Passes"

                ' Category passes: each item type and category walks the whole range again, so
                ' items chosen in earlier passes are already in the hours.
                For Each mediaItemType In linkAndSongItemTypes

                    If ct.IsCancellationRequested Then
                        sar.FailureReason = Localisation.My.Resources.GeneralResources.CancelledText
                        sar.SchedulingResult = False
                        ExitMethod2(DebugMode.Progress, "Cancelled during item Type pass")
                        Return sar
                    End If

                    Append($"Scheduling  {mediaItemType}s")

                    Dim categoryScheduleOrder = If(mediaItemType = MyriadItemTypes.Song, .SongCategoryScheduleOrder, .LinkCategoryScheduleOrder)

                    ' Inactive categories are dropped for this pass and again for the squash pass.
                    categoryScheduleOrder = (From c In categoryScheduleOrder Where c.IsActive).ToList

                    If createHoursProgress IsNot Nothing Then
                        createHoursProgress.Caption = String.Format(My.Resources.SchedulingResources.Scheduling0Text, MyriadItemTypePluralEnumDescription(mediaItemType))
                    End If

                    If addHourToLogProgress IsNot Nothing Then
                        addHourToLogProgress.Caption = String.Format(My.Resources.SchedulingResources.Scheduling0Text, MyriadItemTypePluralEnumDescription(mediaItemType))
                        addHourToLogProgress.Progress = 100 * (linkAndSongItemTypes.IndexOf(mediaItemType) / linkAndSongItemTypes.Count)
                        addHourToLogProgress.Success = ProgressItem.SuccessEnum.Cancelled
                    End If

                    If chooseItemsProgress IsNot Nothing Then
                        chooseItemsProgress.Caption = String.Format(My.Resources.DatabaseResources.Checking0DecksText, EnumFunctions.EnumDescription(mediaItemType))
                        chooseItemsProgress.Progress = 0
                        chooseItemsProgress.Success = ProgressItem.SuccessEnum.Cancelled
                    End If

                    ' The type's decks are checked and rebuilt if needed before any of its
                    ' categories reads deck items.
                    Await MyriadDatabase.ScheduleStorage.CheckAndRebuildDeckIfNeededAsync(thisStation.StationId, mediaItemType, params.SilentMode)

                    If chooseItemsProgress IsNot Nothing Then
                        chooseItemsProgress.Caption = String.Format(My.Resources.DatabaseResources.Checking0DecksText, EnumFunctions.EnumDescription(mediaItemType))
                        chooseItemsProgress.Progress = 100
                        chooseItemsProgress.Success = ProgressItem.SuccessEnum.Completed
                    End If

                    ' Picks the deck items for the specific Category we want to schedule
                    For Each categoryTask In categoryScheduleOrder

                        If ct.IsCancellationRequested Then
                            sar.FailureReason = Localisation.My.Resources.GeneralResources.CancelledText
                            sar.SchedulingResult = False
                            ExitMethod2(DebugMode.Progress, "Cancelled during category pass order")
                            Return sar
                        End If

                        ' Positive numbers are real categories, -2 is the simulcast copy pass and
                        ' -101 is the virtual category.
                        Dim itemCategory = categoryTask.StationAttribute.AttributeNumber

                        Append2(DebugMode.Progress, $"{mediaItemType} Category: {itemCategory}")

                        If addHourToLogProgress IsNot Nothing Then
                            addHourToLogProgress.Caption = String.Format("'{0}'", categoryTask.StationAttribute.Description)
                            ' The item-type share plus one is multiplied by the category share.
                            ' For example, the second of two types and the third of four
                            ' categories gives (0.5 + 1) × 0.5, which shows as 75.
                            addHourToLogProgress.Progress = 100 * ((linkAndSongItemTypes.IndexOf(mediaItemType) / linkAndSongItemTypes.Count + 1) * (categoryScheduleOrder.IndexOf(categoryTask) / categoryScheduleOrder.Count))
                            addHourToLogProgress.Success = ProgressItem.SuccessEnum.Cancelled
                        End If

                        If chooseItemsProgress IsNot Nothing Then
                            chooseItemsProgress.Caption = My.Resources.DatabaseResources.ChoosingItemsText
                            chooseItemsProgress.Progress = 0
                            chooseItemsProgress.Success = ProgressItem.SuccessEnum.Cancelled
                        End If

                        Dim buildingSimulcast = (itemCategory = -2)
                        Dim simulcastVirtual = (itemCategory = -101)

                        Dim categoryDeckShift As CategoryDeckShifts = Nothing
                        Dim categoryLogShift As CategoryDeckShifts = Nothing
                        ' Shuffle and kick shifts apply only to real categories, and only when
                        ' deck shifts were loaded for SchedulePlus.
                        If itemCategory > 0 Then
                            categoryDeckShift = If(rawStationShifts Is Nothing, Nothing, (From c In rawStationShifts Where AreEqual(c, mediaItemType, itemCategory) AndAlso c.ShiftType = ShiftTypeEnum.Shuffle).FirstOrDefault)
                            categoryLogShift = If(rawStationShifts Is Nothing, Nothing, (From c In rawStationShifts Where AreEqual(c, mediaItemType, itemCategory) AndAlso c.ShiftType = ShiftTypeEnum.Kick).FirstOrDefault)
                        End If

                        ' The deck is read once per category and refreshed only after future moves
                        ' succeed; play-count based moves are attached to the freshly read items.
                        Dim itemCategoryDeckItems = Await ReadAndPopulateDeckItemsAsync(params, thisStation, schedulingHelper, mediaItemType, itemCategory, deckRandom)

                        AssignPlayCountBasedFutureMovesToDeckItems(rawPendingMoves, itemCategoryDeckItems)

                        ' The same hour variable is reused to walk the range again from the start.
                        hourDateTimeUtc = startHourUtc

                        ' The shared scheduler's adjacent counts, caches and rules are cleared so
                        ' each category walk starts without state left over from the previous
                        ' category.
                        schedulingHelper.ResetAdjacentItemCounts()
                        schedulingHelper.ClearCachesAndRules()

                        ' Holds items whose immediate write failed, plus hour starts changed by
                        ' deck shifts, for a second write attempt after this category's walk.
                        Dim summaryItems As New List(Of LogItem)

                        Do While hourDateTimeUtc <= endHourUtc

                            If ct.IsCancellationRequested Then
                                sar.FailureReason = Localisation.My.Resources.GeneralResources.CancelledText
                                sar.SchedulingResult = False
                                ExitMethod2(DebugMode.Progress, "Cancelled during hour walk")
                                Return sar
                            End If

                            If params.IsHourRestricted(hourDateTimeUtc) Then
                                Append($"Skipping {hourDateTimeUtc.ToLocalTime} due to DayHourRestrictions")
                                hourDateTimeUtc += TimeSpan.FromHours(1)
                                Continue Do
                            End If

                            Append2(DebugMode.Progress, $"Scheduling for : {hourDateTimeUtc.ToLocalTime}")

                            ' Both values are percentages of the whole range. With 00:00 to 23:00,
                            ' 11:00 is at about 47.8 and one hour adds 59 minutes of 23 hours,
                            ' about 4.28.
                            Dim percentCompleteThisDay As Double = 100 * (hourDateTimeUtc.Ticks - startHourUtc.Ticks) / (endHourUtc.Ticks - startHourUtc.Ticks)
                            Dim percentCompletePerHour As Double = 100 * TimeSpan.FromMinutes(59).Ticks / (endHourUtc.Ticks - startHourUtc.Ticks)

                            If categoryTask.Progress IsNot Nothing Then
                                categoryTask.Progress.Progress = percentCompleteThisDay
                            End If

                            If chooseItemsProgress IsNot Nothing Then
                                chooseItemsProgress.Progress = 0
                            End If

                            If addHourToLogProgress IsNot Nothing Then
                                addHourToLogProgress.Caption = String.Format("'{0}' ({1})", categoryTask.StationAttribute.Description, ToShortDateTimeString(hourDateTimeUtc.ToLocalTime))
                                addHourToLogProgress.Progress = percentCompleteThisDay + percentCompletePerHour * ((linkAndSongItemTypes.IndexOf(mediaItemType) / linkAndSongItemTypes.Count + 1) * (categoryScheduleOrder.IndexOf(categoryTask) / categoryScheduleOrder.Count))
                            End If

                            Dim thisHourInfo As SchedulingHour = Nothing

                            ' An hour without a record only notes a failure reason and is skipped;
                            ' the walk carries on.
                            If Not schedulingHourInfos.TryGetValue(hourDateTimeUtc, thisHourInfo) Then
                                sar.FailureReason = String.Format(My.Resources.DatabaseResources.NoHourFoundFor0Text, hourDateTimeUtc.ToLocalTime.ToString("g"))
                                Append($"{sar.FailureReason}")
                                hourDateTimeUtc += TimeSpan.FromHours(1)
                                Continue Do
                            End If

                            ' Only hours marked as needing work and holding items are filled.
                            If thisHourInfo.NeedsWork AndAlso thisHourInfo.LogItems IsNot Nothing Then

                                If HasItems(rawPendingMoves) Then

                                    ' These are the pending moves due by this hour's UTC start.
                                    Dim futureMovesIn = (From fm In rawPendingMoves Where fm.MoveDateTimeUtc.HasValue AndAlso fm.MoveDateTimeUtc.Value <= thisHourInfo.HourDateTimeUtc).ToList

                                    If futureMovesIn.Any Then

                                        Append($"Found {futureMovesIn.Count} Future Moves to enact")

                                        ' Deck changes are written first because a successful move
                                        ' replaces the in-memory deck list below, and unsaved
                                        ' positions would be lost.
                                        Await WriteAnyDeckChangesAsync(itemCategoryDeckItems, .SilentMode)

                                        Dim mediaItemFutureMovesPerformed As Integer = 0

                                        For Each futureMove In futureMovesIn

                                            Append($"Performing Future Move: {futureMove.Reference} '{futureMove.Description}'")

                                            Dim moveResult = Await MyriadDatabase.Media.PerformMediaItemFutureMoveAsync(futureMove)

                                            If moveResult IsNot Nothing AndAlso moveResult.Success Then
                                                mediaItemFutureMovesPerformed += 1
                                                ' A move that succeeds is removed so later hours and
                                                ' categories do not repeat it; a failed move stays
                                                ' and is tried again at the next hour.
                                                rawPendingMoves.Remove(futureMove)
                                            End If

                                        Next

                                        ' Packets and the category deck are read again only when
                                        ' at least one move succeeded, and the shared packets
                                        ' field is updated to match.
                                        If mediaItemFutureMovesPerformed > 0 Then

                                            Append($"Re-reading packets after {mediaItemFutureMovesPerformed} Future moves")

                                            Await schedulingHelper.ReadDeckPacketItemsAsync(mediaItemType, thisStation.StationId, Nothing, deckRandom, params.SilentMode)
                                            _MediaPackets = schedulingHelper.MediaPackets

                                            Append($"Re-reading deck after {mediaItemFutureMovesPerformed} Future moves")

                                            itemCategoryDeckItems = Await ReadAndPopulateDeckItemsAsync(params, thisStation, schedulingHelper, mediaItemType, itemCategory, deckRandom)

                                            AssignPlayCountBasedFutureMovesToDeckItems(rawPendingMoves, itemCategoryDeckItems)

                                        End If

                                    End If

                                End If

                                Dim changeCategoryDeckShuffle = False
                                If categoryDeckShift IsNot Nothing Then

                                    ' The shift for the hour is taken by local time; any non-zero
                                    ' value means the deck is shuffled.
                                    Dim hourshift As Integer = categoryDeckShift.GetHourShift(thisHourInfo.HourDateTimeUtc.ToLocalTime)

                                    If hourshift <> 0 Then
                                        changeCategoryDeckShuffle = True
                                    End If

                                End If

                                Dim doCategoryDeckKicks As Integer = 0

                                If categoryLogShift IsNot Nothing Then
                                    doCategoryDeckKicks = categoryLogShift.GetHourShift(thisHourInfo.HourDateTimeUtc.ToLocalTime)
                                End If

                                ' A deck of one item cannot change order, so shifts need at least
                                ' two items and either a shuffle or a positive kick count.
                                If itemCategoryDeckItems.Count > 1 AndAlso (changeCategoryDeckShuffle OrElse doCategoryDeckKicks > 0) Then

                                    Dim existingItem = thisHourInfo.LogItems.FirstOrDefault(Function(i) i.ItemType = MyriadItemTypes.HourStartList)

                                    If existingItem IsNot Nothing Then

                                        Dim hourStartHelperCats As New ILog.HourStartItem(existingItem)

                                        ' The hour start records which type and category were
                                        ' already shifted, so scheduling the same hour again does
                                        ' not shift that deck a second time.
                                        If Not hourStartHelperCats.IsDeckShifted(mediaItemType, itemCategory) Then

                                            If changeCategoryDeckShuffle Then
                                                Append2(DebugMode.Progress, $"{mediaItemType} Category: {itemCategory} SHUFFLE")
                                                ' After shuffling, positions are renumbered in steps
                                                ' of 30 from 30, so four items get 30, 60, 90 and
                                                ' 120.
                                                itemCategoryDeckItems = CType(RandomizeList(itemCategoryDeckItems), List(Of Scheduler.CategoryItem))
                                                Dim position = 30
                                                For Each item In itemCategoryDeckItems
                                                    item.MediaDeckItem.Position = position
                                                    item.MediaDeckItem.SaveNeeded = True
                                                    position += 30
                                                Next
                                                hourStartHelperCats.SetDeckShifted(mediaItemType, itemCategory)
                                                ' The shifted marks are stored in the hour start's
                                                ' fourth information string.
                                                existingItem.InformationString(3) = hourStartHelperCats.ShiftsString
                                                existingItem.SaveNeeded = True
                                            End If

                                            If doCategoryDeckKicks <> 0 Then
                                                Append2(DebugMode.Progress, $"{mediaItemType} Category: {itemCategory} KICK by {doCategoryDeckKicks}")
                                                ' Each kick moves the first item to the end with a
                                                ' position 30 past the last. For example, positions
                                                ' 30, 60, 90 kicked once become 60, 90 and then the
                                                ' old first item at 120. A negative count moves
                                                ' nothing.
                                                For localKickCounter As Integer = 1 To doCategoryDeckKicks
                                                    Dim tempDeckItem = itemCategoryDeckItems(0)
                                                    itemCategoryDeckItems.RemoveAt(0)
                                                    tempDeckItem.MediaDeckItem.Position = itemCategoryDeckItems.Last.MediaDeckItem.Position + 30
                                                    tempDeckItem.MediaDeckItem.SaveNeeded = True
                                                    itemCategoryDeckItems.Add(tempDeckItem)
                                                Next
                                                hourStartHelperCats.SetDeckShifted(mediaItemType, itemCategory)
                                                existingItem.InformationString(3) = hourStartHelperCats.ShiftsString
                                                existingItem.SaveNeeded = True
                                            End If

                                            Dim additionalEventInfo As New Dictionary(Of String, String)
                                            Dim additionalValues As New Dictionary(Of String, Double)

                                            additionalEventInfo("itemType") = mediaItemType.EnumName
                                            additionalEventInfo("doShuffle") = CStr(changeCategoryDeckShuffle)
                                            additionalEventInfo("doKicks") = CStr(doCategoryDeckKicks > 0)
                                            additionalValues("kickCount") = doCategoryDeckKicks
                                            additionalValues("categoryNumber") = itemCategory
                                            additionalValues("categoryItemCount") = itemCategoryDeckItems.Count

                                            _ObjectWatcher.TrackEvent("DeckShifted", additionalEventInfo, additionalValues)

                                        End If

                                        ' The hour start is written in this category's retry write
                                        ' after the walk, and again by the save pass if still
                                        ' unsaved.
                                        If existingItem.SaveNeeded Then
                                            summaryItems.Add(existingItem)
                                        End If

                                    End If

                                End If

                                ' Rules start from the hour's clock and may be swapped by a time
                                ' event part way through the hour.
                                Dim activeStationRules = Await schedulingHelper.GetActiveStationRulesAsync(thisHourInfo.Clock)

                                Append2(DebugMode.ErrorDetail, $"stationRules: '{If(activeStationRules Is Nothing, "(Unknown)", activeStationRules.RulesName)}'")

                                schedulingHelper.SchedulingMetrics.CountRulesFromClock(thisHourInfo.Clock, activeStationRules)

                                Dim chooseParams As New Scheduler.ChooseItemsParams With {.RelatedSchedulingHours = schedulingHourInfos, .Clock = thisHourInfo.Clock,
                                                                                         .SelectedAskedYear = thisHourInfo.SelectedAskedYear, .DestinationDateTimeUtc = hourDateTimeUtc,
                                                                                         .DateTimeUtcToSeparateFrom = hourDateTimeUtc, .StationId = thisStation.StationId,
                                                                                         .AttributesStationId = destinationLog.AttributesStationId, .ExpectedUse = Scheduler.ChooseItemsParams.ExpectedUseEnum.Log,
                                                                                         .ReadItemsProgress = addHourToLogProgress, .ChooseItemsProgress = chooseItemsProgress,
                                                                                         .ReturnRejectedItems = destinationLog.StationSettings.Scheduling.KeepTestedItemsList,
                                                                                         .SilentMode = params.SilentMode}

                                Append($"Current hour contains {thisHourInfo.LogItems.Count} items")

                                ' The loop walks a copy, so bound items inserted into the hour's
                                ' live list are not visited in this walk, and previous and
                                ' following refer to the copy.
                                Dim thisHourLogItemsList = thisHourInfo.LogItems.ToList

                                ' simulcastItems is the one-based position in the simulcast list
                                ' used for the next copy. With SkipLocallyScheduledSimulcastItems
                                ' it equals the item's position among this type's items, otherwise
                                ' it counts only simulcast-flagged items. For local, simulcast,
                                ' simulcast the two modes pick entries 2 and 3, or 1 and 2.
                                Dim simulcastItems = 0

                                Dim classItem = 0

                                Dim simulcastLogItems As List(Of LogItem) = Nothing

                                ' Simulcast items are taken from the hour only during the -2 pass.
                                If buildingSimulcast AndAlso thisHourInfo.SimulcastLogItems IsNot Nothing Then
                                    simulcastLogItems = thisHourInfo.GetSimulcastItemsByType(mediaItemType)
                                End If

                                ' For the virtual pass, an hour holding -101 items takes its deck
                                ' from the active station rules; when none come back, the previous
                                ' deck stays.
                                If simulcastVirtual Then
                                    If thisHourLogItemsList.Any(Function(item) item.SchedulerSettings.HasScheduledAttribute(AttributeTypeInfo.AttributesTypeEnum.Category, -101)) Then

                                        Dim virtualCategoryDeckItems = Await schedulingHelper.GetVirtualCategoryItemsAsync(activeStationRules, thisHourInfo.HourDateTimeUtc)

                                        If virtualCategoryDeckItems IsNot Nothing Then
                                            itemCategoryDeckItems = virtualCategoryDeckItems
                                        End If

                                    End If
                                End If

                                For i = 0 To thisHourLogItemsList.Count - 1

                                    If ct.IsCancellationRequested Then
                                        sar.FailureReason = Localisation.My.Resources.GeneralResources.CancelledText
                                        sar.SchedulingResult = False
                                        ExitMethod2(DebugMode.Progress, "Cancelled during scheduled category")
                                        Return sar
                                    End If

                                    Dim currentLogItem = thisHourLogItemsList(i)
                                    Dim previous = If(i > 0, thisHourLogItemsList(i - 1), Nothing)
                                    Dim following = If(i < thisHourLogItemsList.Count - 1, thisHourLogItemsList(i + 1), Nothing)

                                    Dim logItemProgress = Math.Round(percentCompleteThisDay + percentCompletePerHour * i / thisHourLogItemsList.Count, 1)

                                    If categoryTask.Progress IsNot Nothing Then
                                        categoryTask.Progress.Progress = logItemProgress
                                    End If

                                    If chooseItemsProgress IsNot Nothing Then
                                        chooseItemsProgress.Progress = Math.Round(100 * i / thisHourLogItemsList.Count, 1)
                                    End If

                                    ' Each item is chosen for its own sequence base and separated
                                    ' from its own estimated start rather than from the hour
                                    ' start.
                                    chooseParams.DestinationDateTimeUtc = currentLogItem.SequenceBaseDateTimeUtc
                                    chooseParams.DateTimeUtcToSeparateFrom = currentLogItem.EstimatedStartDateTimeUtc

                                    If currentLogItem.ItemType = MyriadItemTypes.HourStartList Then

                                        Append($"Hour Start: Resetting Adjacent Counts ({currentLogItem.ReferenceDateTimeUtc.ToLocalTime})")

                                        ' Adjacent counts restart at each hour start, so adjacency
                                        ' limits do not carry from one hour into the next.
                                        schedulingHelper.ResetAdjacentItemCounts()

                                    ElseIf currentLogItem.ItemType = MyriadItemTypes.TimeEventItemType Then

                                        ' A time event whose first information value is positive
                                        ' names station rules; different rules replace the active
                                        ' rules for the remaining items of the hour.
                                        If currentLogItem.Information(1) > 0 Then

                                            ' New Station Time Event detected
                                            Dim alternateStationRules = Await schedulingHelper.GetOrReadStationRulesAsync(CInt(currentLogItem.Information(1)))

                                            If alternateStationRules IsNot Nothing AndAlso (activeStationRules Is Nothing OrElse alternateStationRules.RulesReference <> activeStationRules.RulesReference) Then

                                                activeStationRules = alternateStationRules

                                                ' In the virtual pass with SchedulePlus, a rules
                                                ' change also brings a fresh virtual deck.
                                                If schedulePlus And simulcastVirtual Then
                                                    If thisHourLogItemsList.Any(Function(item) item.SchedulerSettings.HasScheduledAttribute(AttributeTypeInfo.AttributesTypeEnum.Category, -101)) Then

                                                        Dim virtualCategoryDeckItems = Await schedulingHelper.GetVirtualCategoryItemsAsync(activeStationRules, thisHourInfo.HourDateTimeUtc)

                                                        If virtualCategoryDeckItems IsNot Nothing Then
                                                            itemCategoryDeckItems = virtualCategoryDeckItems
                                                        End If

                                                    End If
                                                End If

                                            End If

                                        End If

                                    ElseIf currentLogItem.ItemType = mediaItemType Then

                                        ' Counts every item of the current type in the hour, good
                                        ' or bad, for simulcast positions.
                                        classItem += 1

                                        If currentLogItem.SchedulerSettings.IsSimulcastItem Then

                                            If thisHourInfo.SimulcastLogFilesLocation?.SkipLocallyScheduledSimulcastItems Then
                                                simulcastItems = classItem
                                            Else
                                                simulcastItems += 1
                                            End If

                                        End If

                                        ' Good items are stored as the previous item and fed into
                                        ' the histories, so later choices in this walk are
                                        ' separated from them.
                                        If (currentLogItem.ItemStatus And LogItemStatusEnum.Good) <> 0 Then

                                            schedulingHelper.StorePreviousItem(currentLogItem)

                                            With currentLogItem

                                                schedulingHelper.UpdateHistoriesWithScheduledItem(.MediaId, .EstimatedStartDateTimeUtc, .ItemTitleId, (From a In .Artists Select a.ArtistId).ToList, 0)

                                            End With

                                        ElseIf currentLogItem.ItemStatus = LogItemStatusEnum.Bad Then

                                            ' Only Bad items scheduled for this category are
                                            ' filled; Bad items of other categories are just
                                            ' stored as the previous item.
                                            If currentLogItem.SchedulerSettings.HasScheduledAttribute(AttributeTypeInfo.AttributesTypeEnum.Category, itemCategory) Then

                                                If buildingSimulcast Then

                                                    ' A copy needs SchedulePlus and enough simulcast
                                                    ' items to reach the current position; otherwise the
                                                    ' item stays as it is.
                                                    If schedulePlus AndAlso simulcastLogItems IsNot Nothing AndAlso simulcastLogItems.Count >= simulcastItems Then

                                                        Dim simulcastItem As LogItem = simulcastLogItems(simulcastItems - 1)

                                                        If simulcastItem IsNot Nothing Then

                                                            ' A positive media id makes the item good in the
                                                            ' schedule; otherwise it waits for media.
                                                            currentLogItem.ItemStatus = If(simulcastItem.MediaId > 0, LogItemStatusEnum.GoodInSchedule, LogItemStatusEnum.PendingMedia)

                                                            If simulcastItem.MediaItem IsNot Nothing Then

                                                                ' With a known media item the log item is filled
                                                                ' from it, keeping its chain type, and sweepers are
                                                                ' then chained as sweeps.
                                                                destinationLog.FillExistingLogItemFromMediaItem(currentLogItem, simulcastItem.MediaItem, MyriadLog.FillLogItemChainTypeEnum.LeaveIntact)

                                                                If simulcastItem.MediaItem.IsSweeper Then
                                                                    currentLogItem.ChainType = LogItemChainTypeEnum.Sweep
                                                                End If

                                                            Else
                                                                'Import only the item details from the log files
                                                                currentLogItem.MediaId = simulcastItem.MediaId
                                                                ' Without a media item only identity details are
                                                                ' copied, and an external reference marks the item
                                                                ' as waiting for media.
                                                                currentLogItem.MediaExternalReference = simulcastItem.MediaExternalReference
                                                                currentLogItem.ItemTitle = simulcastItem.ItemTitle
                                                                currentLogItem.ForceItemSubTitle = simulcastItem.ForceItemSubTitle
                                                                currentLogItem.Artists = simulcastItem.Artists
                                                                If currentLogItem.MediaExternalReference > "" Then
                                                                    currentLogItem.ItemStatus = LogItemStatusEnum.PendingMedia
                                                                End If
                                                            End If

                                                            If thisHourInfo.SimulcastLogFilesLocation?.PreserveSchedulingAttributes Then

                                                                ' The lists are replaced only when the simulcast
                                                                ' item has entries, so an empty source keeps the
                                                                ' local attributes.
                                                                If simulcastItem.SchedulerSettings.ItemAttributes.Any Then 'Cant add only missing ones - have to replace them all
                                                                    currentLogItem.SchedulerSettings.ItemAttributes = simulcastItem.SchedulerSettings.ItemAttributes
                                                                End If

                                                                If simulcastItem.SchedulerSettings.PreventedAttributes.Any Then
                                                                    currentLogItem.SchedulerSettings.PreventedAttributes = simulcastItem.SchedulerSettings.PreventedAttributes
                                                                End If

                                                                ' For each attribute type from Category to Band, the
                                                                ' first scheduled value goes into the information
                                                                ' slot one past the type's enum value, with its
                                                                ' description beside it when the attribute exists.
                                                                For attributeType = AttributeTypeInfo.AttributesTypeEnum.Category To AttributeTypeInfo.AttributesTypeEnum.Band

                                                                    Dim index = 1 + attributeType

                                                                    Dim attributeValue = currentLogItem.SchedulerSettings.GetFirstScheduledAttribute(attributeType)

                                                                    If attributeValue <> 0 Then

                                                                        currentLogItem.Information(index) = attributeValue
                                                                        Dim sa = MyriadDatabase.GetStationAttribute(stationAttributesId, mediaItemType, attributeType, attributeValue)

                                                                        If sa IsNot Nothing Then
                                                                            currentLogItem.InformationString(index) = sa.Description
                                                                        End If

                                                                    End If

                                                                Next

                                                            End If

                                                            If simulcastItem.SchedulerSettings.StartYear IsNot Nothing Then
                                                                currentLogItem.SchedulerSettings.StartYear = simulcastItem.SchedulerSettings.StartYear
                                                            End If

                                                            If simulcastItem.SchedulerSettings.EndYear IsNot Nothing Then
                                                                currentLogItem.SchedulerSettings.EndYear = simulcastItem.SchedulerSettings.EndYear
                                                            End If

                                                            currentLogItem.SchedulerSettings.IsSimulcastItem = True

                                                            currentLogItem.SaveNeeded = True

                                                            ' A bound item is added before or after the filled
                                                            ' item, unless links are not allowed next to bound
                                                            ' items and a link is already next to it on that
                                                            ' side.
                                                            If currentLogItem.MediaItem?.HasBoundItem Then

                                                                Dim addBoundItem As Boolean = True

                                                                If Not destinationLog.StationSettings.LogEditing.AllowBoundItemsNextToLinks Then
                                                                    Select Case currentLogItem.MediaItem.BoundItemPosition
                                                                        Case MediaItem.BoundItemPositionEnum.Before
                                                                            If previous IsNot Nothing AndAlso previous.ItemType = MyriadItemTypes.Link Then
                                                                                addBoundItem = False
                                                                            End If
                                                                        Case MediaItem.BoundItemPositionEnum.After
                                                                            If following IsNot Nothing AndAlso following.ItemType = MyriadItemTypes.Link Then
                                                                                addBoundItem = False
                                                                            End If
                                                                    End Select
                                                                End If

                                                                If addBoundItem Then
                                                                    Dim boundLogItem = destinationLog.GetNewLogItemFromMediaId(currentLogItem.MediaItem.BoundItemMediaId)
                                                                    If boundLogItem IsNot Nothing Then
                                                                        boundLogItem.SaveNeeded = True
                                                                        ' The position is looked up in the live list, which
                                                                        ' earlier bound inserts may have moved away from the
                                                                        ' loop index.
                                                                        Dim itemIndex = thisHourInfo.LogItems.IndexOf(currentLogItem)
                                                                        If currentLogItem.MediaItem.BoundItemPosition = MediaItem.BoundItemPositionEnum.Before Then
                                                                            boundLogItem.ItemSequence = destinationLog.GetInsertSequenceBefore(currentLogItem.ItemSequence, False, True)
                                                                            thisHourInfo.LogItems.Insert(itemIndex, boundLogItem)
                                                                        Else
                                                                            boundLogItem.ItemSequence = destinationLog.GetInsertSequenceAfter(currentLogItem.ItemSequence, False, True)
                                                                            thisHourInfo.LogItems.Insert(itemIndex + 1, boundLogItem)
                                                                        End If
                                                                    End If
                                                                End If

                                                            End If

                                                            schedulingHelper.StorePreviousItem(currentLogItem)

                                                        End If

                                                    Else

                                                        schedulingHelper.StorePreviousItem(currentLogItem)

                                                    End If

                                                Else

                                                    ' The outcome is judged from currentLogItem's status
                                                    ' afterwards, not from the returned result, so the
                                                    ' call is expected to update the item in place.
                                                    Dim result = Await schedulingHelper.ScheduleLogItemAsync(chooseParams, destinationLog, thisHourInfo.LogItems, schedulePlus, hourDateTimeUtc,
                                                            mediaItemType, itemCategory, itemCategoryDeckItems, activeStationRules, currentLogItem)

                                                    Append2(DebugMode.Progress, $"SchedulingResult {If(result.LogItem Is Nothing, "Failed", result.LogItem.ToString & $" ({result.LogItem.ItemStatus})")}")

                                                    If (currentLogItem.ItemStatus And LogItemStatusEnum.Bad) <> 0 Then

                                                        ' A still-Bad item is saved only when it carries
                                                        ' rejected items, which the scheduler returns when
                                                        ' the station keeps tested item lists.
                                                        If currentLogItem.RejectedItems IsNot Nothing AndAlso currentLogItem.RejectedItems.Count > 0 Then
                                                            currentLogItem.SaveNeeded = True
                                                        End If

                                                    Else

                                                        currentLogItem.SaveNeeded = True

                                                        If currentLogItem.MediaItem?.HasBoundItem Then

                                                            Dim addBoundItem As Boolean = True

                                                            If Not destinationLog.StationSettings.LogEditing.AllowBoundItemsNextToLinks Then
                                                                Select Case currentLogItem.MediaItem.BoundItemPosition
                                                                    Case MediaItem.BoundItemPositionEnum.Before
                                                                        If previous IsNot Nothing AndAlso previous.ItemType = MyriadItemTypes.Link Then
                                                                            addBoundItem = False
                                                                        End If
                                                                    Case MediaItem.BoundItemPositionEnum.After
                                                                        If following IsNot Nothing AndAlso following.ItemType = MyriadItemTypes.Link Then
                                                                            addBoundItem = False
                                                                        End If
                                                                End Select
                                                            End If

                                                            If addBoundItem Then
                                                                Dim boundLogItem = destinationLog.GetNewLogItemFromMediaId(currentLogItem.MediaItem.BoundItemMediaId)
                                                                If boundLogItem IsNot Nothing Then
                                                                    boundLogItem.SaveNeeded = True
                                                                    Dim itemIndex = thisHourInfo.LogItems.IndexOf(currentLogItem)
                                                                    If currentLogItem.MediaItem.BoundItemPosition = MediaItem.BoundItemPositionEnum.Before Then
                                                                        boundLogItem.ItemSequence = destinationLog.GetInsertSequenceBefore(currentLogItem.ItemSequence, False, True)
                                                                        thisHourInfo.LogItems.Insert(itemIndex, boundLogItem)
                                                                    Else
                                                                        boundLogItem.ItemSequence = destinationLog.GetInsertSequenceAfter(currentLogItem.ItemSequence, False, True)
                                                                        thisHourInfo.LogItems.Insert(itemIndex + 1, boundLogItem)
                                                                    End If
                                                                End If
                                                            End If

                                                        End If

                                                    End If

                                                End If

                                            Else

                                                schedulingHelper.StorePreviousItem(currentLogItem)

                                            End If

                                        End If

                                    End If

                                    ' A successful write clears the flag; anything still unsaved
                                    ' goes on the list for the retry after the walk, and bound
                                    ' items are left to the save pass.
                                    If currentLogItem.SaveNeeded Then
                                        If destinationLog.WriteItem(currentLogItem, False, True) Then
                                            currentLogItem.SaveNeeded = False
                                        End If
                                    End If

                                    If currentLogItem.SaveNeeded Then
                                        summaryItems.Add(currentLogItem)
                                    End If

                                Next

                            End If

                            If categoryTask.Progress IsNot Nothing Then
                                categoryTask.Progress.Progress = 100
                            End If

                            hourDateTimeUtc += TimeSpan.FromHours(1)

                        Loop

                        If summaryItems.Count > 0 Then

                            If chooseItemsProgress IsNot Nothing Then
                                chooseItemsProgress.Caption = My.Resources.DatabaseResources.SavingItemsText
                                chooseItemsProgress.Success = ProgressItem.SuccessEnum.Cancelled
                                chooseItemsProgress.Progress = 0
                            End If

                            ' New items need a positive sequence base before WriteNewItem is
                            ' tried; existing items are updated by reference.
                            For Each summaryItem In summaryItems
                                If summaryItem.SaveNeeded Then
                                    If chooseItemsProgress IsNot Nothing Then
                                        chooseItemsProgress.Progress = Math.Round(90 * (summaryItems.IndexOf(summaryItem) / summaryItems.Count), 1)
                                    End If
                                    If summaryItem.Reference = 0 Then
                                        If summaryItem.SequenceBase > 0 AndAlso destinationLog.WriteNewItem(summaryItem, False, True, .SilentMode) Then
                                            summaryItem.SaveNeeded = False
                                        End If
                                    Else
                                        If destinationLog.WriteItem(summaryItem, False, .SilentMode) Then
                                            summaryItem.SaveNeeded = False
                                        End If
                                    End If
                                End If
                            Next

                        End If

                        ' Each category's deck changes are written after its walk; the virtual
                        ' category's deck is not written.
                        If Not simulcastVirtual Then
                            Await WriteAnyDeckChangesAsync(itemCategoryDeckItems, .SilentMode)
                        End If

                    Next categoryTask

                Next mediaItemType

#End Region

#Region "Save Hours"

                If createHoursProgress IsNot Nothing Then
                    createHoursProgress.Progress = 80
                    createHoursProgress.Caption = My.Resources.DatabaseResources.SavingScheduledLogText
                End If

                If addHourToLogProgress IsNot Nothing Then
                    addHourToLogProgress.Caption = ""
                    addHourToLogProgress.Success = ProgressItem.SuccessEnum.Cancelled
                End If

                ' Save pass: every hour record with items is saved, including restricted and
                ' skipped hours. Values(n) takes the nth record in the dictionary's enumeration
                ' order.
                For n = 0 To schedulingHourInfos.Values.Count - 1

                    Dim savingHour = schedulingHourInfos.Values(n)

                    If savingHour?.LogItems IsNot Nothing Then

                        If addHourToLogProgress IsNot Nothing Then
                            addHourToLogProgress.Caption = String.Format(My.Resources.DatabaseResources.Saving0Text, savingHour.HourDateTimeUtc.ToLocalTime.ToString("g"))
                            addHourToLogProgress.Success = ProgressItem.SuccessEnum.Cancelled
                            addHourToLogProgress.Progress = 100 * (n / schedulingHourInfos.Count)
                        End If

                        If chooseItemsProgress IsNot Nothing Then
                            chooseItemsProgress.Caption = My.Resources.DatabaseResources.SavingItemsText
                            chooseItemsProgress.Success = ProgressItem.SuccessEnum.Cancelled
                            chooseItemsProgress.Progress = 0
                        End If

                        For Each hourLogItem In savingHour.LogItems
                            If hourLogItem.SaveNeeded Then
                                If chooseItemsProgress IsNot Nothing Then
                                    chooseItemsProgress.Progress = 90 * (savingHour.LogItems.IndexOf(hourLogItem) / savingHour.LogItems.Count)
                                End If
                                ' A zero reference means the item has never been written, so it is
                                ' created rather than updated.
                                If hourLogItem.Reference = 0 Then
                                    If destinationLog.WriteNewItem(hourLogItem, False, True, .SilentMode) Then
                                        hourLogItem.SaveNeeded = False
                                    End If
                                Else
                                    If destinationLog.WriteItem(hourLogItem, False, .SilentMode) Then
                                        hourLogItem.SaveNeeded = False
                                    End If
                                End If
                            End If
                        Next

                        If chooseItemsProgress IsNot Nothing Then
                            chooseItemsProgress.Caption = My.Resources.DatabaseResources.UpdatingLogTimingText
                            chooseItemsProgress.Progress = 90
                        End If

                        ' Start times are recalculated from the first index of the hour's sequence
                        ' base, using auto-fade details, and timing changes are written back.
                        Dim updateStartTimesStructure As New ILog.UpdateStartTimesStructure With {.StartSequenceBase = LogItemSequence.GetSequenceBaseFromUtcDateTime(savingHour.HourDateTimeUtc), .StartSequenceIndex = 0, .BaseStartDateTimeUtc = savingHour.HourDateTimeUtc, .UseAutoFadeInfo = True, .WriteTimingChanges = True}

                        Dim success = destinationLog.UpdateHourStartTimes(updateStartTimesStructure, .SilentMode)

                        If addHourToLogProgress IsNot Nothing Then
                            addHourToLogProgress.Progress = 100 * ((n + 1) / schedulingHourInfos.Count)
                            addHourToLogProgress.Success = If(success, ProgressItem.SuccessEnum.Completed, ProgressItem.SuccessEnum.Failed)
                        End If

                        If chooseItemsProgress IsNot Nothing Then
                            chooseItemsProgress.Progress = 100
                            chooseItemsProgress.Success = If(success, ProgressItem.SuccessEnum.Completed, ProgressItem.SuccessEnum.Failed)
                        End If

                    End If

                Next

#End Region

                ' Metrics gathered by the shared scheduler across all category passes are reported
                ' once.
                schedulingHelper.SchedulingMetrics.ReportSchedulingMetrics(_ObjectWatcher, schedulePlus)

#Region "Squash Decks"

                ' Each active category's deck is squashed, including the simulcast and virtual
                ' entries, using this instance's StationId.
                For Each itemType In linkAndSongItemTypes

                    If createHoursProgress IsNot Nothing Then
                        createHoursProgress.Progress = 90
                    End If

                    If addHourToLogProgress IsNot Nothing Then
                        addHourToLogProgress.Caption = String.Format(My.Resources.DatabaseResources.Squashing0DecksText, EnumFunctions.EnumDescription(itemType))
                        addHourToLogProgress.Progress = 25 + 75 * (linkAndSongItemTypes.IndexOf(itemType) / linkAndSongItemTypes.Count)
                        addHourToLogProgress.Success = ProgressItem.SuccessEnum.Cancelled
                    End If

                    Dim categoryInfo = If(itemType = MyriadItemTypes.Song, .SongCategoryScheduleOrder, .LinkCategoryScheduleOrder)

                    categoryInfo = (From c In categoryInfo Where c.IsActive).ToList

                    For Each sac In categoryInfo

                        Dim category = sac.StationAttribute.AttributeNumber

                        If chooseItemsProgress IsNot Nothing Then
                            chooseItemsProgress.Caption = String.Format("{0}", sac.StationAttribute.Description)
                            chooseItemsProgress.Progress = 100 * (categoryInfo.IndexOf(sac) / categoryInfo.Count)
                            chooseItemsProgress.Success = ProgressItem.SuccessEnum.Cancelled
                        End If

                        Dim success = Await MyriadDatabase.ScheduleStorage.SquashDeckAsync(StationId, itemType, category, True)

                        If chooseItemsProgress IsNot Nothing Then
                            chooseItemsProgress.Progress = 100 * ((categoryInfo.IndexOf(sac) + 1) / categoryInfo.Count)
                            chooseItemsProgress.Success = If(success, ProgressItem.SuccessEnum.Completed, ProgressItem.SuccessEnum.Failed)
                        End If

                    Next

                Next

#End Region

                If addHourToLogProgress IsNot Nothing Then
                    addHourToLogProgress.Caption = My.Resources.DatabaseResources.SquashedDecksText
                    addHourToLogProgress.Progress = 100
                    addHourToLogProgress.Success = ProgressItem.SuccessEnum.Completed
                End If

                If createHoursProgress IsNot Nothing Then
                    createHoursProgress.Caption = My.Resources.DatabaseResources.SchedulingCompleteText
                    createHoursProgress.Progress = 100
                    createHoursProgress.Success = ProgressItem.SuccessEnum.Completed
                End If

                ' History is written only when at least one hour was not restricted, and its
                ' status follows the final SchedulingResult.
                If schedulingResult Then
                    destinationLog.LogActionWithDatesToHistory(SecurityLogging.ScheduledLogEventIdsEnum.LogAdded, startHourUtc, endHourUtc, String.Format(My.Resources.DatabaseResources.ScheduledByMyriadScheduleReasonColon0Text, EnumFunctions.EnumDescription(params.Reason)), params.LogEventsAsSystemEvent, If(sar.SchedulingResult, DirectoryEventStatusEnum.Success, DirectoryEventStatusEnum.Failed))
                End If

                ' The hours-changed event covers the whole requested range, whatever was actually
                ' scheduled.
                destinationLog.TriggerHoursChangedEvent(New ILog.LogHoursChangedEventArgs(startHourUtc, endHourUtc, ILog.HoursChangeTypeEnum.HoursScheduled))

                ExitMethod2(DebugMode.Progress, "Returning " & sar.ToString)
                Return sar

            Catch ex As OperationCanceledException
                sar.FailureReason = Localisation.My.Resources.GeneralResources.CancelledText
                sar.SchedulingResult = False
                ExitMethod2(DebugMode.Progress, "Cancelled during determination phase")
                Return sar
            Catch ex As Exception
                ' ReportError's return value becomes the failure reason shown to the caller.
                sar.FailureReason = ReportError(My.Resources.DatabaseResources.SchedulingLogText, ex, params.SilentMode, False)
                sar.SchedulingResult = False
                ExitMethod2(DebugMode.Progress, sar.FailureReason)
                Return sar
            Finally
                ' Paths above that already released the bar set it to Nothing, so it is released
                ' here only if it is still held.
                If schedulingProgress IsNot Nothing AndAlso havePriorScheduleProgress Then
                    .AppCallback.ReleaseDockedProgressBar(.Sender, schedulingProgress)
                    schedulingProgress = Nothing
                End If
            End Try

        End With

    End Function

#End Region

End Class
