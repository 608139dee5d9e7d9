Imports System.Threading
Imports GaldeLio.Common6
Imports GaldeLio.Common6.UI
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.UI
Imports GaldeLio.MyriadPlayoutCore6.UI.My.Resources
Imports QnxtAudioEngine



Partial Public Class LogView
    Inherits System.Windows.Controls.UserControl

#Region "Public Methods"

    ''' <summary>
    ''' Reads the database and updates the display either full (Normal) or partially (LogAdvanced)
    ''' </summary>
    ''' <returns></returns>
    Public Async Function ReadAndUpdateLogDisplayAsync(itemSelection As PreserveLogViewSelection, updateDisplay As Boolean, restartNotification As RestartNotificationEnum, silentMode As Boolean) As Task(Of Boolean)
        ___BRDebug.EnterMethod2(DebugMode.LogView, $"stationId:{StationId}, itemSelection:{itemSelection.ToString}")

        ' A caller that cannot enter within one second returns False without reading the log, so a
        ' burst of refresh requests does not queue behind an update that is already running.
        If Not Await _DisplayUpdateSemaphore.WaitAsync(1000) Then
            ' if couldn't get the semaphore in time, then something updating log display so don't try it again - get out to save time
            ___BRDebug.ExitMethod2(DebugMode.LogView, $"Couldn't get semaphore - stationId:{StationId}, itemSelection:{itemSelection.ToString}")
            Return False
        End If

        Try
            If Await DoReadAndUpdateLogDisplayWorkAsync(itemSelection, updateDisplay, restartNotification, silentMode) Then
                Return True
            End If
            Return False
        Catch ex As Exception
            ___BRDebug.ReportError(PlayoutStringResources.WhileUpdatingLogDisplayText, ex, silentMode)
            Return False
        Finally
            ___BRDebug.ExitMethod2(DebugMode.LogView, $"stationId:{StationId}, itemSelection:{itemSelection.ToString}")
            ' The release sits in Finally so the semaphore is returned on success, on a False
            ' result and on an exception. The early return above is outside the Try, so a caller
            ' that never entered does not release.
            _DisplayUpdateSemaphore.Release()
        End Try
    End Function ' ReadAndUpdateLogDisplayAsync

    ''' <summary>
    ''' Does the read and display without taking the semaphore. It returns False when there is no
    ''' log or the item count cannot be recalculated, and True once items are read. Exceptions reach
    ''' the caller.
    ''' </summary>
    Public Async Function DoReadAndUpdateLogDisplayWorkAsync(itemSelection As PreserveLogViewSelection, updateDisplay As Boolean, restartNotification As RestartNotificationEnum, silentMode As Boolean) As Task(Of Boolean)
        ___BRDebug.EnterMethod2(DebugMode.LogView, $"stationId:{StationId}, itemSelection:{itemSelection.ToString}")

        ' The field is copied once so every later check and read in this call uses the same log
        ' object, even if _Log is replaced while awaiting.
        Dim log As ILog = _Log

        If log Is Nothing Then
            ___BRDebug.ExitMethod2(DebugMode.LogView, "No log object")
            Return False
        End If


        ' In normal mode a display count of zero or less cannot size the read window, so it is
        ' recalculated first.
        If Not AdvancedLogDisplayMode AndAlso _NumberItemsToDisplay <= 0 Then
            ' Only Get here from ReadAndUpdateLogDisplayAsync() with itemSelection = PreserveLogViewSelection.MovementKeys
            ' this means time for view changed or window resized OR PreserveLogViewSelection.OperatorSpliceButton
            ' Operator has scrolled within a larger bufffer than can be displayed as log can change so recalculate
            If Not RecalculateLogItemDisplayCount() Then
                ___BRDebug.ExitMethod2(DebugMode.LogView, "Failed to recalculate log item display count")
                Return False
            End If
        End If

        ' if had started an update of display, then stop it to ensure don't read db during refresh, else read log will slow under qeryDb locks
        If _RefreshDisplayTask IsNot Nothing AndAlso Not _RefreshDisplayTask.IsCompleted Then
            If _RefreshDisplayCancelSource IsNot Nothing Then
                ' The source is cleared after cancelling so a later call does not cancel it again,
                ' and the task is dropped so it is not seen as still running.
                _RefreshDisplayCancelSource.Cancel()
                _RefreshDisplayCancelSource = Nothing
            End If
            _RefreshDisplayTask = Nothing
        End If

        Dim WaitCursor As WaitCursor = Nothing

        If RemoteMode Then
            ' in remote mode, can take a while to display so display until complete
            WaitCursor = New WaitCursor()
        End If

        If _Qae IsNot Nothing AndAlso _Qae.GetUpdatingLogItemTimingStatus <> QnxtAudioEngine.UpdatingLogItemTimingStatusEnum.Inactive Then
            Dim response As String
            ' if Qae is updating the log timing, then wait a little for that to complete so times are correct
            response = "Waiting for QAETiming Update to complete"
            ___BRDebug.Append(response, DebugMode.LogView, DebugIndent.None)
            Try
                ' This blocks the calling thread for up to 1.5 seconds. On a timeout or an
                ' exception the read still goes ahead, possibly with timings that are not yet
                ' updated.
                Dim Success As Boolean = _Qae.UpdateLogTimingInactiveResetEvent.Wait(1500)
                response = $"Finished waiting for QAETiming Update to complete, result: {Success}"
                ___BRDebug.Append(response, DebugMode.LogView, DebugIndent.None)
            Catch ex As Exception
                response = "Finished Waiting for QAETiming Update to complete with " & ex.Message
                ___BRDebug.Append(response, DebugMode.LogView, DebugIndent.None)
            End Try

        End If

        Dim readItems As List(Of LogItem)

        Try
            If log Is Nothing Then
                ___BRDebug.ExitMethod2(DebugMode.LogView, "")
                Return False
            End If


            If AdvancedLogDisplayMode Then
                ' in full log view show all history

                If _FirstHourUtc.Equals(DateTime.MinValue) Then
                    ' For example, with 3 hours at 14:25 UTC the view starts at 11:00 UTC.
                    FirstHourUtc = RoundDownToHour(DateTime.UtcNow).AddHours(-1 * AdvancedViewNumberOfHours)
                    _BaseLogItemSequence = MyriadLog.GetSequenceWithHourStartIndex(FirstHourUtc)
                ElseIf itemSelection = PreserveLogViewSelection.ResetToFirst Then
                    ' this correct for reload of view after database change on over advanced view
                    _BaseLogItemSequence = MyriadLog.GetSequenceWithHourStartIndex(FirstHourUtc)
                End If

                Dim NewLastHourUtc As DateTime = FirstHourUtc.AddHours(AdvancedViewNumberOfHours - 1).ToLocalTime
                ' The view stays within the local day of its first hour. For example, a first hour of
                ' 20:00 local with 6 hours would end at 01:00, so it is clipped to 23:00.
                If NewLastHourUtc.Date > FirstHourUtc.ToLocalTime.Date Then
                    NewLastHourUtc = FirstHourUtc.ToLocalTime.Date.AddHours(23)
                End If

                LastHourUtc = NewLastHourUtc.ToUniversalTime

                If AdvancedViewNumberOfHours > 6 Then
                    Try
                        ' Queued without waiting, so long reads do not hold up this method. Failures
                        ' to queue are ignored.
                        Me.Dispatcher.InvokeAsync(Function() GaldeLio.Common6.UI.KeepAlive.SendKeepAliveClientMessagesAsync)
                    Catch ex As Exception
                    End Try
                End If
            Else
                Dim newFirstHourUtc As DateTime = _FirstHourUtc
                Dim newLastHourUtc As DateTime = _LastHourUtc

                ' Only on the very first display is the base sequence taken from the current time.
                If _FirstHourUtc.Equals(DateTime.MinValue) AndAlso _BaseLogItemSequence.SequenceBase = 0 Then
                    ' haven't displayed a log in the past, set up the base display time first time start up
                    _BaseLogItemSequence = New LogItemSequence(LogItemSequence.GetSequenceBaseFromUtcDateTime(DateTime.UtcNow), MyriadLog.HourStartIndex)
                End If


                Dim NumberOfItems As Integer = _NumberItemsToDisplay
                Dim PastNumberOfItems As Integer = NumberOfItems
                ' temp code to limit log size for large periods
                Dim TempMaxPreviousNumberOfLogItems As Integer = Me._NumberItemsToDisplay * 3
                Dim ReadStartingPointUtc As DateTime = LogItemSequence.GetUtcDateTimeFromSequenceBase(_BaseLogItemSequence.SequenceBase)
                Dim index As Integer = Await log.ReadNearestItemSequenceBaseByOffsetAsync(_BaseLogItemSequence, -1 * _NumberItemsToDisplay, -1 * PastNumberOfItems)

                If index = 0 Then
                    newFirstHourUtc = ReadStartingPointUtc.AddHours(-1 * PastNumberOfItems)
                Else
                    newFirstHourUtc = LogItemSequence.GetUtcDateTimeFromSequenceBase(index)
                End If

                Dim TempLastBaseLogItemSequence As LogItemSequence = _BaseLogItemSequence
                ' Index 0 names no item, so the forward read starts from the last entry of that base.
                If TempLastBaseLogItemSequence.SequenceIndex = 0 Then
                    ' if no index then look at the last entry in this sequenceBase
                    TempLastBaseLogItemSequence = MyriadLog.GetSequencesLastIndex(TempLastBaseLogItemSequence.SequenceBase)
                End If

                ' Reads forward 2N+1 items, limited to 3N. For example, N = 10 gives 21 forward and a
                ' limit of 30.
                index = Await log.ReadNearestItemSequenceBaseByOffsetAsync(TempLastBaseLogItemSequence, (_NumberItemsToDisplay * 2) + 1, TempMaxPreviousNumberOfLogItems)

                If index = 0 Then
                    newLastHourUtc = ReadStartingPointUtc.AddHours(TempMaxPreviousNumberOfLogItems)
                Else
                    newLastHourUtc = LogItemSequence.GetUtcDateTimeFromSequenceBase(index)
                End If
                If WaitCursor IsNot Nothing Then
                    WaitCursor.Dispose()
                    WaitCursor = Nothing
                End If

                ' assign read hour
                FirstHourUtc = newFirstHourUtc
                LastHourUtc = newLastHourUtc

            End If
        Finally
            ' Released on every way out, also in the advanced view and when a read throws.
            WaitCursor?.Dispose()
        End Try

        Dim firstSequence = LogItemSequence.GetSequenceBaseFromUtcDateTime(_FirstHourUtc)
        Dim LastSequence = LogItemSequence.GetSequenceBaseFromUtcDateTime(_LastHourUtc)

        ' Normal mode reads only active items, while the advanced view reads all history.
        readItems = Await log.ReadDisplayItemsForHoursAsync(firstSequence, LastSequence, True, If(AdvancedLogDisplayMode, ReadDisplayItemsInfoEnum.All, ReadDisplayItemsInfoEnum.ActiveOnly), New CancellationToken, silentMode)

        CurrentSequenceLogDisplayItems = New LogItems(readItems)
        ' note the hour segment is by its first fir item as segment can over midnight
        If updateDisplay Then
            Await SetLogViewItemsAsync(itemSelection) ' updates the screen
        End If

        ' Notifications resume only after the read and display. Any other value leaves them
        ' stopped.
        Select Case restartNotification
            Case RestartNotificationEnum.Instant
                RestartDatabaseNotification(False)
            Case RestartNotificationEnum.Delayed
                RestartDatabaseNotification(True)
        End Select

        Try
            ' Raised through the dispatcher because the awaits above may leave this on another
            ' thread.
            Me.Dispatcher.InvokeAsync(Sub() NotifyPropertyChanged(NameOf(HasItems)))
        Catch ex As Exception

        End Try

        ___BRDebug.ExitMethod2(DebugMode.LogView, $"Success - stationId:{StationId}, itemSelection:{itemSelection.ToString}")
        Return True
    End Function ' DoReadAndUpdateLogDisplayWorkAsync

#End Region

    Private Async Function SetLogViewItemsAsync(itemSelection As PreserveLogViewSelection) As Task
        Try
            ' Runs directly on the UI thread, otherwise marshals to it. Errors are swallowed, so
            ' the caller cannot see a failed screen update.
            If Me.Dispatcher.CheckAccess() Then
                SetLogViewItemsInvoked(itemSelection)
            Else
                Await Me.Dispatcher.InvokeAsync(Sub() SetLogViewItemsInvoked(itemSelection))
            End If
        Catch ex As Exception
        End Try
    End Function ' SetLogViewItemsAsync

End Class
