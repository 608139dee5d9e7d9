' Switches the audio engine to a new playout mode starting at a given log sequence. The async
' function first fills in a missing sequence and hour start item from the log, resolves the
' requested mode, records metrics and may request on-air control. It then applies the AutoFade and
' forced-mode rules and writes the result back to the hour in the log. Leaving standby clears play
' markers, waits briefly for the split manager, merges adverts and starts running. Otherwise it
' clears trims and refreshes timings, and then stores the mode, logs history, ensures the engine
' loop exists and raises ModeChangedEvent.
Imports System.Windows
Imports GaldeLio.Common6
Imports GaldeLio.Common6.EnumFunctions
Imports GaldeLio.Common6.UI
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.DbCoreShared
Imports GaldeLio.MyriadDatabaseCore6.MyriadLog
Imports GaldeLio.MyriadDatabaseCore6.OnAirControl
Imports GaldeLio.MyriadMediaEngineCore6.MeQaeInterface
Imports GaldeLio.MyriadMediaEngineCore6.RemoteMediaEngine
Imports GaldeLio.MyriadPlayoutCore6.Connections
Imports GaldeLio.MyriadPlayoutCore6.My.Resources
Partial Public Class QnxtAudioEngine
    Inherits QaeBase
    Implements IQae


    ''' <summary>
    ''' Returns False only when the hour start cannot be found or starting from standby fails.
    ''' params is filled in as it goes (StartSequence, ActualHourStartItem, NewMode, MetricsProps),
    ''' so the caller sees the resolved values afterwards.
    ''' </summary>
    Private Async Function ChangeModeInternalAsync(ByVal params As IQae.ChangeModeParams) As Task(Of Boolean)

        DebugMethodEnter(params.ToString)
        Dim changeModeArgs = params
        Console.WriteLine(String.Format(PlayoutStringResources.QaeModeRequestChangeTo0Text, changeModeArgs.NewMode))
        Dim newMode As DbCoreShared.QaeModeEnum = changeModeArgs.NewMode

        ' A SequenceBase of zero is treated as an incomplete sequence and is re-read from the log
        ' by its Reference, because the hour-start lookup and the history entries below depend on
        ' SequenceBase.
        If changeModeArgs.StartSequence.SequenceBase = 0 Then
            changeModeArgs.StartSequence = _Log.ReadItemSequence(changeModeArgs.StartSequence.Reference)
        End If

        ' Captured before any SetStateMode call, so every later standby branch reflects the mode
        ' at entry; a mode value of 0 counts as standby here.
        Dim wasInStandby As Boolean = _QaeState.Mode = 0

        If changeModeArgs.ActualHourStartItem Is Nothing Then
            DebugAppend("Need to Read Hour Start from DB")
            changeModeArgs.ActualHourStartItem = _Log.ReadHourStartItem(changeModeArgs.StartSequence.SequenceBase, params.SilentMode)
        End If
        ' This second check catches a failed database read. TimeTaken is stopped on each return
        ' path, and here the dialog appears only when SilentMode is off.
        If changeModeArgs.ActualHourStartItem Is Nothing Then
            changeModeArgs.TimeTaken?.Stop()
            If Not changeModeArgs.SilentMode Then
                MessageBox.Show(PlayoutStringResources.HourCannotBeFoundInScheduledLogText, PlayoutStringResources.ChangeModeText, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End If

            DebugMethodExit("Can't Find Hour Start")
            Return False
        End If

        ' None means follow the hour's scheduled mode, so requesting None for an hour stored as
        ' Fade resolves newMode to Fade.
        If newMode = DbCoreShared.QaeModeEnum.None Then
            DebugAppend("New Mode: Query Log")
            newMode = changeModeArgs.ActualHourStartItem.HourMode
            DebugAppend("Resolved New Mode: " & newMode.ToString)
        End If

        'get metric properties
        changeModeArgs.MetricsProps("qaeMode") = QaeState.Mode.ToString
        ' The qaeMode entry above holds the engine's mode before the change, while requestedMode
        ' holds the resolved mode before any AutoFade or forced-mode adjustment.
        changeModeArgs.MetricsProps("requestedMode") = newMode.ToString
        changeModeArgs.MetricsProps("changeModeReason") = changeModeArgs.Reason.ToString
        changeModeArgs.MetricsProps("promptStartAfterCurrent") = changeModeArgs.PromptStartAfterCurrent.ToString
        changeModeArgs.MetricsProps("StartAfterItemInPlayer") = changeModeArgs.StartAfterItemInPlayer.ToString
        changeModeArgs.MetricsProps("forceTakeOnAirControl") = changeModeArgs.ForceTakeOnAirControl.ToString
        MetricsWatcher.TrackEvent("ChangeMode", changeModeArgs.MetricsProps, Nothing)

        'request On-Air Control
        Dim takeOnAirControl As Boolean = False
        ' This is assigned only in the branches that can set takeOnAirControl to True, so it
        ' always has a meaningful value when the request is made.
        Dim onAirControlRequest As RequestReasonEnum
        If SegEditMode Then
            takeOnAirControl = False
        ElseIf changeModeArgs.ForceTakeOnAirControl Then
            takeOnAirControl = True
            onAirControlRequest = RequestReasonEnum.Explicit
        Else
            'only interested in this is if we are in Standby....
            If wasInStandby Then
                ' IsStarting stays True until one of the later exits clears it: the
                ' already-in-mode return, the start failure or the final store.
                _QaeState.IsStarting = True 'so that we dont run the last items...
                DebugAppend("Current Mode: Standby, checking OnAirControllerType")
                If PlayoutSettings IsNot Nothing Then
                    With PlayoutSettings.OnAirControl
                        Select Case .ControlMode
                            Case ControlModeEnum.Controller
                                takeOnAirControl = False
                            Case ControlModeEnum.Auto, ControlModeEnum.None
                                ' A schedule switch never takes control automatically, while other
                                ' reasons follow the TakeAtLogStart setting; Controller mode never
                                ' takes it.
                                If Not changeModeArgs.Reason = IQae.ChangeModeReasonEnum.ScheduleSwitch Then
                                    takeOnAirControl = .TakeAtLogStart
                                End If
                                onAirControlRequest = RequestReasonEnum.StartAutomation       'Was ModeChange but we only get requested reasons in.
                                DebugAppend("Take On-Air at Log Start: " & takeOnAirControl)
                        End Select
                    End With
                End If
            End If


        End If 'segedit

        ' Skipped when this engine already holds control; a rejected request is only logged and
        ' the mode change carries on.
        If takeOnAirControl AndAlso _OnAirControl IsNot Nothing AndAlso Not _OnAirControl.IsController Then
            DebugAppend("Request On-Air Control", DebugIndent.Indent)
            If _OnAirControl.RequestOnAirControl(onAirControlRequest, False) Then
                DebugAppend("Request On-Air Control OK", DebugIndent.Outdent)
            Else
                DebugAppend("Request On-Air Control Rejected", DebugIndent.Outdent)
            End If
        End If

        ' newQaeMode keeps the requested mode for the hour in the log, while newMode may be
        ' downgraded for the engine, so an AutoFade request without control leaves the hour marked
        ' AutoFade but runs the engine in Fade.
        Dim newQaeMode As DbCoreShared.QaeModeEnum = newMode
        If newMode = DbCoreShared.QaeModeEnum.AutoFade And (_OnAirControl Is Nothing OrElse Not _OnAirControl.IsController) Then    'AutoFade Mode ants On-Air Control
            DebugAppend("Don't have Control so disabling AutoFade Mode")
            newMode = DbCoreShared.QaeModeEnum.Fade
        End If

        ' Forcing None or Standby leaves the request alone; any other forced mode overrides both
        ' the engine mode and the hour mode.
        Select Case ForceQaeMode
            Case DbCoreShared.QaeModeEnum.None
            Case DbCoreShared.QaeModeEnum.Standby
            Case Else
                'ensure hour is forced qae mode
                newMode = ForceQaeMode
                newQaeMode = ForceQaeMode
        End Select

        ' The log is corrected before the comparison below, so the hour's stored mode is updated
        ' even when the engine is already in the right mode.
        If changeModeArgs.ActualHourStartItem.HourMode <> newQaeMode Then
            _Log.ChangeHourMode(changeModeArgs.ActualHourStartItem.SequenceBase, newQaeMode, changeModeArgs.SilentMode)
            changeModeArgs.ActualHourStartItem.HourMode = newQaeMode
        End If

        ' Compared against the possibly downgraded engine mode, not newQaeMode.
        If _QaeState.Mode = newMode Then
            changeModeArgs.TimeTaken?.Stop()
            _QaeState.IsStarting = False
            DebugMethodExit("Already in correct mode so finished")
            Return True
        End If

        ' Written back so the caller and the trim check further down see the final engine mode.
        changeModeArgs.NewMode = newMode

        If wasInStandby Then
            If _OnAirControl IsNot Nothing AndAlso _OnAirControl.IsController Then
                If FullLog IsNot Nothing Then
                    'clear play markers.....
                    DebugAppend("Have On-Air Control so Removing Play Markers")
                    ' A failure here is reported only when not silent and does not stop the start.
                    Dim clearPlayMarkerResult = Await FullLog.RemoveItemsPlayMarkersAsync(changeModeArgs.StartSequence)
                    If Not SilentMode AndAlso Not IsSuccess(clearPlayMarkerResult) Then
                        MessageBox.Show(clearPlayMarkerResult.FailOrExceptionMessage, GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Exclamation)
                    End If
                End If

                If _SplitManagerConnection IsNot Nothing Then
                    'give a little time for reconnect
                    If _SplitManagerConnection.ConnectionStatus = IMyriadConnection.StatusEnum.ConnectionRequested Then
                        ' Only when a connection is pending, this polls every 50 ms for up to 2
                        ' seconds and then continues whether or not it connected.
                        Dim connectionTimeoutTime As Date = DateTime.UtcNow.AddSeconds(2)
                        Do Until DateTime.UtcNow > connectionTimeoutTime OrElse _SplitManagerConnection.IsConnected
                            Await Task.Delay(50)
                        Loop
                    End If

                    If _SplitManagerConnection.IsConnected Then
                        'request urgent length needed, so we can play a split that's about to play
                        SplitLengthsRequest.LengthsNeeded = SplitLengthsRequestStructure.LengthsNeededEnum.UrgentlyNeeded
                    End If
                End If
            End If

            'merge adverts to live sequence......
            If FullLog IsNot Nothing AndAlso FullLog.StationSettings.AdvertLogs.IsImportEnabled Then
                ' An hour can opt out of the merge through this flag bit; both date arguments of
                ' the merge are the hour's start time.
                If (changeModeArgs.ActualHourStartItem.HourFlags And ScheduledLogFlagsEnum.DoesntWantAdvertLogMergeAtItsHourStart) = 0 Then
                    Dim mergeParams As New MergeAdvertLogsParams(changeModeArgs.ActualHourStartItem.HourStartDateTimeUtc, changeModeArgs.ActualHourStartItem.HourStartDateTimeUtc, True, Nothing, MyriadCore6.ScheduleReasonEnum.None)
                    Await FullLog.MergeAdvertLogAsync(mergeParams, If(changeModeArgs.SilentMode, ImportLogReportingEnum.None, ImportLogReportingEnum.Dialog), Nothing)
                End If
            End If

            'start new mode....
            DebugAppend("Starting running")
            ' The mode is set before StartRunningAsync so starting happens in the new mode; on
            ' failure it is reverted to Standby and the history entry is logged with status None
            ' instead of Success.
            SetStateMode(newMode)

            Dim startAfter = changeModeArgs.StartAfterItemInPlayer
            ' An unset start-after value of 0 combined with PromptStartAfterCurrent becomes -1;
            ' any nonzero value is passed through unchanged.
            If startAfter = 0 AndAlso changeModeArgs.PromptStartAfterCurrent Then startAfter = -1
            If Not Await StartRunningAsync(changeModeArgs.StartSequence, startAfter, changeModeArgs.AdoptExistingRunningQaeItems, changeModeArgs.Reason, SilentMode) Then
                DebugAppend("Starting running - Failed")
                SetStateMode(QaeModeEnum.Standby)
                _Log.LogActionWithDatesToHistory(SecurityLogging.ScheduledLogEventIdsEnum.QaeChangeMode, changeModeArgs.StartSequence.SequenceBaseDateTimeUtc(), Nothing, "", "", GetEnumDescription(newMode), False, Directory6.DirectoryEventStatusEnum.None)
                changeModeArgs.TimeTaken?.Stop()
                If _QaeState IsNot Nothing Then _QaeState.IsStarting = False
                DebugMethodExit("Exit due to failure")
                Return False
            Else
                DebugAppend("Starting Automation OK")
            End If
        Else
            SetStateMode(newMode)
            ' Only reached when the engine was already running, so switching away from AutoFade
            ' while holding control undoes trims on items that are already active.
            If changeModeArgs.NewMode <> DbCoreShared.QaeModeEnum.AutoFade And (_OnAirControl IsNot Nothing AndAlso _OnAirControl.IsController) Then
                DebugAppend("Changing mode to non AutoFade Mode and DO have on-air control so clearing any trims....")
                'AutoFade Mode ants fade not trim
                Dim droppedDueToExport As Boolean = False
                ' ToList iterates a copy of the items, and only items with a log item and no
                ' splitter on either side are touched.
                For Each activeItem In _ActiveItems.Items.ToList.Where(Function(p) p.LogItem IsNot Nothing AndAlso p.Splitter Is Nothing AndAlso p.NextSplitter Is Nothing)
                    ' The flag makes the remove-and-restore run once, for the first matching item,
                    ' while every matching item then has its auto-trim reset to None with zero
                    ' time and a value of 1.
                    If Not droppedDueToExport Then
                        DebugAppend("Removing AutoFade and Restoring")
                        Await RemoveAutoFadeAndRestoreDroppedAsync(activeItem.LogItem.ItemSequence, FullLog.StationSettings.AutoTrim.DeleteAutoFilledItemsFromLiveHours, True)
                        droppedDueToExport = True
                    End If
                    Await ChangeQaeItemAutoFadeAsync(activeItem.LogItem.Reference, MyriadDatabaseCore6.LogItem.AutoTrimModeEnum.None, TimeSpan.Zero, 1)
                Next
            Else
                DebugAppend("Didn't remove AutoFade and Restore because in AutoTrim or don't have On-Air Control")
            End If

            'update logs so have the correct times
            DebugAppend("Updating Log Times")
            ' The running path refreshes item timings for the new mode instead of starting
            ' playout.
            RequestUpdateLogItemTiming(New UpdateLogItemTimingParams(True, True, True), True)
        End If 'wasinstandby

        'Store new mode
        DebugAppend("Storing new mode in variables")
        _QaeState.IsStarting = False
        ' Set again after IsStarting is cleared, which also covers the standby path, where the
        ' mode was already set before starting.
        SetStateMode(newMode)
        _Log.LogActionWithDatesToHistory(SecurityLogging.ScheduledLogEventIdsEnum.QaeChangeMode, changeModeArgs.StartSequence.SequenceBaseDateTimeUtc(), Nothing, "", "", GetEnumDescription(_QaeState.Mode), False, Directory6.DirectoryEventStatusEnum.Success)
        'create runner thread
        If _EngineLoopTask Is Nothing Then StartEngineLoop()

        'finished so raise event....
        DebugAppend("Raising ModeChangedEvent")
        ' Raised only after the mode and history are stored, so handlers read the final mode from
        ' the event arguments together with the original reason.
        RaiseEvent ModeChangedEvent(Me, New ModeChangedEventArgs(_QaeState.Mode, changeModeArgs.Reason))
        'Need to run this in the scheduled log dispatcher....
        Await Application.Current.Dispatcher.InvokeAsync(AddressOf CheckOnAirProperty)

        ' Stopped here on success, matching the other exits, so TimeTaken covers the whole change,
        ' including the awaited merge and start.
        changeModeArgs.TimeTaken?.Stop()
        DebugMethodExit("Finished OK")
        Return True

    End Function

End Class
