' Recomputes how the log's remaining items line up against the next timed event (an hour start, a
' segue or a stop) and, when AutoTrim is enabled and this engine holds on-air control, changes
' those items so the log lands on that time. The one method first re-reads hour start times from
' the log, may ask the split manager for fresh lengths, and may wait briefly before continuing. It
' then undoes earlier trims and drops, may insert scheduled filler, and drops, stretches and fades
' items until the overrun is used up. Pending changes are saved in one transaction on a separate
' connection and pushed to the live engine items, and hour start times are re-read with timing
' writes enabled. All results go into the QaeState passed in or held by the engine, and listeners
' are told through timing-updated and AutoTrim start, abandon and finish events.
#Region "Imports"

Imports System.Data.Common
Imports System.Data.SqlClient
Imports System.Threading
Imports GaldeLio.Common6
Imports GaldeLio.Common6.ModMath
Imports GaldeLio.Common6.UI
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.Notifications
Imports GaldeLio.MyriadDatabaseCore6.Schedule
Imports GaldeLio.MyriadDatabaseCore6.UI
Imports GaldeLio.MyriadMediaEngineCore6
Imports Microsoft.AspNet.SignalR.Client
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Converters

#End Region

Partial Public Class QnxtAudioEngine
    Inherits QaeBase
    Implements IQae


#Region "AutoTrim/Auto-fill Methods"

    ''' <summary>
    ''' Returns False when a precondition fails, the first timing read fails, the working list is
    ''' empty, or the run is abandoned because cutting cannot help. Returns True when no AutoTrim
    ''' work is needed, when the run is cancelled after the wait, or when all steps finish. With
    ''' runDelayed set, pending timing changes are written before a 750 ms wait, and the main item
    ''' is checked again afterwards. The token is only observed by that wait and by the single check
    ''' after it.
    ''' </summary>
    Private Async Function UpdateLogItemTimingInternalAsync(ByVal [params] As UpdateLogItemTimingParams, ByVal runDelayed As Boolean, token As CancellationToken) As Task(Of Boolean)
        ' The sequence number only tags this call's log lines so that overlapping runs can be told
        ' apart. The counter is atomic and goes back to zero once it passes one million, so the
        ' tags stay short.
        Dim currentSeqCount As Integer = Interlocked.Increment(_UpdateLogItemSeqCount)
        If currentSeqCount > 1000000 Then
            Interlocked.Exchange(_UpdateLogItemSeqCount, 0)
        End If
        ' Every exit below goes through ExitMethod2 with the same sequence tag, so each entry line
        ' in the debug log can be matched to exactly one exit line.
        EnterMethod2(DebugMode.Normal, $"(Seq:{currentSeqCount}) StationId:{StationId}, runDelayed:{runDelayed}")

        ' These totals are all durations. "Time remain in log" is the main item's remaining play
        ' time plus the base time of later items up to the next time point. "Time required" is the
        ' wall-clock gap to that point. Most of the method works on the difference between the
        ' two.
        Dim mainItemSeq As LogItemSequence
        Dim mainItemTimeRemaining As TimeSpan
        Dim mainItemTimePlayed As TimeSpan
        Dim timeRequiredToNextTime As TimeSpan
        Dim timeRemainInLog As TimeSpan
        Dim nextTimeType As QaeState.NextTimeItemTypeEnum
        Dim nextTimeDateUtc As DateTime
        Dim baseTimeRemain As TimeSpan
        Dim timeAffectingEarly As TimeSpan
        Dim changesWereMade As Boolean

        ' The request flag is cleared at entry, before any early return, so it is reset even when
        ' this run ends up doing nothing.
        _UpdateLogItemTimingRequested = False

        Dim internalWatch As Stopwatch = Stopwatch.StartNew
        ' Later steps use stations, schedule storage, the notification manager and new SQL
        ' connections, which exist only on the concrete database class. A database that is only
        ' known through its interface therefore makes the method return False at once.
        Dim myrLoc = TryCast(_MyriadDatabase, MyriadDatabase)
        If myrLoc Is Nothing Then
            ExitMethod2(DebugMode.Normal, $"(Seq:{currentSeqCount}) Not a full Myriad DB object")
            Return False
        End If
        ' OverrideQaeState lets a caller compute against a supplied state instead of the engine's
        ' live one. Every state write below, such as BaseTimeRemain and NextTimeItem*, lands on
        ' whichever object is chosen here.
        Dim currentQaeState As QaeState = [params].OverrideQaeState
        If currentQaeState Is Nothing Then
            currentQaeState = _QaeState
        End If
        ' Without a full log or a state there is nothing to compute. While segments are being
        ' edited, no timing is touched at all.
        If (FullLog Is Nothing) OrElse (currentQaeState Is Nothing) OrElse SegEditMode Then
            ExitMethod2(DebugMode.Normal, $"(Seq:{currentSeqCount}) Not a full Myriad Log object/No QaeState/SegEdit mode")
            Return False
        End If

        ' The running parameters and the PreFirstWrite status are published before any timing is
        ' read, so other members can see what this run is working on. The status moves to
        ' Processing only once the AutoTrim gates are passed.
        _UpdateLogItemTimingRunningParams = [params]
        Dim autoTrimSettings = _Log.StationSettings.AutoTrim

        ' mainItemSeq is taken once here and is compared again after the optional delay to notice
        ' whether playout has moved on to another main item.
        mainItemSeq = currentQaeState.MainItemSequence
        _UpdatingLogItemTimingStatus = UpdatingLogItemTimingStatusEnum.PreFirstWrite

        Dim logText = $"(Seq:{currentSeqCount}) StationId: {FullLog.StationId}, MainItemSequence: {mainItemSeq.ToString()}"
        Append(logText)

        '************************************************************************************************
        ' Request split lengths if we are controlling the network
        '************************************************************************************************
        If (_SplitManagerConnection IsNot Nothing) AndAlso (_SplitManagerConnection.IsConnected) Then
            ' The split lengths are asked for in three cases. Needed asks only when the current
            ' item still has more than MinimumCalculationDuration left, and then after a 100 ms
            ' pause. UrgentlyNeeded always asks. SplitTimingUpdateNeeded in the parameters forces
            ' a request in either state.
            Dim needsToRequestSplits As Boolean = False
            Select Case SplitLengthsRequest.LengthsNeeded
                Case SplitLengthsRequestStructure.LengthsNeededEnum.Needed
                    If currentQaeState.MainItemTimeRemaining > _Log.StationSettings.Qae.MinimumCalculationDuration Then
                        'early enough that we can wait for a response from RFQ
                        Await Task.Delay(100)
                        needsToRequestSplits = True
                    End If
                Case SplitLengthsRequestStructure.LengthsNeededEnum.UrgentlyNeeded
                    needsToRequestSplits = True
            End Select
            If [params].SplitTimingUpdateNeeded Then
                needsToRequestSplits = True
            End If

            If needsToRequestSplits Then

                '***************************************************
                ' Stage 1: Query for (relative) run from split manager
                '***************************************************
                logText = $"(Seq:{currentSeqCount}) Controlling Network so Requesting Split Lengths"
                Append(logText)
                ' Reset clears the previous reply state, so the RecievedMinimum test further down
                ' reflects only the answer to this request.
                SplitLengthsRequest.Reset()
                Dim queryItemSequence = mainItemSeq
                Dim delayedInternalWatch As Stopwatch = Stopwatch.StartNew
                ' If the request is accepted, the thread polls in 1 ms sleeps for at most five
                ' seconds until a minimum set of lengths has arrived. When nothing arrives in
                ' time, LengthsNeeded is left unchanged, so a later run asks again.
                Dim QueryResult = Await RequestSplitItemLengthsAsync(queryItemSequence, _Log.StationSettings.Split.NumberHoursToQuery)
                If QueryResult Then
                    Dim dieTime = DateTime.UtcNow.AddSeconds(5)
                    Do Until (DateTime.UtcNow > dieTime) Or SplitLengthsRequest.RecievedMinimum
                        Thread.Sleep(1)
                    Loop
                End If
                delayedInternalWatch.Stop()
                If SplitLengthsRequest.RecievedMinimum Then
                    SplitLengthsRequest.LengthsNeeded = SplitLengthsRequestStructure.LengthsNeededEnum.NotNeeded
                End If
            End If
        End If

        ' The first read starts at the main item and bases start times on the main item's end
        ' time. WriteTimingChanges is False, so nothing is saved yet. Any changes it finds come
        ' back in RetChangesMade and WriteTimingParams, to be written later depending on which
        ' path is taken.
        Dim updateStartTimesParams = New ILog.UpdateStartTimesStructure With {.StartSequenceBase = mainItemSeq.SequenceBase, .StartSequenceIndex = mainItemSeq.SequenceIndex,
                                 .UseAutoFadeInfo = True, .CalledByQae = True, .WriteTimingChanges = False, .BaseStartDateTimeUtc = currentQaeState.MainItemEndDateTimeUtc}

        ' After the log has been edited, the whole hour's duration is recalculated rather than
        ' only the start times from the main item onwards.
        If [params].LogIsEdited Then
            updateStartTimesParams.RecalculateEntireHourDuration = True
        End If

        logText = $"(Seq:{currentSeqCount}) Updating Hour Start Times (initialUpdate)"
        Append(logText)
        ' A failed read returns False before any state has been changed, so the previous timing
        ' values stay in place.
        If Not FullLog.UpdateHourStartTimes(updateStartTimesParams, [params].SilentMode) Then
            ExitMethod2(DebugMode.Normal, $"(Seq:{currentSeqCount}) Failed to do initial check and read of timing information")
            Return False
        End If

        ' The values returned by the first read are logged one per line. This makes it possible to
        ' compare the raw read with the later AutoTrim decisions when a run is traced.
        logText = $"initialUpdateValue: BaseStartDateTimeUtc {updateStartTimesParams.BaseStartDateTimeUtc}"
        Append(logText)
        logText = $"initialUpdateValue: StartSequence {updateStartTimesParams.StartSequenceBase},{updateStartTimesParams.StartSequenceIndex}"
        Append(logText)
        logText = $"initialUpdateValue: RetNextTimeEventDateTimeUtc {updateStartTimesParams.RetNextTimeEventDateTimeUtc}"
        Append(logText)
        logText = $"initialUpdateValue: RetDurationUntilNextHourStart {updateStartTimesParams.RetDurationUntilNextHourStart}"
        Append(logText)
        logText = $"initialUpdateValue: RetTotalItemDurationUntilNextTime {updateStartTimesParams.RetTotalItemDurationUntilNextTime}"
        Append(logText)
        logText = $"initialUpdateValue: RetTotalItemDurationUntilNextStop {updateStartTimesParams.RetTotalItemDurationUntilNextStop}"
        Append(logText)

        ' HasItems guards the index 0 access, so an empty or missing timing list just skips this
        ' log line.
        If HasItems(updateStartTimesParams.LogItemTimings) Then
            logText = $"(Seq:{currentSeqCount}) First item timing: {updateStartTimesParams.LogItemTimings(0).ToString()}"
            Append(logText)
        End If

        '**********************************************
        ' Check for AutoFade and AutoFill and do calculations
        '**********************************************
        Dim fadeLastItemBeforeEnd As Boolean = False
        ' doAutoTrimFade is cleared only when the next time point is a stop. In that case no fade
        ' candidates are collected and the fade step is skipped entirely.
        Dim doAutoTrimFade As Boolean = True

        ' Stretching needs both the time-stretch setting and one specific audio player version.
        ' This flag gates the stretch capacity used in the auto-fill and abandon checks, and the
        ' stretch step itself.
        Dim doFrontFade = autoTrimSettings.EnableTimeStretch AndAlso (AudioPlayer.SMXVersion = AudioPlayer.SmxVersionEnum.Smx6)

        ' This records whether the first read produced timing changes. It decides whether the
        ' early exits still write them, and it is reset before AutoTrim starts counting its own
        ' changes.
        changesWereMade = updateStartTimesParams.RetChangesMade
        timeAffectingEarly = TimeSpan.Zero
        ' BaseTimeRemain is the total length of items after the main item up to the next time
        ' point. Together with the main item's live remaining time, it gives the log's projected
        ' end.
        currentQaeState.BaseTimeRemain = updateStartTimesParams.RetTotalItemDurationUntilNextTime
        currentQaeState.BaseTimeToNextStop = updateStartTimesParams.RetTotalItemDurationUntilNextStop
        logText = $"(Seq:{currentSeqCount}) Upd. complete - time remaining after current item=" & currentQaeState.BaseTimeRemain.ToString & " (" & currentQaeState.BaseTimeRemain.TotalSeconds & " secs)"
        Append(logText)
        currentQaeState.NextTimeItemSequence = updateStartTimesParams.RetNextTimeEventSequence
        currentQaeState.NextTimeItemDateTimeUtc = updateStartTimesParams.RetNextTimeEventDateTimeUtc
        currentQaeState.NextTimeItemType = updateStartTimesParams.RetNextTimeItemType
        ' For an hour boundary, the last item before it may always be faded. For a segue this
        ' depends on ForceFadeLastItemBeforeHourEnd. For a stop, fades are turned off and the
        ' stop's early duration becomes timeAffectingEarly, which lowers the target in the range
        ' checks below.
        Select Case updateStartTimesParams.RetNextTimeItemType
            Case QaeState.NextTimeItemTypeEnum.Hour
                fadeLastItemBeforeEnd = True
            Case QaeState.NextTimeItemTypeEnum.Segue
                fadeLastItemBeforeEnd = autoTrimSettings.ForceFadeLastItemBeforeHourEnd
            Case QaeState.NextTimeItemTypeEnum.Stop
                fadeLastItemBeforeEnd = False
                doAutoTrimFade = False
                timeAffectingEarly = updateStartTimesParams.RetNextTimeEarlyDuration
            Case Else
                fadeLastItemBeforeEnd = False
        End Select

        '*******************************************
        ' Update anything that listens for timing changes
        ' so that is has the early time change
        '*******************************************
        RaiseEvent QaeStateTimingUpdated(Me, EventArgs.Empty)

        ' The timing-updated event has already fired, so listeners see the refreshed next time
        ' point even when no AutoTrim follows. The gates are checked in order, and the first one
        ' that fails logs its reason. They cover: mode not AutoTrimFadeEnabled, or no on-air
        ' control unless real-time status is ignored; calculations not allowed; no next time point
        ' (base 0 or a year before 2000); or too little time left on the main item.
        Dim isDoingAutofade As Boolean = True
        If (currentQaeState.Mode <> DbCoreShared.QaeModeEnum.AutoTrimFadeEnabled) Or
           ((Not [params].IgnoreRealtimeStatus) AndAlso (_OnAirControl Is Nothing OrElse Not _OnAirControl.IsController)) Then
            logText = $"(Seq:{currentSeqCount}) Not using AutoFade or don't have control so no further work"
            Append(logText)
            isDoingAutofade = False
        ElseIf Not [params].AllowAutofadeCalculations Then
            logText = $"(Seq:{currentSeqCount}) Not allowed to do AutoFade calculations so no further work"
            Append(logText)
            isDoingAutofade = False
        ElseIf (currentQaeState.NextTimeItemSequence.SequenceBase = 0) Or (currentQaeState.NextTimeItemDateTimeUtc.Year < 2000) Then 'non-stop playout
            logText = $"(Seq:{currentSeqCount}) No next time point item reference ({currentQaeState.NextTimeItemSequence.SequenceBase}) or time point {currentQaeState.NextTimeItemDateTimeUtc.Year}"
            Append(logText)
            isDoingAutofade = False
        ElseIf Not [params].IgnoreRealtimeStatus And currentQaeState.MainItemTimeRemaining < _Log.StationSettings.Qae.MinimumCalculationDuration Then
            'running out of time, so do not autofade
            logText = $"(Seq:{currentSeqCount}) Not enough time left on current item so no further work"
            Append(logText)
            isDoingAutofade = False
        End If

        ' Pending changes from the first read are written when AutoTrim will not run. They are
        ' also written on a delayed run, before the wait, so the log is up to date even if the run
        ' is cancelled or the main item changes.
        If ((Not isDoingAutofade) Or runDelayed) AndAlso changesWereMade Then
            FullLog.WriteItemTimingChanges(updateStartTimesParams.WriteTimingParams, [params].SilentMode)
        End If

        If Not isDoingAutofade Then
            internalWatch.Stop()
            ExitMethod2(DebugMode.Normal, $"(Seq:{currentSeqCount}) StationId:{StationId}, Not doing any AutoTrim work, timeTaken={internalWatch.ElapsedMilliseconds}ms")
            Return True
        End If

        ' If the token is cancelled during this wait, Task.Delay throws, so the cancellation
        ' reaches the caller as an exception rather than through the check below.
        If runDelayed Then
            logText = $"(Seq:{currentSeqCount}) Waiting for 750ms cancel state: {token.IsCancellationRequested}"
            Append(logText)
            Await Task.Delay(750, token)
        End If

        logText = $"(Seq:{currentSeqCount}) Resuming UpdateLogItemTimingInternal for station {StationId}, MainItemSequence: {mainItemSeq.ToString()}"
        Append(logText)
        ' The main item is compared by reference. If playout moved on during the wait, the read is
        ' repeated from the new main item and the state fields are overwritten.
        ' updateStartTimesParams is replaced as well, so later filtering works on the timings from
        ' the new read.
        If (Not (mainItemSeq.Reference = currentQaeState.MainItemSequence.Reference)) Then
            'the currently playing item changed, so need to update calculations
            logText = $"(Seq:{currentSeqCount}) Caution: currently playing item may have changed since UpdateLogItemTimingInternal was called - currently playing MainItemSequence is now: {currentQaeState.MainItemSequence.ToString}"
            Append(logText)

            logText = $"(Seq:{currentSeqCount}) Re-reading initial timing information due to main item change"
            Append(logText)
            mainItemSeq = currentQaeState.MainItemSequence
            updateStartTimesParams = New ILog.UpdateStartTimesStructure With {.StartSequenceBase = mainItemSeq.SequenceBase, .StartSequenceIndex = mainItemSeq.SequenceIndex,
                                     .UseAutoFadeInfo = True, .CalledByQae = True, .WriteTimingChanges = False, .BaseStartDateTimeUtc = currentQaeState.MainItemEndDateTimeUtc}
            If [params].LogIsEdited Then
                updateStartTimesParams.RecalculateEntireHourDuration = True
            End If
            If Not FullLog.UpdateHourStartTimes(updateStartTimesParams, [params].SilentMode) Then
                ExitMethod2(DebugMode.Normal, $"(Seq:{currentSeqCount}) Failed to do re-read of timing information after main item change")
                Return False
            End If
            currentQaeState.BaseTimeRemain = updateStartTimesParams.RetTotalItemDurationUntilNextTime
            currentQaeState.BaseTimeToNextStop = updateStartTimesParams.RetTotalItemDurationUntilNextStop
            currentQaeState.NextTimeItemSequence = updateStartTimesParams.RetNextTimeEventSequence
            currentQaeState.NextTimeItemDateTimeUtc = updateStartTimesParams.RetNextTimeEventDateTimeUtc
            currentQaeState.NextTimeItemType = updateStartTimesParams.RetNextTimeItemType
        End If

        ' A cancellation after the wait is reported as success with no AutoTrim work. Any changes
        ' written before the wait remain in place.
        If token.IsCancellationRequested Then
            internalWatch.Stop()
            ExitMethod2(DebugMode.Normal, $"(Seq:{currentSeqCount}) StationId:{StationId}, Not doing any AutoTrim work, (cancelled), timeTaken={internalWatch.ElapsedMilliseconds}ms")
            Return True
        End If

        ' This snapshot splits the final timing log into time spent before processing and time
        ' spent on AutoTrim itself.
        Dim elapsedBeforeProcessing = internalWatch.ElapsedMilliseconds
        _UpdatingLogItemTimingStatus = UpdatingLogItemTimingStatusEnum.Processing

        logText = $"(Seq:{currentSeqCount}) AutoTrim Processing, clearing fade/drop lists"
        Append(logText)

        ' The settings dump is only for debugging. Any serialization failure is swallowed so that
        ' it cannot stop the run.
        Try
            If DebugEnabled Then
                logText = $"(Seq:{currentSeqCount}) AutoTrim Settings: {JsonConvert.SerializeObject(autoTrimSettings, New StringEnumConverter())}"
                Append(logText)
            End If
        Catch ex As Exception
        End Try

        nextTimeDateUtc = currentQaeState.NextTimeItemDateTimeUtc
        nextTimeType = currentQaeState.NextTimeItemType

        ' The gates above rejected years before 2000, but the re-read after a main item change can
        ' replace the value, so an unset time point is checked again here.
        If nextTimeDateUtc <= DateTime.MinValue Then
            internalWatch.Stop()
            ExitMethod2(DebugMode.Normal, $"(Seq:{currentSeqCount}) Qae no longer has a NextTimeItemDateTimeUtc")
            Return True
        End If

        'Make sure the nextTimeDateUtc is for this current hour or next hour 
        If (nextTimeType = QaeState.NextTimeItemTypeEnum.None) Or (nextTimeType = QaeState.NextTimeItemTypeEnum.Segue) Then
            ' For None and Segue time points, the target is held inside the current hour. If it
            ' falls on another date or another hour, it becomes one millisecond before the next
            ' hour. For example, with the current hour at 14:00:00 UTC, a target of 15:20 becomes
            ' 14:59:59.999.
            If nextTimeDateUtc.Date <> currentQaeState.CurrentHourDateTimeUtc.Date Then
                nextTimeDateUtc = currentQaeState.CurrentHourDateTimeUtc.AddSeconds(3599.999)
            ElseIf nextTimeDateUtc.Hour <> currentQaeState.CurrentHourDateTimeUtc.Hour Then
                nextTimeDateUtc = currentQaeState.CurrentHourDateTimeUtc.AddSeconds(3599.999)
            End If
        End If

        'apply the pre-offset for hour-starts (although these have already been included in the hour start because it is only an 'internal' offset)
        If currentQaeState.NextTimeItemSequence.SequenceIndex = 0 Then
            Dim offsetValue As Integer
            ' When the next time item's sequence index is 0, a pre-offset in milliseconds is read
            ' from the registry. It defaults to 200 when the value is absent, and it moves the
            ' target earlier. For example, a target of 15:00:00.000 becomes 14:59:59.800. A stored
            ' value of 0 leaves the target unchanged.
            offsetValue = BRRegistry.ReadDWord(BRRegistry.HiveConstants.HkeyLocalMachine, PlayoutSettingsCore.SharedHkcuRegistryKey & "\QAE", "HourStartTimingPreOffsetMsec", 200)
            If offsetValue <> 0 Then
                nextTimeDateUtc = nextTimeDateUtc.AddMilliseconds(-1 * offsetValue)
            End If
        End If

        mainItemTimeRemaining = currentQaeState.MainItemTimeRemaining
        mainItemTimePlayed = currentQaeState.MainItemTimePlayed

        ' When real-time status is ignored and an override state is given, the gap is measured
        ' from that state's CurrentHourDateTimeUtc. Otherwise it is measured from the current
        ' clock. For example, a target of 14:59:59.8 at 14:55:00 gives 299.8 s.
        If [params].IgnoreRealtimeStatus AndAlso ([params].OverrideQaeState IsNot Nothing) Then
            timeRequiredToNextTime = nextTimeDateUtc.Subtract([params].OverrideQaeState.CurrentHourDateTimeUtc)
        Else
            timeRequiredToNextTime = nextTimeDateUtc.Subtract(DateTime.UtcNow)
        End If

        baseTimeRemain = currentQaeState.BaseTimeRemain
        ' Main item remaining plus base time is the projected time until the log reaches the next
        ' time point. For example, 40 s left plus 250 s base gives 290 s, against a required 299.8
        ' s.
        timeRemainInLog = mainItemTimeRemaining + baseTimeRemain
        logText = $"(Seq:{currentSeqCount})"
        Append(logText)
        logText = "Next time Type             : " & nextTimeType.ToString() & " '" & nextTimeDateUtc.ToLocalTime() & "' (early: " &
            timeAffectingEarly.TotalSeconds & " secs)"
        Append(logText)
        logText = "Time req to next time      : " & timeRequiredToNextTime.ToString() & " (" & timeRequiredToNextTime.TotalSeconds & " secs)"
        Append(logText)
        logText = "CurrentItem Time remaining : " & mainItemTimeRemaining.ToString() & " (" & mainItemTimeRemaining.TotalSeconds & " secs)"
        Append(logText)
        logText = "CurrentItem Time Played    : " & mainItemTimePlayed.ToString() & " (" & mainItemTimePlayed.TotalSeconds & " secs)"
        Append(logText)
        logText = "Time remain in Log         : " & timeRemainInLog.ToString() & " (" & timeRemainInLog.TotalSeconds & " secs)"
        Append(logText)

        '**************************************************
        '' walk the log to the key point (Current+baseTime on log items)
        '**************************************************

        '   Get all the items that could be affected by AF
        Dim workingLogItemTimings As List(Of LogItemTiming)
        ' When a next time event has a reference, the timings are first filtered with
        ' IsBeforeSameSequenceBase against that event. Either way, they are then filtered with
        ' IsAfterSameSequenceBase against the start base. ToList makes workingLogItemTimings a
        ' separate list that later inserts can grow without touching the read's own list.
        If updateStartTimesParams.RetNextTimeEventSequence.Reference > 0 Then
            workingLogItemTimings = updateStartTimesParams.LogItemTimings.Where(Function(i) (Not (i.ItemSequence.IsBeforeSameSequenceBase(updateStartTimesParams.RetNextTimeEventSequence)))).ToList
        Else
            workingLogItemTimings = updateStartTimesParams.LogItemTimings
        End If

        workingLogItemTimings = workingLogItemTimings.Where(Function(i) i.ItemSequence.IsAfterSameSequenceBase(updateStartTimesParams.StartSequenceBase)).ToList

        ' An empty working list means nothing can be restored, dropped or faded, so the run
        ' reports failure.
        If workingLogItemTimings Is Nothing Then
            ExitMethod2(DebugMode.Normal, $"(Seq:{currentSeqCount}) No items were found in the Log")
            Return False
        ElseIf workingLogItemTimings.Count <= 0 Then
            ExitMethod2(DebugMode.Normal, $"(Seq:{currentSeqCount}) No items were returned by querying the Log")
            Return False
        End If

        If Not [params].ForceRecalculate Then
            ' The log counts as on time when its remaining time lies between the target minus the
            ' early duration minus 0.15 s and the target plus 0.15 s. For example, with a target
            ' of 300 s and no early time, any value from 299.85 to 300.15 s passes. Pending
            ' changes are then written and no AutoTrim is done. ForceRecalculate skips this check.
            Dim checkLow = timeRequiredToNextTime - timeAffectingEarly - TimeSpan.FromSeconds(0.15F)
            Dim checkHigh = timeRequiredToNextTime + TimeSpan.FromSeconds(0.15F)
            Dim isOkay As Boolean = IsInRange(timeRemainInLog, checkLow, checkHigh)
            If isOkay Then
                If changesWereMade Then
                    FullLog.WriteItemTimingChanges(updateStartTimesParams.WriteTimingParams, [params].SilentMode)
                End If
                internalWatch.Stop()
                ExitMethod2(DebugMode.Normal, $"(Seq:{currentSeqCount}) StationId:{StationId}, No AutoTrim work required, timeTaken={internalWatch.ElapsedMilliseconds}ms")
                Return True
            End If
        End If

        ' The same event argument object, carrying the hour being trimmed, is passed to the
        ' starting, abandoned and finished events.
        Dim afEventArgs = New AutoTrimProcessEventArgs With {.AutoTrimmedHourUtc = mainItemSeq.SequenceBaseDateTimeUtc}

        RaiseEvent AutoTrimStarting(Me, afEventArgs)

        '   So we have to do some work
        changesWereMade = False

        ' changesWereMade was just reset, so from here it counts only AutoTrim changes. Timing
        ' changes from the first read are written by the final hour start update, which runs with
        ' WriteTimingChanges True. This shortfall value is only logged. The fill and cut steps
        ' compute their own differences.
        Dim timeStillToAdd = timeRequiredToNextTime - timeAffectingEarly - timeRemainInLog
        logText = "Time Still to add/reinstate: " & timeStillToAdd.ToString() & " (" & timeStillToAdd.TotalSeconds & " secs)"
        Append(logText)

        ' The restore pass returns every unplayed, earlier-trimmed or dropped item before the next
        ' time point to its full length. The drop, stretch and fade steps then always work from
        ' the untrimmed log, instead of stacking new trims on old ones.
        Dim restoreItem As LogItemTiming

        '*********************************************************************
        ' Try to restore of any trimmed songs
        '*********************************************************************

        Dim workingQaeLogItemTimings As List(Of LogItemTiming) = workingLogItemTimings

        ' The index is kept outside the loop because the dropped-item branch reads the next timing
        ' at lcvLogItemIndex + 1 to find its sweeper impact.
        Dim lcvLogItemIndex As Integer
        lcvLogItemIndex = 0

        ' The walk stops at the first item after the next time item, since items past the time
        ' point are outside the current pass.
        Do While lcvLogItemIndex < workingQaeLogItemTimings.Count
            restoreItem = workingQaeLogItemTimings(lcvLogItemIndex)
            If restoreItem.ItemSequence.IsAfter(currentQaeState.NextTimeItemSequence) Then
                'reached the end of any possible pass
                Exit Do
            End If

            ' Items that have ever played, and items with no media timing or no known length, are
            ' left as they are. Their length cannot be restored, or should not be.
            If ((restoreItem.ItemStatus And LogItemStatusEnum.EverPlayed) <> 0) OrElse
                  (restoreItem.MediaItemTiming Is Nothing) OrElse (Not restoreItem.MediaItemTiming.HasLength) Then
                'Don't try to do these
            Else
                ' A dropped item is restored as Dropped even if it also carries a trim mode. Only
                ' items that are not dropped but have a trim mode count as Trimmed.
                Dim restoreChangeType As ULITChangeTypeEnum = ULITChangeTypeEnum.None
                If (restoreItem.ItemStatus And LogItemStatusEnum.Dropped) <> 0 Then
                    restoreChangeType = ULITChangeTypeEnum.Dropped
                ElseIf (restoreItem.AutoTrimMode <> LogItem.AutoTrimModeEnum.None) Then
                    restoreChangeType = ULITChangeTypeEnum.Trimmed
                End If

                Select Case restoreChangeType
                    Case ULITChangeTypeEnum.None
                        'nothing to do
                    Case ULITChangeTypeEnum.Dropped, ULITChangeTypeEnum.Trimmed
                        'restore the item
                        Dim unTrimmedTrimAmount As TimeSpan
                        ' For a trimmed item, the effective length before clearing is kept so the
                        ' amount gained can be computed afterwards. A dropped item starts from
                        ' zero, since it was not being counted at all.
                        If restoreChangeType = ULITChangeTypeEnum.Dropped Then
                            unTrimmedTrimAmount = TimeSpan.Zero
                        Else
                            unTrimmedTrimAmount = restoreItem.GetEffectiveRelativeExtro(True)
                        End If

                        ' The engine index 0 is the item now playing. For that item only the Trim
                        ' bit is removed, and its stretch mode and play rate are kept because it
                        ' is already on air. Every other item goes back to mode None at rate 1. A
                        ' dropped item at index 0 keeps its play rate.
                        Dim logItemQaeIndex As Integer = GetQaeItemIndex(restoreItem.ItemSequence.Reference)
                        If restoreChangeType = ULITChangeTypeEnum.Dropped Then
                            restoreItem.SaveStatus = LogItemTiming.SaveStatusEnum.PendingSave
                            restoreItem.ItemStatus = restoreItem.ItemStatus And (Not LogItemStatusEnum.Dropped)
                            restoreItem.AutoTrim = TimeSpan.Zero
                            restoreItem.AutoTrimMode = LogItem.AutoTrimModeEnum.None
                            If logItemQaeIndex <> 0 Then restoreItem.AutoTrimPlayRate = 1
                        Else
                            restoreItem.SaveStatus = LogItemTiming.SaveStatusEnum.PendingSave
                            restoreItem.ItemStatus = restoreItem.ItemStatus And Not (LogItemStatusEnum.Dropped)
                            If logItemQaeIndex = 0 Then
                                restoreItem.AutoTrimMode = restoreItem.AutoTrimMode And Not (LogItem.AutoTrimModeEnum.Trim)
                            Else
                                restoreItem.AutoTrimMode = LogItem.AutoTrimModeEnum.None
                                restoreItem.AutoTrimPlayRate = 1
                            End If
                            restoreItem.AutoTrim = TimeSpan.Zero
                        End If
                        ' The amount restored is the full effective length minus the trimmed
                        ' length. For example, 180 s after restoring against 170 s before gives 10
                        ' s. For a dropped item it is simply the full effective length, but that
                        ' branch uses removedLength instead.
                        Dim amountRestored = restoreItem.GetEffectiveRelativeExtro(True) - unTrimmedTrimAmount
                        changesWereMade = True

                        If restoreChangeType = ULITChangeTypeEnum.Trimmed Then
                            logText = $"FirstRestore: Unfaded/unstretched {restoreItem.ToString} - Restored {amountRestored.ToString} ({amountRestored.TotalSeconds} secs) "
                            Append(logText)
                            ' The main item's time is already inside mainItemTimeRemaining, read
                            ' live from the engine, and items before it do not count toward the
                            ' time point. So only items after the main item add to baseTimeRemain.
                            If Not (restoreItem.ItemSequence.IsSameSequence(mainItemSeq)) Then
                                If restoreItem.ItemSequence.IsAfter(mainItemSeq) Then
                                    baseTimeRemain += amountRestored
                                End If
                            End If
                        Else
                            '---------------------------------------------------------------------------
                            'Get the length of the item that can be removed - now using SweeperImpact
                            '  if sweeper used for base, song for after and length known
                            '---------------------------------------------------------------------------
                            Dim removedLength As TimeSpan = restoreItem.MediaItemTiming.GetMainLength()
                            ' A restored dropped item normally gives back its main length. When it
                            ' is chained GoodNext into a following item, the sweeper impact over
                            ' that next item is used instead, provided it is non-negative, because
                            ' the overlap shortens the real gain.
                            If restoreItem.ChainType = LogItemChainTypeEnum.GoodNext And lcvLogItemIndex < workingLogItemTimings.Count - 1 Then
                                Dim sweeperImp = MyriadLog.GetSweeperImpact(TimeSpan.Zero, workingLogItemTimings(lcvLogItemIndex + 1).MediaItemTiming, restoreItem.MediaItemTiming)
                                If (sweeperImp IsNot Nothing) AndAlso (sweeperImp.SweeperImpact >= TimeSpan.Zero) Then
                                    removedLength = sweeperImp.SweeperImpact
                                End If
                            End If

                            logText = $"Restored {restoreItem.ItemTitle} {removedLength.ToString} ({removedLength.TotalSeconds} secs)"
                            Append(logText)
                            If restoreItem.ItemSequence.IsAfter(mainItemSeq) Then
                                baseTimeRemain += removedLength
                            End If
                        End If


                        ' Each restore is pushed to the live engine item at once, before any save.
                        ' The saved values are pushed again after the database write.
                        Await ChangeQaeItemAutoFadeAsync(restoreItem.ItemSequence.Reference, restoreItem.AutoTrimMode, restoreItem.AutoTrim, restoreItem.AutoTrimPlayRate)
                End Select

            End If
            restoreItem = Nothing
            lcvLogItemIndex += 1
        Loop
        '   Get the remaining time the Qae will play the current item (relative to now)
        mainItemTimeRemaining = currentQaeState.MainItemTimeRemaining
        ' The main item's remaining time is read again because the restore pass may have awaited
        ' engine calls, and the total now includes every restored length.
        timeRemainInLog = mainItemTimeRemaining + baseTimeRemain
        logText = $"(Seq:{currentSeqCount})"
        Append(logText)
        logText = "CurrentItem Time remaining : " & mainItemTimeRemaining.ToString() & " (" & mainItemTimeRemaining.TotalSeconds & " secs)"
        Append(logText)
        logText = "Next time Type             : " & nextTimeType.ToString() & " '" & nextTimeDateUtc.ToLocalTime() & "' (early: " &
            timeAffectingEarly.TotalSeconds & " secs)"
        Append(logText)
        logText = "Time req to next time      : " & timeRequiredToNextTime.ToString() & " (" & timeRequiredToNextTime.TotalSeconds & " secs)"
        Append(logText)
        logText = "Time remain in Log         : " & timeRemainInLog.ToString() & " (" & timeRemainInLog.TotalSeconds & " secs)"
        Append(logText)

        ' Clearing the alias leaves workingLogItemTimings intact. The stretchable set computed
        ' next feeds the fill size, the abandon check and the stretch step, and it is computed
        ' again after any auto-fill inserts.
        workingQaeLogItemTimings = Nothing

        '    KeyPoint calculated - Id time point
        Dim minimumFadingItems As List(Of LogItemTiming) = GetStretchableItems(currentQaeState, workingLogItemTimings, doFrontFade)

        '******************************************************************************
        ' If required, try to Insert Audio if use AutoFill
        '******************************************************************************
        If Not (autoTrimSettings.AutoFillMode = StationSettings.AutoFillModeEnum.None) Then
            ' Auto-fill runs only when its mode is not None and the shortfall is larger than 2 s.
            ' A shortfall of 2 s or less is left to the other steps.
            Dim requireAutoFill = False

            ' With stretching available, the possible stretch is taken off the gap first. For
            ' example, a target of 600 s, 560 s in the log and 15 s of stretch capacity leave 25
            ' s, which needs fill. Without stretching, the fill is just the target minus the log
            ' minus the early duration.
            Dim fillDuration As TimeSpan = timeRequiredToNextTime - timeAffectingEarly - timeRemainInLog
            If doFrontFade AndAlso minimumFadingItems.Count > 0 Then
                Dim amountCanStretch = GetMaximumStretchableAmount(minimumFadingItems, autoTrimSettings)
                fillDuration -= amountCanStretch
            Else
                fillDuration = timeRequiredToNextTime.Subtract(timeRemainInLog) - timeAffectingEarly
            End If

            If fillDuration > TimeSpan.FromSeconds(2) Then
                requireAutoFill = True
            End If


            If requireAutoFill Then
                Dim fillClock As Clock = Nothing
                Dim fillerStationInfo As StationInfo = Nothing
                ' Filler is scheduled for the station's family station when station info is found.
                ' Otherwise it is scheduled for this station's own id.
                myrLoc.Stations.TryGetValue(StationId, fillerStationInfo)
                Dim fillerStationId As Integer
                If fillerStationInfo IsNot Nothing Then
                    fillerStationId = fillerStationInfo.FamilyStationId
                Else
                    fillerStationId = StationId
                End If
                logText = $"(Seq:{currentSeqCount}) Using AutoFill for for family station {fillerStationId}"
                Append(logText)
                ' The clock is found in three steps: the default clock assignment set for the
                ' family station, then the assignment for the current hour, then the clock itself.
                ' If any step finds nothing, fillClock stays Nothing and only a log line is
                ' written. The clock read is awaited by blocking on its Result.
                Dim clockAssignSetRef As Integer = myrLoc.ScheduleStorage.ReadDefaultClockAssignmentSetReference(fillerStationId, SilentMode)
                If clockAssignSetRef > 0 Then
                    Dim clockAssignItem As ClockAssignmentItem = Await myrLoc.ScheduleStorage.ReadClockAssignmentForHourAsync(clockAssignSetRef, StationId, currentQaeState.CurrentHourDateTimeUtc, SilentMode)
                    If clockAssignItem IsNot Nothing Then
                        fillClock = myrLoc.ScheduleStorage.ReadClock(clockAssignItem.ClockInfo.ClockReference, Nothing, _Log.AttributesStationId, False, [params].SilentMode)?.Result
                    End If
                End If

                ' The insertion point starts at the next time item, which is the first item
                ' outside the pass, so by default filler goes just before the next hour or stop.
                If fillClock IsNot Nothing Then
                    logText = $"(Seq:{currentSeqCount}) AutoFill Using " & fillClock.ClockName
                    Append(logText)
                    '    Find out where to add insert the new clock - before a cart stack, or after the previous song
                    Dim insertBeforeItemSequence = currentQaeState.NextTimeItemSequence   'this is the first item not in scope for a pass so an insert at this point is between different hours
                    'first, move backwards through all the log items, stopping after the last song ending between 2 cart adjacent stacks
                    Dim lastCartWasGood As Boolean = False
                    ' Walking backward from the last working item down to index 1, a cart marks
                    ' the following position as good and is passed over. A song passed right after
                    ' carts, and any other item type, moves the insert point to that item. The
                    ' walk ends at a song not followed by a cart. For example, SongA, Link, Cart,
                    ' Cart puts the point before the Link. Index 0 is never examined.
                    Dim lcvX As Integer
                    For lcvX = workingLogItemTimings.Count - 1 To 1 Step -1
                        If Not (workingLogItemTimings.Item(lcvX) Is Nothing) Then
                            Dim thisLogItem = workingLogItemTimings.Item(lcvX)
                            Select Case thisLogItem.ItemType
                                Case MyriadItemTypes.Cart
                                    lastCartWasGood = True
                                    Continue For
                                Case MyriadItemTypes.Song
                                    If lastCartWasGood Then
                                        lastCartWasGood = False
                                    Else
                                        Exit For
                                    End If
                                Case Else
                                    lastCartWasGood = False
                            End Select
                            insertBeforeItemSequence = thisLogItem.ItemSequence
                            thisLogItem = Nothing
                        End If
                    Next
                    logText = $"(Seq:{currentSeqCount}) insertBeforeItemSequence=" & insertBeforeItemSequence.ToString()
                    Append(logText)
                    Dim clockToUse = fillClock
                    With clockToUse
                        .ClockType = ClockInfo.ClockTypeEnum.AutoGen
                        With .Settings
                            .UseAutoAddLinkInterval = False
                            .UseStartAutoHook = False
                            .UseStartWithMediaId = False
                            .UseFinishWithMediaId = False
                            .MinimumDuration = fillDuration
                        End With
                    End With

                    Try
                        ' A new scheduler is loaded from the database for each fill. Every rule is
                        ' made breakable so that some filler can always be chosen. Items are kept
                        ' apart from the next time item's date and time.
                        Dim fillScheduler = New Scheduler(myrLoc.ScheduleStorage, StationId)
                        Await fillScheduler.LoadFromDatabaseAsync(True, [params].SilentMode)
                        ' ReturnRejectedItems follows the station's scheduling setting for keeping
                        ' tested items, so the scheduler's diagnostic list matches normal hour
                        ' construction.
                        Dim scheduleParams = New Scheduler.ChooseItemsParams With {.Clock = fillClock, .StationId = StationId, .AttributesStationId = _Log.AttributesStationId,
                                            .DestinationDateTimeUtc = currentQaeState.CurrentHourDateTimeUtc, .DateTimeUtcToSeparateFrom = currentQaeState.NextTimeItemDateTimeUtc,
                                            .ExpectedUse = Scheduler.ChooseItemsParams.ExpectedUseEnum.HourConstruction,
                                            .ForceAllRulesToBeBreakable = True, .ReturnRejectedItems = _Log.StationSettings.Scheduling.KeepTestedItemsList, .SilentMode = [params].SilentMode}

                        ' CancellationToken.None means the run's own token cannot interrupt item
                        ' choice once filling has begun.
                        Dim chosenItems = Await fillScheduler.ChooseItemsBasicAsync(scheduleParams, CancellationToken.None)
                        If (chosenItems Is Nothing) OrElse (chosenItems.Count <= 0) Then
                            logText = $"(Seq:{currentSeqCount}) Didn't 'Choose' any items"
                            Append(logText)
                        Else
                            logText = $"(Seq:{currentSeqCount}) 'Chose' " & chosenItems.Count & " items"
                            Append(logText)
                            Dim tempLogItemToAdd As LogItem
                            Dim addedLogItems As New List(Of LogItem)
                            For Each tempLogItemToAdd In chosenItems
                                ' Only playable item types are inserted. Each one is flagged
                                ' AutoGenned, which the first drop pass later uses to drop filler
                                ' before scheduled items. Its main length is added to both the log
                                ' total and the base time, and it gets a sequence just before the
                                ' insert point.
                                If MediaEngCoreShared.IsMyriadTypePlayable(tempLogItemToAdd.ItemType, True) Then
                                    Dim logItemToAdd = tempLogItemToAdd
                                    logItemToAdd.ItemFlags = logItemToAdd.ItemFlags Or LogItemFlagsEnum.AutoGenned
                                    logItemToAdd.SaveNeeded = True
                                    timeRemainInLog += logItemToAdd.EffectiveMainLength
                                    baseTimeRemain += logItemToAdd.EffectiveMainLength
                                    logItemToAdd.ItemSequence = FullLog.GetInsertSequenceBefore(insertBeforeItemSequence, True, [params].SilentMode)
                                    logItemToAdd = Nothing

                                    changesWereMade = True
                                    If FullLog.WriteNewItem(tempLogItemToAdd, False, True, [params].SilentMode) Then
                                        ' A written item joins the working list in front of the
                                        ' insert-point timing, so later steps see it in log order.
                                        ' If that timing is not in the list, the item is appended
                                        ' instead.
                                        Dim updcIndex = LogItemTiming.IndexOfLogReference(workingLogItemTimings, insertBeforeItemSequence.Reference)
                                        If updcIndex >= 0 Then
                                            workingLogItemTimings.Insert(updcIndex, New LogItemTiming(tempLogItemToAdd, FullLog.AttributesStationId))
                                        Else
                                            workingLogItemTimings.Add(New LogItemTiming(tempLogItemToAdd, FullLog.AttributesStationId))
                                        End If
                                        addedLogItems.Add(tempLogItemToAdd)
                                    End If
                                End If
                            Next

                            ' The success notice names the family station, or the raw station id
                            ' when none was found, together with the hour's local time and the
                            ' number of items added. After inserts the stretchable set is computed
                            ' again to include the new items.
                            If addedLogItems.Count > 0 Then
                                Dim notificationParams = Manager.GetNotificationParams(NotificationTypeEnum.AutoFillLogSucceeded, {If(fillerStationInfo IsNot Nothing, fillerStationInfo.StationName, CStr(StationId)), LogItemSequence.GetUtcDateTimeFromSequenceBase(mainItemSeq.SequenceBase).ToLocalTime.ToString, CStr(addedLogItems.Count)})
                                myrLoc.NotificationManager.TriggerNotificationAsync(NotificationTypeEnum.AutoFillLogSucceeded, If(fillerStationInfo IsNot Nothing, fillerStationInfo.FamilySettingsStationId, StationId), notificationParams)
                            End If

                            '    Create a timing extract for the inserted Items
                            minimumFadingItems = GetStretchableItems(currentQaeState, workingLogItemTimings, doFrontFade)
                        End If
                    Catch ex As Exception
                        ' A failure while scheduling or inserting is reported and the run goes on
                        ' to drop, stretch and fade with whatever was added.
                        ReportErrorAsync(String.Format(My.Resources.PlayoutStringResources.AutofillingLogWith0UpTo1Text, fillClock.Settings.MinimumDuration, currentQaeState.NextTimeItemDateTimeUtc), ex, [params].SilentMode)
                    End Try
                Else
                    logText = $"(Seq:{currentSeqCount}) No AutoFill clock found"
                    Append(logText)
                End If

            End If
        End If

        ' ********************************************************************************
        '' 4 See if can do AutoFade 
        ' ********************************************************************************
        Dim frontFadeLengthPossible As TimeSpan = TimeSpan.Zero
        ' The stretch capacity computed here is used only in the abandon test that follows.
        If doFrontFade AndAlso minimumFadingItems.Count > 0 Then
            frontFadeLengthPossible = GetMaximumStretchableAmount(minimumFadingItems, autoTrimSettings)
        End If

        ' Cuts cannot help when the log plus the full stretch capacity is already no longer than
        ' the target plus 0.15 s and nothing has changed. For example, 590 s plus 5 s is 595 s,
        ' which is within 600.15 s, so the run is abandoned. The restored base time is still
        ' stored before returning False. ForceRecalculate or any earlier change stops the abandon.
        If (((timeRemainInLog + frontFadeLengthPossible) <= (timeRequiredToNextTime - timeAffectingEarly + TimeSpan.FromSeconds(0.15F)) And Not [params].ForceRecalculate) And (Not changesWereMade)) Then
            currentQaeState.BaseTimeRemain = baseTimeRemain
            RaiseEvent AutoTrimAbandoned(Me, afEventArgs)
            ExitMethod2(DebugMode.Normal, $"(Seq:{currentSeqCount}) StationId:{StationId}, Not enough items left in log to reinstate to fill time")
            Return False
        End If

        ' A positive excess is the amount that must still be cut. A negative value means the log
        ' falls short, which only the stretch step can act on.
        Dim excessTime = timeRemainInLog - timeRequiredToNextTime

        logText = "Time still to shave       : " & excessTime.ToString() & " (" & excessTime.TotalSeconds & " secs)"
        Append(logText)

        '=================================================
        'determine drops and fades of items
        '  Don't call log to avoid any rounding issues
        '  within negotiating the serialised log
        '=================================================

        'List of all the items that are available to drop
        Dim fullDropFadeList As Qae_AllDroppableRuns = New Qae_AllDroppableRuns
        'a list of all items that are NOT continuity or sweepers and are played at the end of segments which are after the next time item.
        Dim fullFadeList As New List(Of LogItemTiming)

        ' The scan groups droppable items into runs of consecutive items and collects fade
        ' candidates. A link waiting in pairPreRollItem is attached in front of the next run.
        Dim tempPairRollList As List(Of LogItemTiming) = workingLogItemTimings
        ' This counter becomes each item's UnImportance. It is set to 0 after carts and some
        ' links, and the drop step only visits values from 1 upward, so items given 0 are never
        ' dropped.
        Dim trimmableItemsProcessed As Integer = 1 'start at 1 so that the value 0 has any meaning
        Dim logItemTimingIndex As Integer = 0
        Dim pairPreRollItem As LogItemTiming = Nothing
        Dim currentDroppableRun As QAE_DroppableRun = Nothing

        ' Items are scanned in log order up to and including the next time item. Played items add
        ' nothing and never set a pending link.
        While logItemTimingIndex < tempPairRollList.Count
            Dim logItemTimingBeingProcessed As LogItemTiming = tempPairRollList(logItemTimingIndex)
            Dim logItemBeingProcessed = logItemTimingBeingProcessed
            If logItemBeingProcessed.ItemSequence.IsAfter(currentQaeState.NextTimeItemSequence) Then
                Exit While
            End If

            ' The EverPlayed bit is tested on its own, so items with other status bits still count
            ' unless they have played at some point.
            If (logItemBeingProcessed.ItemStatus And LogItemStatusEnum.EverPlayed) = 0 Then

                '------------------------------------------------------
                ' Get the length of the item that can be removed - now using SweeperImpact 
                '  if sweeper used for base, song for after and length known
                '------------------------------------------------------
                If MediaEngCoreShared.IsMyriadTypeMediaItem(logItemBeingProcessed.EffectiveItemType, False) Then
                    ' A media item that is not of a trimmable type ends the current run in the
                    ' Else branch and resets the counter. This stops drops spanning across it.
                    If (_Log.StationSettings.IsMyriadItemTypeTrimmable(logItemBeingProcessed.ItemType)) Then
                        ' The status must be exactly Scheduled, so dropped items or items with any
                        ' extra status bit are neither dropped nor faded here.
                        If (logItemBeingProcessed.ItemStatus = LogItemStatusEnum.Scheduled) AndAlso (logItemBeingProcessed.MediaItemTiming IsNot Nothing) Then

                            ' The drop length uses the non-trimmed extro, so an earlier trim
                            ' cannot make an item look shorter than it will be after the restore.
                            Dim removedLength As TimeSpan = logItemBeingProcessed.GetNonTrimmedAbsoluteExtro()
                            Dim qaeItem = GetQaeItem(logItemBeingProcessed.ItemSequence.Reference)

                            ' The playing item is never droppable. An item with no engine item
                            ' qualifies, as does one past index 0 in the active list. An engine
                            ' item missing from the active list gets index -1 and is excluded.
                            If qaeItem Is Nothing OrElse _ActiveItems.Items.IndexOf(qaeItem) > 0 Then
                                If (logItemBeingProcessed.ItemFlags And LogItemFlagsEnum.DoNotDrop) = 0 Then
                                    ' MainLength is the non-trimmed extro point minus the media
                                    ' start, floored at zero. For example, 200 s minus 0.5 s gives
                                    ' 199.5 s. UnImportance takes the counter's current value.
                                    ' After this item, the counter is reset to 1, or in
                                    ' OnlyEarliestItemsOnWire mode it goes up by one to at most
                                    ' 10, with 0 jumping to 2.
                                    Dim thisDroppableRunItem As New QAE_DroppableRunItem With {.LogReference = logItemTimingBeingProcessed.ItemSequence.Reference, .Flags = logItemTimingBeingProcessed.ItemFlags,
                                       .MainLength = CSng(Math.Max(0.0, (removedLength - logItemBeingProcessed.MediaItemTiming.MediaStart).TotalSeconds)), .UnImportance = trimmableItemsProcessed}

                                    'If stretchable then set to a very slow playrate for the calculation but not realy stretchable, just for consistency
                                    If doFrontFade AndAlso logItemBeingProcessed.ItemType = MyriadItemTypes.Song AndAlso logItemBeingProcessed.HasAutoTrimStretch AndAlso logItemBeingProcessed.HasAutoTrimPlayRate Then
                                        thisDroppableRunItem.PlayRate = CSng(logItemBeingProcessed.AutoTrimPlayRate)
                                    Else
                                        thisDroppableRunItem.PlayRate = 1
                                    End If
                                    ' A new run begins when none is open. A pending link becomes
                                    ' its pre-roll. Its length is the sweeper impact over this
                                    ' item when the link is chained GoodNext, floored at zero, or
                                    ' otherwise the link's non-trimmed relative extro.
                                    If currentDroppableRun Is Nothing Then
                                        currentDroppableRun = New QAE_DroppableRun
                                        If pairPreRollItem IsNot Nothing Then
                                            currentDroppableRun.LinkPreRollItem = pairPreRollItem
                                            If logItemBeingProcessed.ChainType = LogItemChainTypeEnum.GoodNext Then
                                                Dim sweeperImp = MyriadLog.GetSweeperImpact(TimeSpan.Zero, logItemBeingProcessed.MediaItemTiming, pairPreRollItem.MediaItemTiming)
                                                If sweeperImp IsNot Nothing Then
                                                    currentDroppableRun.LinkPreRollLength = CSng(ModGeneral.Max(sweeperImp.SweeperImpact.TotalSeconds, 0.0))
                                                End If
                                            Else
                                                currentDroppableRun.LinkPreRollLength = CSng(pairPreRollItem.GetNonTrimmedRelativeExtro.TotalSeconds)
                                            End If
                                            pairPreRollItem = Nothing
                                        End If
                                        fullDropFadeList.Runs.Add(currentDroppableRun)
                                    End If
                                    currentDroppableRun.Items.Add(thisDroppableRunItem)
                                    logText = $"Available to Drop {logItemBeingProcessed.ToString()}, {thisDroppableRunItem.ToString()}"
                                    Append(logText, DebugMode.Verbose)
                                End If
                                'Move the position in the stack by some because the playing item should be able to be dropped with the next item
                                If autoTrimSettings.DropMode <> StationSettings.AutoTrimDropModeEnum.OnlyEarliestItemsOnWire Then trimmableItemsProcessed = 1 Else If trimmableItemsProcessed = 0 Then trimmableItemsProcessed = 2 Else If trimmableItemsProcessed < 10 Then trimmableItemsProcessed += 1
                            End If

                            ' Fade candidates are collected only when fades are allowed for this
                            ' time point type. AlwaysTryToFadeFirstItem accepts every candidate.
                            ' OnlyFadeItemsWithFadeEnding accepts quick or long fade endings.
                            ' DoNotFade accepts none.
                            If doAutoTrimFade Then
                                Dim addToFadeList = False
                                If Not (autoTrimSettings.AutoTrimAllowFadeMode = StationSettings.AutoTrimAllowFadeModeEnum.DoNotFade) Then
                                    If autoTrimSettings.AutoTrimAllowFadeMode = StationSettings.AutoTrimAllowFadeModeEnum.AlwaysTryToFadeFirstItem Then
                                        addToFadeList = True
                                    ElseIf (logItemBeingProcessed.MediaItemTiming.Ending = MediaEndingEnum.QuickFade) Or (logItemBeingProcessed.MediaItemTiming.Ending = MediaEndingEnum.LongFade) Then
                                        'So autotrimFade pass on the ItemList records of those records before the time point that who can be AutoFaded.  
                                        '------------------------------------------------------------------------
                                        addToFadeList = True
                                    End If
                                End If

                                ' Items flagged to play even when not allowed are kept out of the
                                ' fade list. The one exception is when the working list holds a
                                ' single item and the last item before the end may be faded.
                                If (logItemBeingProcessed.ItemFlags And LogItemFlagsEnum.PlayAudioEvenWhenNotAllowed) <> 0 Then
                                    'never try to fade an item that will still be playing after teh time point
                                    If workingLogItemTimings.Count = 1 AndAlso fadeLastItemBeforeEnd Then
                                        addToFadeList = True
                                    Else
                                        addToFadeList = False
                                    End If
                                End If

                                If addToFadeList Then
                                    ' List content is never faded. The rejection goes to verbose
                                    ' logging so it can be traced.
                                    Select Case logItemBeingProcessed.MediaItemTiming.ContentType
                                        Case MediaContentTypesEnum.List
                                            addToFadeList = False
                                            logText = $"Rejecting Fade {logItemBeingProcessed.ToString()}, due to being a List"
                                            Append(logText, DebugMode.Verbose)
                                        Case Else
                                    End Select
                                End If

                                If addToFadeList Then
                                    fullFadeList.Add(logItemTimingBeingProcessed)
                                    logText = $"Available to Fade {logItemBeingProcessed.ToString()}, {logItemTimingBeingProcessed.GetNonTrimmedRelativeExtro().TotalSeconds}"
                                    Append(logText, DebugMode.Verbose)
                                End If
                            End If
                        End If
                        ' A pending link only pairs with the run that starts right after it, so it
                        ' is cleared once a trimmable item has been handled.
                        pairPreRollItem = Nothing
                    Else
                        ' A non-trimmable media item closes the open run. When links may be
                        ' dropped, a cart resets the counter to 0 and anything else to 1. When
                        ' they may not, a cart or a GoodNext chain gives 0, so the items right
                        ' after it stay out of reach of the drop loop.
                        currentDroppableRun = Nothing
                        If autoTrimSettings.AllowLinksToBeDroppedWhenSongsAreDropped Then
                            'So autotrim pass on the ItemList record of previous continuity Or sweep with the same record position
                            ' so that when the link => 'after' item is dropped, the previous link Or sweeper will be ALSO dropped so there are no doubles Or weirdness in the play-list

                            '9/7/12 NO LONGER Drop links if the next link is a song <> Change for AutoTrim on block, and fade previous song
                            If logItemBeingProcessed.ItemType = MyriadItemTypes.Cart Then
                                trimmableItemsProcessed = 0
                            Else
                                trimmableItemsProcessed = 1
                            End If
                        Else
                            ' don't drop links if the song can not be
                            If (logItemBeingProcessed.ChainType = LogItemChainTypeEnum.GoodNext) Or
                            (logItemBeingProcessed.ItemType = MyriadItemTypes.Cart) Then
                                trimmableItemsProcessed = 0
                            Else
                                trimmableItemsProcessed = 1
                            End If
                        End If
                    End If
                    ' to deal with dropping of links
                End If

                ' When links may be dropped with songs, a Link without DoNotDrop becomes the
                ' pending pre-roll for the next run. Commands, sweepers, layered items and the
                ' GoodNext, GoodStart, LiveCue and LiveStart types leave the pending link as it
                ' is. Any other type clears it.
                If autoTrimSettings.AllowLinksToBeDroppedWhenSongsAreDropped Then
                    Select Case logItemBeingProcessed.ItemType
                        Case MyriadItemTypes.Command, MyriadItemTypes.Sweeper, MyriadItemTypes.Layered
                            '(No Change) Nothing a Sweeper or drops too
                        Case MyriadItemTypes.GoodNext, MyriadItemTypes.GoodStart, MyriadItemTypes.LiveCue, MyriadItemTypes.LiveStart
                        'Nothing as a Link might follow this song
                        Case MyriadItemTypes.Link
                            If (logItemBeingProcessed.ItemFlags And LogItemFlagsEnum.DoNotDrop) <> 0 Then
                                Exit Select
                            End If

                            pairPreRollItem = logItemTimingBeingProcessed
                        Case Else
                            pairPreRollItem = Nothing
                    End Select
                End If
            End If

            logItemBeingProcessed = Nothing
            '  Increment the lcv
            logItemTimingIndex += 1
        End While
        'write the full list back to log so do not call class
        tempPairRollList = Nothing

        ' Totals are read again after the scan because time has passed while live engine state was
        ' read. The excess is worked out again from the fresh remaining time.
        mainItemTimeRemaining = currentQaeState.MainItemTimeRemaining
        mainItemTimePlayed = currentQaeState.MainItemTimePlayed
        timeRemainInLog = mainItemTimeRemaining + baseTimeRemain
        excessTime = timeRemainInLog - timeRequiredToNextTime
        logText = $"(Seq:{currentSeqCount})"
        Append(logText)
        logText = "CurrentItem Time remaining : " & mainItemTimeRemaining.ToString() & " (" & mainItemTimeRemaining.TotalSeconds & " secs)"
        Append(logText)
        logText = "CurrentItem Time Played    : " & mainItemTimePlayed.ToString() & " (" & mainItemTimePlayed.TotalSeconds & " secs)"
        Append(logText)
        logText = "Next time Type             : " & nextTimeType.ToString() & " '" & nextTimeDateUtc.ToLocalTime() & "' (early: " &
            timeAffectingEarly.TotalSeconds & " secs)"
        Append(logText)
        logText = "Time req to next time      : " & timeRequiredToNextTime.ToString() & " (" & timeRequiredToNextTime.TotalSeconds & " secs)"
        Append(logText)
        logText = "Time remain in Log         : " & timeRemainInLog.ToString() & " (" & timeRemainInLog.TotalSeconds & " secs)"
        Append(logText)
        logText = "Post restore/Pre-Drop"
        Append(logText)
        ' This logs how many items can be dropped and faded and how much is still to cut before
        ' any item is dropped.
        logText = $"Available Drop/Fade count{fullDropFadeList.GetTotalItemCount()}/{fullFadeList.Count}, still to shave:{excessTime.ToString} ({excessTime.TotalSeconds} secs)"
        Append(logText)

        ' The run listing is only produced at verbose level. Errors while walking it are reported
        ' silently so that diagnostics cannot stop the run.
        If ___BRDebug.DebugMode >= DebugMode.Verbose Then
            Try
                logText = $"List of Item Runs ({fullDropFadeList.Runs.Count} runs):"
                Append(logText, DebugMode.Verbose)
                For lcvRun As Integer = 0 To fullDropFadeList.Runs.Count - 1
                    Dim droppableRun = fullDropFadeList.Runs(lcvRun)
                    If droppableRun IsNot Nothing Then
                        logText = $"Item Run({lcvRun}) Info:"
                        Append(logText, DebugMode.Verbose)
                        With droppableRun
                            If .LinkPreRollItem IsNot Nothing Then
                                logText = $"  LinkPreRollItem: {.LinkPreRollItem.ToString} Info:"
                                Append(logText, DebugMode.Verbose)
                            End If
                            For lcvRunItem As Integer = 0 To .Items.Count - 1
                                logText = $"  Item({lcvRunItem}): {.Items(lcvRunItem).ToString}:"
                                Append(logText, DebugMode.Verbose)
                            Next
                        End With
                    End If
                Next
            Catch ex As Exception
                ReportError("walking the qaeDroppableRuns to log them to debug files", ex, True)
            End Try
            logText = $"(Seq:{currentSeqCount}) Listed all Item Runs."
            Append(logText, DebugMode.Verbose)
        End If

        ' ********************************************************************************
        '' 5 Drop items if possible
        ' ********************************************************************************
        If fullDropFadeList.GetTotalItemCount() > 0 Then
            logText = $"(Seq:{currentSeqCount}) Dropping Items"
            Append(logText, DebugMode.Normal, DebugIndent.Indent)
            ' The highest UnImportance is the starting level for the drop loop. It is floored at 1
            ' so the loop runs at least once even when every item carries 0.
            Dim highestUnImportance As Integer = fullDropFadeList.GetHighestUnImportanceValue()
            If highestUnImportance <= 0 Then
                highestUnImportance = 1
            End If
            Dim finishedDropping As Boolean = False
            For dropPass As Integer = 1 To 3
                If finishedDropping Then
                    Exit For
                End If
                For unImportance As Integer = highestUnImportance To 1 Step -1
                    If finishedDropping Then
                        Exit For
                    End If
                    ' The runs at a level are taken latest first, and within each run the items
                    ' are taken last first. Items nearest the time point are therefore dropped
                    ' before earlier ones at the same level.
                    Dim runsToCheck = fullDropFadeList.GetAllRunsWithUnImportance(unImportance)
                    If runsToCheck IsNot Nothing AndAlso runsToCheck.Count <> 0 Then
                        runsToCheck.Reverse()
                        For Each droppableRun In runsToCheck
                            If finishedDropping Then
                                Exit For
                            End If
                            ' A copy of the run's items is reversed and walked. Removing a dropped
                            ' item from the run further down does not disturb this loop.
                            Dim runItems = droppableRun.Items.ToList()
                            runItems.Reverse()
                            For Each runItem In runItems
                                If runItem.LogReference > 0 Then
                                    Dim itemReference As Integer = runItem.LogReference
                                    Dim okToDrop As Boolean = True
                                    If dropPass = 1 Then
                                        'first pass only drops items that were added automatically
                                        If (runItem.Flags And LogItemFlagsEnum.AutoGenned) = 0 Then
                                            okToDrop = False
                                        End If
                                    ElseIf dropPass = 2 AndAlso fullFadeList.Any(Function(f) f.ItemSequence.Reference = itemReference) Then
                                        'second pass leaves items that could be faded instead
                                        okToDrop = False
                                    End If
                                    ' The impact length comes from the run, so it can reflect the
                                    ' item's position in the run and any attached pre-roll, rather
                                    ' than the raw MainLength alone.
                                    Dim impactLength As Single = droppableRun.GetItemImpactLength(runItem.LogReference)
                                    If okToDrop Then
                                        ' With StopAtFirstItemTooLong, the first eligible item
                                        ' that is longer than the remaining excess plus the early
                                        ' duration ends all dropping, across every pass and level.
                                        If autoTrimSettings.DropMode = StationSettings.AutoTrimDropModeEnum.StopAtFirstItemTooLong Then
                                            If impactLength > (excessTime + timeAffectingEarly).TotalSeconds Then
                                                finishedDropping = True
                                                Exit For
                                            End If
                                        End If
                                        ' An item is dropped only if it fits inside the excess
                                        ' plus the early duration, and only at its own level. For
                                        ' example, with 12 s excess, a 9.5 s item is dropped,
                                        ' leaving 2.5 s. A 4 s item after it is then kept.
                                        If impactLength <= (excessTime + timeAffectingEarly).TotalSeconds And runItem.UnImportance = unImportance Then
                                            Dim dropIndex As Integer = LogItemTiming.IndexOfLogReference(workingLogItemTimings, runItem.LogReference)
                                            If dropIndex >= 0 Then
                                                Dim droppedItem As LogItemTiming = workingLogItemTimings(dropIndex)
                                                droppedItem.ItemStatus = droppedItem.ItemStatus Or LogItemStatusEnum.Dropped
                                                droppedItem.SaveStatus = LogItemTiming.SaveStatusEnum.PendingSave
                                                changesWereMade = True
                                                Dim droppedLength As TimeSpan = TimeSpan.FromSeconds(impactLength)
                                                logText = $"Dropped {droppedItem.ToString} - Pass " & dropPass & " - " & ModGeneral.TrimmedTime(droppedLength, Common6.TrimTimeParts.HoursMinsSecsHundredths)
                                                Append(logText)
                                                ' Both the excess and the log total shrink by the
                                                ' impact. baseTimeRemain shrinks only for items
                                                ' after the main item, matching how the restore step
                                                ' counted them.
                                                excessTime -= droppedLength
                                                timeRemainInLog -= droppedLength
                                                If droppedItem.ItemSequence.IsAfter(mainItemSeq) Then
                                                    baseTimeRemain -= droppedLength
                                                End If
                                                ' The dropped reference is taken out of the run, the
                                                ' fade list and the stretchable set. The fade shares
                                                ' and stretch rate then ignore it, and an emptied
                                                ' run can be recognised in the link check that
                                                ' follows.
                                                QAE_AF_RemoveFromDropFadeLists(runItem.LogReference, fullDropFadeList, fullFadeList, minimumFadingItems)
                                                droppedItem = Nothing
                                                ' When links may be dropped and a run has lost all
                                                ' its items, its pre-roll link is marked dropped
                                                ' too. The link's own length is only reported in the
                                                ' log line.
                                                If autoTrimSettings.AllowLinksToBeDroppedWhenSongsAreDropped AndAlso droppableRun.Items.Count < 1 AndAlso droppableRun.LinkPreRollItem IsNot Nothing Then
                                                    'the whole run has gone, so drop the link in front of it too
                                                    Dim preRollItem As LogItemTiming = droppableRun.LinkPreRollItem
                                                    preRollItem.ItemStatus = preRollItem.ItemStatus Or LogItemStatusEnum.Dropped
                                                    preRollItem.SaveStatus = LogItemTiming.SaveStatusEnum.PendingSave
                                                    changesWereMade = True
                                                    logText = $"Also Dropped pre-roll link item {preRollItem.ToString} - Pass " & dropPass & " which accounted for " & ModGeneral.TrimmedTime(TimeSpan.FromSeconds(droppableRun.LinkPreRollLength), Common6.TrimTimeParts.HoursMinsSecsHundredths)
                                                    Append(logText)
                                                    preRollItem = Nothing
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            Next
                        Next
                    End If
                Next
            Next
            logText = $"(Seq:{currentSeqCount}) Finished dropping items"
            Append(logText, DebugMode.Normal, DebugIndent.Outdent)
            logText = $"Available Drop/Fade count{fullDropFadeList.GetTotalItemCount()}/{fullFadeList.Count}, still to shave:{excessTime.ToString} ({excessTime.TotalSeconds} secs)"
            Append(logText)
        End If

        ' ********************************************************************************
        '' 6 Stretch items if possible
        ' ********************************************************************************
        If (doFrontFade AndAlso Not ModGeneral.IsInRange(excessTime.TotalSeconds, -0.15F, 0.15F)) And (minimumFadingItems.Count > 0) Then
            logText = $"(Seq:{currentSeqCount}) Starting stretching if possible"
            Append(logText, DebugMode.Normal, DebugIndent.Indent)
            ' The stretch step runs when stretching is enabled, the excess lies outside ±0.15 s
            ' and stretchable items remain. The rate is D/(D − excess). For example, 400 s with 10
            ' s excess gives about 1.0256, faster. With −10 s it gives about 0.9756, slower.
            Dim totalStretchableDuration As Double = GetTotalStretchableDuration(minimumFadingItems)
            Dim stretchPlayRate As Double = totalStretchableDuration / (totalStretchableDuration - excessTime.TotalSeconds)
            ' The rate is limited to one minus the stretch percentage and one plus the shrink
            ' percentage. For example, 3% each way gives 0.97 to 1.03, so large overruns are only
            ' partly absorbed here.
            Dim maxPlayRate As Double = 1 + autoTrimSettings.MaxTimeShrinkPercentage / 100
            Dim minPlayRate As Double = 1 - autoTrimSettings.MaxTimeStretchPercentage / 100
            stretchPlayRate = ModGeneral.ToRange(stretchPlayRate, minPlayRate, maxPlayRate)
            ' An exact rate of 1.0 means nothing is stretched. Otherwise every stretchable item
            ' gets the same rate, and any trim on it is cleared.
            If Not stretchPlayRate.Equals(1.0) Then
                For Each stretchItem In minimumFadingItems
                    stretchItem.AutoTrimMode = LogItem.AutoTrimModeEnum.Stretch
                    stretchItem.AutoTrimPlayRate = stretchPlayRate
                    stretchItem.AutoTrim = TimeSpan.Zero
                    Dim stretchItemLength As Double = stretchItem.GetEffectiveRelativeExtro(False).TotalSeconds
                    ' Each item's change is its length divided by the rate, minus its length,
                    ' rounded to milliseconds. For example, 200 s at 1.0256 becomes 195.008 s, a
                    ' change of −4.992 s, which lowers the excess by that amount.
                    Dim lengthChange As Double = Math.Round(stretchItemLength / stretchPlayRate - stretchItemLength, 3)
                    excessTime += TimeSpan.FromSeconds(lengthChange)
                    timeRemainInLog += TimeSpan.FromSeconds(lengthChange)
                    stretchItem.SaveStatus = LogItemTiming.SaveStatusEnum.PendingSave
                    changesWereMade = True
                    ' The stretch is pushed to the live engine item at once, so the playing item
                    ' speeds up or slows down before the database write.
                    Await ChangeQaeItemAutoFadeAsync(stretchItem.ItemSequence.Reference, stretchItem.AutoTrimMode, stretchItem.AutoTrim, stretchItem.AutoTrimPlayRate)
                    stretchItem = Nothing
                Next
            End If
            logText = $"(Seq:{currentSeqCount}) Finished stretching if possible"
            Append(logText, DebugMode.Normal, DebugIndent.Outdent)
        End If

        ' ********************************************************************************
        '' 7 Fade cuts if possible
        ' ********************************************************************************
        excessTime = timeRemainInLog - timeRequiredToNextTime

        '9/7/12 First fade the currentitem upto the next item
        Dim lastTrimFadedLogItemTiming As LogItemTiming

        ' The excess is recomputed from the log total without the early duration, and fading runs
        ' only while it is above zero. It is also skipped when the next time point is a stop.
        If doAutoTrimFade AndAlso (excessTime > TimeSpan.Zero) Then
            logText = $"(Seq:{currentSeqCount}) Starting Fading if possible"
            Append(logText, DebugMode.Normal, DebugIndent.Indent)
            Dim fadeLogItemTimings As List(Of LogItemTiming) = workingLogItemTimings
            Dim lcvFadePass As Integer
            ' There are two fade passes. In each one, a backward scan repeatedly looks for a
            ' candidate and fades it, until the excess is down to 0.1 s or the scan runs off the
            ' front of the list.
            For lcvFadePass = 1 To 2 'cant be 0 otherwise the 'timeInPass will pass the keypoint currentitem
                Dim doCurrentItemFade As Boolean = False
                ' With no fade candidates and the last item before the end allowed to fade, any
                ' item that passes the basic test may be faded, whatever the fade mode.
                If (fullFadeList.Count = 0) And fadeLastItemBeforeEnd Then
                    doCurrentItemFade = True
                End If
                Dim optionToTryFading As Boolean = False
                If (fullFadeList.Count >= 1) Or doCurrentItemFade Then
                    logText = $"FadePassIndex:{lcvFadePass}, TrimmableItems.Count={fullFadeList.Count.ToString}, ForceFadeLastItem={doCurrentItemFade}"
                    Append(logText)
                    ' The scan starts from the last working item, so items closest to the time
                    ' point are faded first.
                    Dim searchIndex As Integer = fadeLogItemTimings.Count - 1
                    Do Until (searchIndex < 0) Or (excessTime <= TimeSpan.FromSeconds(0.1)) 'stop searching for an item to fade
                        While searchIndex >= 0
                            Dim fadeCandidate As LogItemTiming = fadeLogItemTimings(searchIndex)
                            optionToTryFading = False
                            ' A candidate must not already be adjusted in this run, must be of a
                            ' trimmable type and must have status exactly Scheduled.
                            ' AutoTrimAdjusted is what stops the second pass from fading the same
                            ' item twice.
                            If ((fadeCandidate.AutoTrimAdjusted = False AndAlso _Log.StationSettings.IsMyriadItemTypeTrimmable(fadeCandidate.ItemType)) And (fadeCandidate.ItemStatus = LogItemStatusEnum.Scheduled)) Then
                                If (fadeCandidate.ItemFlags And LogItemFlagsEnum.PlayAudioEvenWhenNotAllowed) = 0 Then
                                    If fadeCandidate.MediaItemTiming IsNot Nothing Then
                                        If (doCurrentItemFade) Then
                                            optionToTryFading = True
                                            Exit While
                                        Else
                                            Select Case autoTrimSettings.AutoTrimAllowFadeMode
                                                Case StationSettings.AutoTrimAllowFadeModeEnum.DoNotFade
                                                Case StationSettings.AutoTrimAllowFadeModeEnum.AlwaysTryToFadeFirstItem
                                                    optionToTryFading = True
                                                    Exit While
                                                Case StationSettings.AutoTrimAllowFadeModeEnum.OnlyFadeItemsWithFadeEnding
                                                    If (fadeCandidate.MediaItemTiming.Ending = MediaEndingEnum.QuickFade) Or (fadeCandidate.MediaItemTiming.Ending = MediaEndingEnum.LongFade) Then
                                                        optionToTryFading = True
                                                        Exit While
                                                    End If
                                            End Select
                                        End If
                                    End If
                                Else
                                    'special case to just drop the song instead of trying to fade it when the next time is a stop
                                    If workingLogItemTimings.Count = 1 AndAlso fadeLastItemBeforeEnd Then
                                        ' A flagged item may be taken only as the single working
                                        ' item with the last item allowed to fade. In that branch
                                        ' its media timing is not checked.
                                        optionToTryFading = True
                                        Exit While
                                    End If
                                End If
                            End If
                            'don't try any more than this searach item, or all if calculating on a stop segue
                            If fadeCandidate.ItemSequence.IsBefore(mainItemSeq) Then
                                ' The candidate test runs before this check, so an item before the
                                ' main item is still taken if it qualifies. Otherwise the inner
                                ' loop ends, and the outer loop steps one index down and tries
                                ' again.
                                Exit While
                            End If
                            searchIndex -= 1
                            fadeCandidate = Nothing
                        End While

                        ' The index must still point into the list, since leaving the inner loop
                        ' by running past the front leaves searchIndex at −1.
                        If optionToTryFading And (searchIndex >= 0) And (searchIndex < fadeLogItemTimings.Count) Then
                            Dim fadeTime As TimeSpan = TimeSpan.Zero
                            Dim fadeTimeDecimals As Double = 0
                            Dim thisLogItemTiming As LogItemTiming = fadeLogItemTimings(searchIndex)
                            lastTrimFadedLogItemTiming = thisLogItemTiming
                            ' With a per-last-item limit, the fade is the excess capped at that
                            ' limit, unless the current-item fade is forced, in which case the
                            ' whole excess is taken. For example, 20 s excess with a 12 s cap
                            ' gives 12 s.
                            If (autoTrimSettings.MaxTrimLastItemIsEnabled And (autoTrimSettings.MaxTrimLastItemDuration.TotalSeconds > 0)) Then
                                If (excessTime > autoTrimSettings.MaxTrimLastItemDuration And Not doCurrentItemFade) Then
                                    fadeTime = autoTrimSettings.MaxTrimLastItemDuration
                                Else
                                    fadeTime = excessTime
                                End If
                            Else
                                ' Without that limit, a single candidate takes the whole excess.
                                ' Otherwise each other candidate is given a rounded share, capped
                                ' per item, and this item takes the rest. For example, 9 s over 3
                                ' items with a 5 s cap gives a 3 s share and 3 s here. With a 2 s
                                ' cap it gives 2 s shares and 5 s here.
                                If (fullFadeList.Count <= 1) Then
                                    fadeTime = excessTime
                                Else
                                    fadeTimeDecimals = Math.Round((excessTime.TotalSeconds / fullFadeList.Count), 2)
                                    fadeTimeDecimals = Math.Min(autoTrimSettings.MaxTrimEachItemDuration.TotalSeconds, fadeTimeDecimals)
                                    fadeTime = excessTime - TimeSpan.FromSeconds((fadeTimeDecimals * (fullFadeList.Count - 1)))
                                End If
                            End If
                            ' The trim point is in media time, so for a stretched item the playout
                            ' time is multiplied by its play rate. For example, 4 s at rate 1.03
                            ' moves the extro 4.12 s in the media.
                            Dim adjFadeTime = fadeTime
                            If lastTrimFadedLogItemTiming.HasAutoTrimStretch And lastTrimFadedLogItemTiming.HasAutoTrimPlayRate Then
                                adjFadeTime = TimeSpan.FromSeconds(fadeTime.TotalSeconds * lastTrimFadedLogItemTiming.AutoTrimPlayRate)
                            End If

                            '=====================================================
                            'if currently playing item then 
                            ' - fade from just after media start, make sure that the extro start is after the media start and not too close
                            '=====================================================
                            Dim newExtroStart = lastTrimFadedLogItemTiming.MediaItemTiming.ExtroStart - adjFadeTime
                            ' When the new extro point would fall within 1.5 s after the media
                            ' start, a normal fade is impossible. For example, a 30 s extro with a
                            ' 29 s fade gives 1 s, which is too early.
                            If newExtroStart <= lastTrimFadedLogItemTiming.MediaItemTiming.MediaStart.Add(TimeSpan.FromSeconds(1.5)) Then
                                ' The playing item is at index 0 of the active list and cannot be
                                ' dropped, so it is faded 5 s after its played time instead, with
                                ' the played time floored at 0.01 s. The fade amount becomes the
                                ' distance from there to the old extro point. For example, 30 s
                                ' minus 17 s gives 13 s. The live engine item gets this change in
                                ' the push after saving.
                                Dim currentItem = GetQaeItem(lastTrimFadedLogItemTiming.ItemSequence.Reference)
                                If (currentItem IsNot Nothing) AndAlso (_ActiveItems.Items.IndexOf(currentItem) = 0) Then
                                    logText = $"FirstFade: Item needs To be faded by more than it Is Long, but Is currently playing item '{lastTrimFadedLogItemTiming.ToString}'"
                                    Append(logText)
                                    Dim fadePoint = ModGeneral.Max(currentItem.PlayedTime, TimeSpan.FromSeconds(0.01))
                                    newExtroStart = fadePoint.Add(TimeSpan.FromSeconds(5))
                                    '                                Remove this from the excess
                                    fadeTime = lastTrimFadedLogItemTiming.MediaItemTiming.ExtroStart - newExtroStart
                                    '                                Mark this item as faded
                                    lastTrimFadedLogItemTiming.AutoTrimMode = lastTrimFadedLogItemTiming.AutoTrimMode Or LogItem.AutoTrimModeEnum.Trim
                                    lastTrimFadedLogItemTiming.AutoTrim = newExtroStart
                                    excessTime -= fadeTime
                                    logText = "FirstFade: Faded QAECurrentItem:" & fadeTime.ToString() & " off " & lastTrimFadedLogItemTiming.ToString()
                                    Append(logText)
                                    lastTrimFadedLogItemTiming.SaveStatus = LogItemTiming.SaveStatusEnum.PendingSave
                                    lastTrimFadedLogItemTiming.AutoTrimAdjusted = True
                                    changesWereMade = True
                                Else
                                    'Drop the item as it is not playing -
                                    lastTrimFadedLogItemTiming.ItemStatus = lastTrimFadedLogItemTiming.ItemStatus Or LogItemStatusEnum.Dropped
                                    ' An item that is not playing is dropped instead of faded. The
                                    ' span from its media start to its extro point comes off the
                                    ' excess, and off the base time if it lies after the main
                                    ' item.
                                    lastTrimFadedLogItemTiming.SaveStatus = LogItemTiming.SaveStatusEnum.PendingSave
                                    lastTrimFadedLogItemTiming.AutoTrimAdjusted = True
                                    changesWereMade = True
                                    excessTime -= (lastTrimFadedLogItemTiming.MediaItemTiming.ExtroStart - lastTrimFadedLogItemTiming.MediaItemTiming.MediaStart)
                                    If lastTrimFadedLogItemTiming.ItemSequence.IsAfter(mainItemSeq) Then
                                        baseTimeRemain -= (lastTrimFadedLogItemTiming.MediaItemTiming.ExtroStart - lastTrimFadedLogItemTiming.MediaItemTiming.MediaStart)
                                    End If

                                    logText = "Faded too much, so dropped " & lastTrimFadedLogItemTiming.ToString
                                    Append(logText)
                                End If
                            Else
                                'normal fade
                                lastTrimFadedLogItemTiming.AutoTrimMode = lastTrimFadedLogItemTiming.AutoTrimMode Or LogItem.AutoTrimModeEnum.Trim
                                ' AutoTrim holds the new extro point, which is a media position
                                ' and not an amount. The Trim bit is added to the mode, so any
                                ' stretch mode on the item is kept.
                                lastTrimFadedLogItemTiming.AutoTrim = newExtroStart
                                excessTime -= fadeTime
                                timeRemainInLog -= fadeTime
                                If lastTrimFadedLogItemTiming.ItemSequence.IsAfter(mainItemSeq) Then
                                    baseTimeRemain -= (fadeTime)
                                End If

                                logText = "FirstFade: Faded " & fadeTime.ToString() & " off " & lastTrimFadedLogItemTiming.ToString()
                                Append(logText)

                                lastTrimFadedLogItemTiming.SaveStatus = LogItemTiming.SaveStatusEnum.PendingSave
                                lastTrimFadedLogItemTiming.AutoTrimAdjusted = True
                                changesWereMade = True
                                ' A normal fade is pushed to the live engine item at once, so the
                                ' item fades at the new point even before the save.
                                Await ChangeQaeItemAutoFadeAsync(lastTrimFadedLogItemTiming.ItemSequence.Reference, lastTrimFadedLogItemTiming.AutoTrimMode, lastTrimFadedLogItemTiming.AutoTrim, lastTrimFadedLogItemTiming.AutoTrimPlayRate)
                            End If
                            ' Removing the item from the lists lowers fullFadeList.Count. The next
                            ' candidate's share is then worked out over fewer items, and the item
                            ' cannot be dropped or stretched again.
                            QAE_AF_RemoveFromDropFadeLists(lastTrimFadedLogItemTiming.ItemSequence.Reference, fullDropFadeList, fullFadeList, minimumFadingItems)
                            lastTrimFadedLogItemTiming = Nothing

                        End If
                        ' After a fade, or a failed search, the scan moves one index down. The
                        ' outer loop ends once the index goes below zero or the excess is small
                        ' enough.
                        searchIndex -= 1
                    Loop
                End If
            Next
            logText = $"(Seq:{currentSeqCount}) Finished fading if possible"
            Append(logText, DebugMode.Normal, DebugIndent.Outdent)
            fadeLogItemTimings = Nothing
        End If

        '********************************************************************
        ' Do The actual update to the log
        '********************************************************************
        logText = $"(Seq:{currentSeqCount}) Starting log item updates"
        ' Only items marked PendingSave are written. Restored, dropped, stretched and faded items
        ' all carry that mark, and anything left out keeps its stored values.
        Append(logText)

        '-----------------------------------------------------------------------------
        'do the updatelog item changes in a separate DB connection so that the position pointers
        ' do not get changed within serialisation  of connections - this is because a datareader and
        ' an execute non-query actully lock other items in the log, and thus one cannot be processed
        ' within the other
        '-----------------------------------------------------------------------------
        Try
            ' The transaction scope uses read-committed isolation around a new connection. All row
            ' updates commit together when the scope is disposed after Complete, and none do if
            ' Complete is never reached.
            Using scope = DatabaseMethods.CreateTransactionScope(Transactions.IsolationLevel.ReadCommitted)
                Try
                    Using remoteDbConnection As SqlConnection = myrLoc.GetNewDbConnection(False)
                        ' One parameterized statement is reused for every row. The parameters are
                        ' created once with placeholder values and overwritten for each item, so
                        ' the same SqlCommand runs once per pending item.
                        Dim sqlUpdateLogItem As String = "UPDATE [" & FullLog.TableName & "] " &
                            " SET [AutoTrimMode]=@autoTrimMode,AutoTrim=@autoTrim,AutoTrimPlayRate=@autoTrimPlayRate, " &
                            " ItemStatus=@itemStatus,PlayingLocation=@PlayingLocation,PlayingState=@PlayingState WHERE [Reference]=@Reference"
                        Using updateCommand As New SqlCommand(sqlUpdateLogItem, remoteDbConnection)
                            updateCommand.Parameters.Add("@autoTrimMode", SqlDbType.Int).Value = DBNull.Value
                            updateCommand.Parameters.Add("@autoTrim", SqlDbType.Float).Value = DBNull.Value
                            updateCommand.Parameters.Add("@autoTrimPlayRate", SqlDbType.Float).Value = DBNull.Value
                            updateCommand.Parameters.Add("@itemStatus", SqlDbType.Int).Value = 0
                            updateCommand.Parameters.Add("@Reference", SqlDbType.Int).Value = 0
                            updateCommand.Parameters.Add("@playingLocation", SqlDbType.Int).Value = 0
                            updateCommand.Parameters.Add("@playingState", SqlDbType.Int).Value = LogItemPlayingStateEnum.NeverPlayed

                            With workingLogItemTimings
                                For lcv = 0 To .Count - 1
                                    Dim thisItemTiming As LogItemTiming = .Item(lcv)
                                    ' Items not pending keep their SaveStatus, so the push loop
                                    ' after the commit only touches items this run actually wrote.
                                    If thisItemTiming.SaveStatus = LogItemTiming.SaveStatusEnum.PendingSave Then
                                        logText = $"(Seq:{currentSeqCount}) Updating '{thisItemTiming.ToString}' trimMode:{thisItemTiming.AutoTrimMode.ToString}, trim:{thisItemTiming.AutoTrim.TotalSeconds} secs, AutoTrimPlayRate:{thisItemTiming.AutoTrimPlayRate}, status:{thisItemTiming.ItemStatus.ToString}"
                                        Append(logText)
                                        Try
                                            ' With mode None, all three trim columns are stored as
                                            ' NULL. Otherwise a trim point of zero or less is
                                            ' stored as NULL, and so is a play rate of exactly 0
                                            ' or 1. A normal-speed item therefore never stores a
                                            ' rate.
                                            If thisItemTiming.AutoTrimMode <> LogItem.AutoTrimModeEnum.None Then
                                                updateCommand.Parameters("@autoTrimMode").Value = thisItemTiming.AutoTrimMode
                                                updateCommand.Parameters("@autoTrim").Value = If(thisItemTiming.AutoTrim <= TimeSpan.Zero, CType(DBNull.Value, Object), thisItemTiming.AutoTrim.TotalSeconds)   'set the value fo this item
                                                updateCommand.Parameters("@autoTrimPlayRate").Value = If((thisItemTiming.AutoTrimPlayRate = 0) OrElse (thisItemTiming.AutoTrimPlayRate = 1), CType(DBNull.Value, Object), thisItemTiming.AutoTrimPlayRate)  'set the value fo this item
                                            Else
                                                updateCommand.Parameters("@autoTrimMode").Value = DBNull.Value
                                                updateCommand.Parameters("@autoTrim").Value = DBNull.Value    'set the value fo this item
                                                updateCommand.Parameters("@autoTrimPlayRate").Value = DBNull.Value
                                            End If
                                            updateCommand.Parameters("@itemStatus").Value = thisItemTiming.ItemStatus
                                            updateCommand.Parameters("@Reference").Value = thisItemTiming.ItemSequence.Reference
                                            updateCommand.Parameters("@playingLocation").Value = 0
                                            updateCommand.Parameters("@playingState").Value = LogItemPlayingStateEnum.NeverPlayed
                                            ' Items still scheduled report their live state. If
                                            ' the engine item has started, it is marked NowPlaying
                                            ' at this location. If its cue level is 255 or more,
                                            ' it is marked as cueing next. Anything else,
                                            ' including dropped items, is stored as never played
                                            ' at location 0.
                                            If thisItemTiming.ItemStatus = LogItemStatusEnum.Scheduled Then
                                                Dim qaeItem = GetQaeItem(thisItemTiming.ItemSequence.Reference)
                                                If qaeItem IsNot Nothing Then
                                                    If qaeItem.HasStarted Then
                                                        updateCommand.Parameters("@playingLocation").Value = myrLoc.LocationId
                                                        updateCommand.Parameters("@playingState").Value = LogItemPlayingStateEnum.NowPlaying
                                                    ElseIf (qaeItem.CueLevel >= 255) Then
                                                        updateCommand.Parameters("@playingLocation").Value = myrLoc.LocationId
                                                        updateCommand.Parameters("@playingState").Value = LogItemPlayingStateEnum.PreCueCueingNextItem
                                                    End If
                                                End If
                                            End If
                                            ' A row count of zero marks the item as Error rather
                                            ' than Saved, so it is left out of the engine push.
                                            If updateCommand.ExecuteNonQuery > 0 Then
                                                thisItemTiming.SaveStatus = LogItemTiming.SaveStatusEnum.Saved
                                            Else
                                                thisItemTiming.SaveStatus = LogItemTiming.SaveStatusEnum.Error
                                            End If

                                        Catch ex2 As SqlException
                                            ' A SQL or other failure on one row is reported and
                                            ' the loop goes on to the next item. The failed item's
                                            ' SaveStatus stays PendingSave.
                                            ReportError(String.Format(My.Resources.PlayoutStringResources.UpdatingTimingInfoFor0InLogText, thisItemTiming.ItemTitle), ex2, True)
                                        Catch ex3 As Exception
                                            ReportError(String.Format(My.Resources.PlayoutStringResources.UpdatingTimingInfoFor0InLogText, thisItemTiming.ItemTitle), ex3, True)
                                        End Try
                                    End If
                                    thisItemTiming = Nothing
                                Next
                            End With
                        End Using  'updateCommand
                    End Using  'remoteDbConnection
                    ' Complete only marks the transaction for commit. The commit itself happens
                    ' when the scope is disposed, after the engine push loop below has run.
                    scope.Complete()

                    'apply the saved changes to the items in the Qae
                    With workingLogItemTimings
                        ' Only rows saved to the database are pushed to the live engine items. An
                        ' item whose mode is None is reset to no trim at rate 1.
                        For lcvSaved As Integer = 0 To .Count - 1
                            Dim savedItemTiming As LogItemTiming = .Item(lcvSaved)
                            If savedItemTiming.SaveStatus = LogItemTiming.SaveStatusEnum.Saved Then
                                If savedItemTiming.AutoTrimMode <> LogItem.AutoTrimModeEnum.None Then
                                    Await ChangeQaeItemAutoFadeAsync(savedItemTiming.ItemSequence.Reference, savedItemTiming.AutoTrimMode, savedItemTiming.AutoTrim, savedItemTiming.AutoTrimPlayRate)
                                Else
                                    Await ChangeQaeItemAutoFadeAsync(savedItemTiming.ItemSequence.Reference, LogItem.AutoTrimModeEnum.None, TimeSpan.Zero, 1)
                                End If
                            End If
                            savedItemTiming = Nothing
                        Next
                    End With
                Catch ex As Exception
                    ' Connection and command failures are reported here. In that case Complete is
                    ' never reached, so the scope rolls the transaction back on disposal.
                    ReportError("opening a connection to the database to update Log Item's timing information", ex, True, False)
                End Try
            End Using
        Catch ex As Exception
            ' This handler covers failures while creating the transaction scope itself, before any
            ' connection has been opened.
            ReportError("getting a transaction to start updating the log", ex, True)
        End Try
        logText = $"(Seq:{currentSeqCount}) Finished item updates"
        Append(logText)
        logText = $"(Seq:{currentSeqCount}) Available Drop/Fade count:{fullDropFadeList.GetTotalItemCount()}/{fullFadeList.Count}, still to shave:{excessTime.ToString} ({excessTime.TotalSeconds} secs)"
        Append(logText)

        ' The final read starts from the main item again, with WriteTimingChanges True. This saves
        ' the recalculated start times, including all AutoTrim changes, and gives the state its
        ' new base time and next time point. Its results are copied whether or not the call
        ' reports success.
        Dim newUpdateParams = New ILog.UpdateStartTimesStructure With {.StartSequenceBase = mainItemSeq.SequenceBase, .StartSequenceIndex = mainItemSeq.SequenceIndex, .CalledByQae = True,
                                        .UseAutoFadeInfo = True, .WriteTimingChanges = True, .BaseStartDateTimeUtc = currentQaeState.MainItemEndDateTimeUtc}

        FullLog.UpdateHourStartTimes(newUpdateParams, _SilentMode)
        currentQaeState.BaseTimeRemain = newUpdateParams.RetTotalItemDurationUntilNextTime
        currentQaeState.BaseTimeToNextStop = newUpdateParams.RetTotalItemDurationUntilNextStop
        currentQaeState.NextTimeItemSequence = newUpdateParams.RetNextTimeEventSequence
        currentQaeState.NextTimeItemDateTimeUtc = newUpdateParams.RetNextTimeEventDateTimeUtc
        currentQaeState.NextTimeItemType = newUpdateParams.RetNextTimeItemType

        ' Update anything that listens for timing changes so that is has the new time change
        RaiseEvent QaeStateTimingUpdated(Me, EventArgs.Empty)

        ' The new base time is logged after the timing-updated event, so the log shows the value
        ' that listeners received.
        logText = $"(Seq:{currentSeqCount}) Base Time remaining  : " & currentQaeState.BaseTimeRemain.ToString()
        Append(logText)

        '********************************************************************
        ' Finished updates
        '********************************************************************
        Dim hourDataTimeTaken = internalWatch.ElapsedMilliseconds

        ' The elapsed time is taken just before the finished event. The last field of the exit log
        ' line is therefore the time spent in that event's handlers and in the active-items
        ' refresh.
        RaiseEvent AutoTrimFinished(Me, afEventArgs)
        ' Active items are only refreshed when this run changed something. A run that only
        ' recalculated leaves the engine list as it is.
        If changesWereMade Then
            RequestUpdateActiveItems(True)
        End If

        internalWatch.Stop()
        ' Three figures are logged: the total time, the time since processing began, and the time
        ' spent after the hour data was done.
        ExitMethod2(DebugMode.Normal, $"(Seq:{currentSeqCount}) StationId:{StationId}, UpdateLogItemTimingInternal completed, totalTimeTaken={internalWatch.ElapsedMilliseconds}ms, autoTrimTime={internalWatch.ElapsedMilliseconds - elapsedBeforeProcessing}ms, timeDuringAutoTrimFinishedEvent={internalWatch.ElapsedMilliseconds - hourDataTimeTaken}ms")
        Return True
    End Function

#End Region

End Class
