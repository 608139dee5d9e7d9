' Keeps the log view's displayed items current in response to database event notifications and
' audio engine auto-trim completions. The notification handler branches on message type. Saved log
' items refresh the display when they fall in the visible hours, display requests jump to a
' sequence, and segue saves from the log view control locate and highlight the affected item. The
' auto-trim handler reads the trimmed hour back from the database. It splices those items into the
' current sequence list while holding the display update semaphore, then reapplies the view and
' restarts database notification.
Imports System.Windows.Threading
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.Common6
Imports GaldeLio.Common6.UI
Imports GaldeLio.MyriadDatabaseCore6.UI
Imports GaldeLio.Multimedia6.UI
Imports GaldeLio.MyriadPlayoutCore6.UI.My.Resources
Imports Telerik.Windows.Controls

Partial Public Class LogView
    Inherits System.Windows.Controls.UserControl


#Region "Fields"


#End Region


#Region "Properties"


#End Region


#Region "Event Handlers"


    ''' <summary>
    ''' Message types are tested before the source, so saved-item and display-request messages are
    ''' handled whatever their source. Any other message only acts when it comes from the log view
    ''' control.
    ''' </summary>
    Private Async Sub _EventSubscriber_OnNextEvent(sender As GaldeLio.MyriadDatabaseCore6.EventSubscriber, e As GaldeLio.MyriadDatabaseCore6.EventSubscriber.OnNextEventEventArgs)

        If TypeOf e.Notification.Message Is LogItemSavedNotificationMessage Then
            Dim Notification As LogItemSavedNotificationMessage = e.Notification.Message

            ' Turns the saved item's sequence base into a UTC hour so it can be compared with the
            ' visible hour range.
            Dim CaptureUtc As DateTime = LogItemSequence.GetUtcDateTimeFromSequenceBase(Notification.Sequence.SequenceBase)

            ' The display is refreshed only when that hour lies between the first and last visible
            ' hours, both ends included. Saves outside the view cause no reread.
            If CaptureUtc >= FirstHourUtc And CaptureUtc <= LastHourUtc Then
                Await RefreshDisplayAsync()
            End If

        ElseIf TypeOf e.Notification.Message Is LogItemRequestDisplayItemNotificationMessage Then
            Dim Notification As LogItemRequestDisplayItemNotificationMessage = e.Notification.Message

            If Notification.StationId = StationId Then
                ' A sequence base of zero or less is treated as no position, so no jump is made.
                If Notification.Sequence.SequenceBase > 0 Then
                    Await JumpToAsync(Notification.Sequence, 1)
                End If
            End If
        Else
            ' Messages from the main playout source, and from any source other than the log view
            ' control, are ignored here.
            Select Case e.Notification.Source
                Case EventNotificationStructure.SourceEnum.PlayoutMain
                'Do Nothing
                Case EventNotificationStructure.SourceEnum.LogViewControl
                    If e.Notification.Message IsNot Nothing Then
                        If TypeOf e.Notification.Message Is SegueUserActiveNotificationMessage Then
                            ' Activity is only recorded for the station this view shows.
                            If CType(e.Notification.Message, SegueUserActiveNotificationMessage).StationId = StationId Then
                                UpdateUserLastActive()
                            End If
                        ElseIf TypeOf e.Notification.Message Is SegueSavedNotificationMessage Then
                            Dim Notification As SegueSavedNotificationMessage = e.Notification.Message

                            If Notification.StationId = StationId Then

                                ' get the sequence sent over
                                Dim sequenceIndex As Integer = -1

                                ' With three or more sequences, element 1 is the item to
                                ' highlight, and elements 0 and 2 are used as neighbours when it
                                ' is not in view.
                                If Notification.ItemSequences.Count >= 3 Then
                                    If _VisibleLogViewItems.ContainsReference(Notification.ItemSequences(1).Reference) Then
                                        ' we have the reference in view so use that

                                        _VisibleLogViewItems.HighlitReference = Notification.ItemSequences(1).Reference

                                        ' In advanced mode the base sequence is moved to the
                                        ' highlighted item before the reread.
                                        If AdvancedLogDisplayMode = True Then
                                            _BaseLogItemSequence = Notification.ItemSequences(1)
                                        End If

                                        ' Rereads the log while keeping the selected sequence and
                                        ' delaying the notification restart. Playback following is
                                        ' then turned off and the handler exits, skipping the
                                        ' index-based path below.
                                        Await Me.ReadAndUpdateLogDisplayAsync(LogView.PreserveLogViewSelection.PreserveSequence, True, LogView.RestartNotificationEnum.Delayed, False)
                                        IsFollowingPlayback = False
                                        Me.UpdateUserLastActive()
                                        Exit Sub

                                    Else
                                        ' OK we don't have that one in view so we'll look for the first instead
                                        sequenceIndex = _VisibleLogViewItems.IndexOfReference(Notification.ItemSequences(0).Reference)
                                        ' The item after element 0 is chosen. For example, if
                                        ' element 0 is at index 4 of 10 visible items, index 5 is
                                        ' used. If element 0 is at index 9, the last item, element
                                        ' 2's index is used instead, which may be -1.
                                        If sequenceIndex >= 0 Then
                                            ' yes we DO have a hit

                                            If sequenceIndex < Me._VisibleLogViewItems.Count - 1 Then
                                                sequenceIndex += 1
                                            Else
                                                ' it's the end of the view so look for the last one instead
                                                sequenceIndex = _VisibleLogViewItems.IndexOfReference(Notification.ItemSequences(2).Reference)
                                            End If
                                        End If
                                    End If
                                ElseIf Notification.ItemSequences.Count = 1 Then
                                    ' A single sequence is jumped to directly with 1 as the second
                                    ' argument, and no highlight index is set.
                                    Await JumpToAsync(Notification.ItemSequences.LastOrDefault, 1)
                                    Exit Sub
                                Else
                                    ' Any other count, such as two, looks up the last sequence by
                                    ' item sequence rather than by reference.
                                    sequenceIndex = _VisibleLogViewItems.IndexOfItemSequence(Notification.ItemSequences.LastOrDefault)
                                End If

                                ' When nothing has matched yet, the first sequence's reference is
                                ' tried as a last resort.
                                If sequenceIndex < 0 Then
                                    sequenceIndex = _VisibleLogViewItems.IndexOfReference(Notification.ItemSequences(0).Reference)
                                End If

                                If sequenceIndex >= 0 Then

                                    ' With a single sequence there is no element 1, so the base
                                    ' sequence is only changed when there are more.
                                    If Notification.ItemSequences.Count > 1 Then
                                        If Me.AdvancedLogDisplayMode = True Then
                                            _BaseLogItemSequence = Notification.ItemSequences(1)
                                        End If
                                    End If

                                    Await Me.ReadAndUpdateLogDisplayAsync(LogView.PreserveLogViewSelection.PreserveSequence, True, LogView.RestartNotificationEnum.Delayed, False)

                                    ' The highlight index is set after the reread, so it applies
                                    ' to the refreshed items. The index itself was found before
                                    ' the reread.
                                    _VisibleLogViewItems.HighlitIndex = sequenceIndex

                                Else
                                    ' we didn't find any part of the scheduled segue so instead we'll
                                    ' find the item before the segue end and get the logview to scroll up to there
                                    Dim prePreBreakSequence = _Log.ReadItemSequenceByOffset(Notification.ItemSequences.LastOrDefault, -1, False)

                                    ' A sequence base above zero means that earlier item exists.
                                    ' Otherwise the view jumps to the last sequence itself, with 0
                                    ' as the second argument.
                                    If prePreBreakSequence.SequenceBase > 0 Then
                                        Await JumpToAsync(prePreBreakSequence, 1)
                                    Else
                                        Await JumpToAsync(Notification.ItemSequences.LastOrDefault, 0)
                                    End If

                                End If

                                ' Reached by every path that did not exit early, so playback
                                ' following stops after any segue save for this station.
                                IsFollowingPlayback = False
                                Me.UpdateUserLastActive()
                            End If
                        End If
                    End If
                Case Else

            End Select
        End If

    End Sub

    ''' <summary>
    ''' Runs when the audio engine finishes auto-trimming an hour. It replaces that hour's displayed
    ''' items, or falls back to a full reread.
    ''' </summary>
    Private Async Sub _Qae_AutoTrimFinished(sender As QnxtAudioEngine, e As QnxtAudioEngine.AutoTrimProcessEventArgs) Handles _Qae.AutoTrimFinished
        DebugReportEnterLogged()

        If sender Is Nothing Then
            DebugReportExitLogged(PlayoutStringResources.NoQaeText)
            Exit Sub
        End If

        If sender.StationId <> Me.StationId Then
            DebugReportExitLogged("wrong stationId")
            Exit Sub
        End If

        ' The in-progress flag is cleared once the station matches, even if the event args or log
        ' are missing below.
        QaeAutoTrimInProgress = False

        If e Is Nothing Or _Log Is Nothing Then
            DebugReportExitLogged("No eventargs or Log")
            Exit Sub
        End If

        ' The accepted window runs from the first hour up to one hour past the last hour, end
        ' exclusive. For example, with a first hour of 10:00 and a last hour of 12:00, trims for
        ' 10:00 through 12:00 pass, and a 13:00 trim is rejected.
        If e.AutoTrimmedHourUtc < _FirstHourUtc Or e.AutoTrimmedHourUtc >= _LastHourUtc.AddHours(1) Then
            DebugReportExitLogged("Not in View")
            Exit Sub
        End If

        Dim HourBase As Integer = LogItemSequence.GetSequenceBaseFromUtcDateTime(e.AutoTrimmedHourUtc)
        Dim HourIndex As Integer = 0

        ' start by getting the index of the logitemsequence that corresponds to this trimmed hour

        SyncLock _CurrentSequenceLogDisplayItemsLock
            If _CurrentSequenceLogDisplayItems IsNot Nothing Then
                ' Finds where this hour starts in the current items, read under the lock so the
                ' list is not swapped mid-search.
                HourIndex = _CurrentSequenceLogDisplayItems.IndexOfItemSequence(HourBase, MyriadLog.HourStartIndex())
            End If
        End SyncLock

        ' An index of zero or less, meaning not found or at the very start, leads to a full reread
        ' with an instant notification restart instead of splicing.
        If HourIndex <= 0 Then
            Await ReadAndUpdateLogDisplayAsync(LogView.PreserveLogViewSelection.PreserveSequence, True, LogView.RestartNotificationEnum.Instant, False)
            DebugReportExitLogged("Full ReadAndUpdateLogDisplay called")
            Exit Sub
        End If

        Dim DebugString As String = "Getting DisplayUpdateSemaphore"
        AppendDebugString(DebugString)

        ' Waits at most 1000 ms so a busy display update makes this handler give up rather than
        ' block.
        Dim GotSemaphore As Boolean = Await _DisplayUpdateSemaphore.WaitAsync(1000)

        If GotSemaphore = False Then
            DebugReportExitLogged("Didn't get DisplayUpdateSemaphore")
            Exit Sub
        End If

        Try
            ' Need to read the items from the db for this hour
            Dim List As List(Of LogItem) = Await Me._Log.ReadDisplayItemsForHoursAsync(HourBase, HourBase, True, Nothing, Nothing, True)
            ' Exit Sub here still runs the Finally block, so the semaphore is released.
            If List Is Nothing OrElse List.Count = 0 Then
                DebugReportExitLogged("No log items read from DB")
                Exit Sub
            End If

            Dim AutoTrimItems = List.Where(Function(i) (i.ItemStatus And LogItemStatusEnum.Trimmed) <> 0).ToList

            Dim ReplaceAudioItems = List.Where(Function(i) i.AutoTrimMode <> LogItem.AutoTrimModeEnum.NotTrimmed).ToList

            Dim LogItems As LogItems = GetCurrentSequenceItemsAsLogItemsViaLock()

            ' get the index in these items for the hour we need to sort out
            While HourIndex < LogItems.Count
                ' Removing an item shifts the next one into the same index, so the index only
                ' advances past earlier hours. For example, with bases [H, H, H, H+1] starting at
                ' the first H, three removals happen, then H+1 stops the loop with the index at
                ' the insertion point.
                If LogItems(HourIndex).SequenceBase = HourBase Then

                    ' remove the existing items for this hour as they are replaced by the ones just read
                    LogItems.RemoveAt(HourIndex)

                Else
                    If LogItems(HourIndex).SequenceBase > HourBase Then
                        Exit While
                    End If

                    HourIndex += 1
                End If
            End While

            ' When the loop ran off the end, this hour belongs after everything else, so the items
            ' are appended.
            If HourIndex >= LogItems.Count Then
                LogItems.AddRange(List)
            Else
                LogItems.InsertItems(HourIndex, List)
            End If

            ' The rebuilt list replaces the current items before the view is rebuilt from it and
            ' database notification is restarted.
            Me.CurrentSequenceLogDisplayItems = LogItems

            Await Me.SetLogViewItemsAsync(LogView.PreserveLogViewSelection.PreserveSequence)
            RestartDatabaseNotification(True)

        Catch ex As Exception
            ReportError("while updating the LogDisplay due to AutoTrimFinished", ex)
        Finally
            ' Released on success, on error and on the early exit above.
            _DisplayUpdateSemaphore.Release()
        End Try

        ' Only reached after the Try block completes or an error is reported, not after the early
        ' exits.
        DebugReportExitLogged()
    End Sub

#End Region


#Region "Methods"


#End Region


End Class
