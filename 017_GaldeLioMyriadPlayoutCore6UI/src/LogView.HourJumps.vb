' Adds hour-based navigation to the log view: step to the previous hour start, step to the next
' hour start, or jump to an hour the user picks in a date/time dialog. Each method builds a target
' LogItemSequence from an hour's sequence base and MyriadLog.HourStartIndex. It then tries three
' things in turn: highlight the target if it is already among _VisibleLogViewItems, rebase the
' view onto the cached current sequence items, and otherwise reload the log around the target. The
' methods share _BaseLogItemSequence, _VisibleLogViewItems and AdvancedLogDisplayMode with the
' rest of LogView.
Imports System.ComponentModel
Imports GaldeLio.Common6
Imports GaldeLio.Common6.Metrics
Imports GaldeLio.Common6.SharedBase
Imports GaldeLio.Common6.UI
Imports GaldeLio.Localisation.MyPlayoutMessages
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.UI
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadMediaEngineCore6.UI
Imports GaldeLio.MyriadPlayoutCore6.UI.My
Imports GaldeLio.Multimedia6.UI
Imports GongSolutions.Wpf.DragDrop
Imports Telerik.Windows
Imports Telerik.Windows.Controls

Partial Public Class LogView
    Inherits System.Windows.Controls.UserControl
    Implements INotifyPropertyChanged, IDragSource, IDropTarget, IRowReorderBehaviorDropHandler, IViewTileSmartInfoSource, IViewTileDatabase, IViewTileDatabaseBasic, IViewTileStation, IViewRibbon, IViewTileEngine, IViewTilePlayout, IViewTileQae, IViewTileHardware, IViewTileDirectory, IViewTileReplication, IViewTileScheduledLog, IViewTileNotification, IViewTilePreferences, IJogable

#Region "Jog"

    ''' <summary>
    ''' this jumps to start of previous hour to the item which was highlit
    ''' </summary>
    Public Async Function JumpToPreviousHourStartAsync() As Task
        ' The caller type comes from the stack trace and is recorded with the display mode, so the
        ' metric shows how the jump was triggered.
        Dim callerType = DbCoreUIShared.GetDelegateCommandCallerType(New StackTrace())
        Dim dictMetricsProperties As New Dictionary(Of String, String) From {
            {"callerType", callerType.ToString()},
            {"advancedLogDisplayMode", AdvancedLogDisplayMode.ToString()}
        }
        MetricsWatcher.TrackEvent("JumpToPreviousHourStartAsync", dictMetricsProperties, Nothing)
        UpdateUserLastActive()
        ' The metric and user activity are recorded even when there are no visible items to
        ' navigate.
        If _VisibleLogViewItems Is Nothing Then Return
        Dim intSourceItemIndex As Integer
        Dim seqJumpTo As LogItemSequence
        If _VisibleLogViewItems?.HighlitItem?.LogItem IsNot Nothing Then
            'try to find hour start item before this hour start item in the log
            Dim seq = _VisibleLogViewItems.HighlitItem.LogItem.ItemSequence
            ' A positive index means the highlit item is past its hour's start, so the target is
            ' the start of that same hour. Otherwise the highlit item is treated as the hour
            ' start, so the target steps back an hour. For example, an item in the 10:00 hour with
            ' index 3 targets the 10:00 hour start, while index 0 targets 09:00.
            If seq.SequenceIndex > 0 Then
                seqJumpTo = MyriadLog.GetSequenceWithHourStartIndex(_VisibleLogViewItems.HighlitItem.LogItem.SequenceBaseDateTimeUtc)
            Else
                'this is the hour start item for this hour
                Dim dttmSourceSeqBase As Date
                dttmSourceSeqBase = _VisibleLogViewItems.HighlitItem.LogItem.SequenceBaseDateTimeUtc
                ' The hour is subtracted on the UTC base time and converted back to a sequence
                ' base, so the step is always exactly one hour of UTC time.
                seqJumpTo = New LogItemSequence(LogItemSequence.GetSequenceBaseFromUtcDateTime(dttmSourceSeqBase.AddHours(-1)), MyriadLog.HourStartIndex)
            End If

        Else
            ' A negative sequence base means the view has no usable base, so there is nothing to
            ' step from.
            If _BaseLogItemSequence.SequenceBase < 0 Then Return ' abort
            'no highlit item - just jump to same hour start item in previous hour
            Dim dttmSourceSeqBase As Date
            dttmSourceSeqBase = _BaseLogItemSequence.SequenceBaseDateTimeUtc
            seqJumpTo = New LogItemSequence(LogItemSequence.GetSequenceBaseFromUtcDateTime(dttmSourceSeqBase.AddHours(-1)), MyriadLog.HourStartIndex)
        End If
        'check if already in view, set highlight
        Dim intVisibleIndex = _VisibleLogViewItems.IndexOfItemSequence(seqJumpTo)
        If intVisibleIndex >= 0 Then
            _VisibleLogViewItems.HighlitIndex = intVisibleIndex
            ' In advanced mode the grid's selected item is kept in step with the highlight and
            ' scrolled into view, so the jump is visible in the grid.
            If AdvancedLogDisplayMode AndAlso _VisibleLogViewItems.HighlitItem IsNot Nothing Then
                AdvancedSelectedItem = _VisibleLogViewItems.HighlitItem
                LogItemsGridView.ScrollIntoView(AdvancedSelectedItem)
            End If
            Return ''exit
        End If
        'currently visible items do not include sequence. Check in whole current sequence
        Dim lsSequenceItems = GetCurrentSequenceItemsAsLogItemsViaLock()
        If lsSequenceItems IsNot Nothing Then intSourceItemIndex = lsSequenceItems.IndexOfItemSequence(seqJumpTo)
        If intSourceItemIndex > -1 Then
            'change log view to include required sequence
            _BaseLogItemSequence = seqJumpTo
            ' DontSelect keeps the rebuild from choosing a row; the target is highlighted
            ' explicitly on the next line.
            Await SetLogViewItemsAsync(PreserveLogViewSelection.DontSelect)
            _VisibleLogViewItems.HighlitSequence = seqJumpTo
            Return
        End If
        ' The target is neither visible nor cached, so the log must be read again. Advanced mode
        ' delegates to JumpToAsync, while normal mode moves the base and rereads with the
        ' selection reset to the first row.
        If AdvancedLogDisplayMode Then
            Await JumpToAsync(seqJumpTo, 0)
        Else
            _BaseLogItemSequence = seqJumpTo
            Await ReadAndUpdateLogDisplayAsync(PreserveLogViewSelection.ResetToFirst, True, RestartNotificationEnum.Delayed, False)
        End If

    End Function

    ''' <summary>
    ''' this jumps to start of next hour to the item which was highlit
    ''' </summary>
    Private Async Sub JumpToNextHourStartByUserAsync()
        ' Async Sub lets this serve as a command handler that returns no Task; the work is done by
        ' the public Task-returning method.
        Await JumpToNextHourStartAsync()
    End Sub

    Public Async Function JumpToNextHourStartAsync() As Task
        Dim callerType = DbCoreUIShared.GetDelegateCommandCallerType(New StackTrace())
        Dim dictMetricsProperties As New Dictionary(Of String, String) From {
            {"callerType", callerType.ToString()},
            {"advancedLogDisplayMode", AdvancedLogDisplayMode.ToString()}
        }
        MetricsWatcher.TrackEvent("JumpToNextHourStartAsync", dictMetricsProperties, Nothing)
        UpdateUserLastActive()
        If _VisibleLogViewItems Is Nothing Then Return
        Dim intSourceItemIndex As Integer
        Dim seqJumpTo As LogItemSequence
        ' Unlike the previous-hour jump, this always moves exactly one hour past the highlit
        ' item's own hour, whatever its index within the hour.
        If _VisibleLogViewItems?.HighlitItem?.LogItem IsNot Nothing Then
            'jump to same hour in next hour
            Dim dttmSourceSeqBase As Date
            dttmSourceSeqBase = _VisibleLogViewItems.HighlitItem.LogItem.SequenceBaseDateTimeUtc
            seqJumpTo = New LogItemSequence(LogItemSequence.GetSequenceBaseFromUtcDateTime(dttmSourceSeqBase.AddHours(1)), MyriadLog.HourStartIndex)
        Else
            If _BaseLogItemSequence.SequenceBase < 0 Then Return ' abort
            'use _BaseLogItemSequence as start
            Dim dttmSourceSeqBase As Date
            dttmSourceSeqBase = _BaseLogItemSequence.SequenceBaseDateTimeUtc
            seqJumpTo = New LogItemSequence(LogItemSequence.GetSequenceBaseFromUtcDateTime(dttmSourceSeqBase.AddHours(1)), MyriadLog.HourStartIndex)
        End If
        'check if already in view, set highlight
        Dim intVisibleIndex = _VisibleLogViewItems.IndexOfItemSequence(seqJumpTo)
        If intVisibleIndex >= 0 Then
            _VisibleLogViewItems.HighlitIndex = intVisibleIndex
            If AdvancedLogDisplayMode AndAlso _VisibleLogViewItems.HighlitItem IsNot Nothing Then
                AdvancedSelectedItem = _VisibleLogViewItems.HighlitItem
                LogItemsGridView.ScrollIntoView(AdvancedSelectedItem)
            End If
            Return ''exit
        End If
        'currently visible items do not include sequence. Check in whole current sequence
        Dim lsSequenceItems = GetCurrentSequenceItemsAsLogItemsViaLock()
        Dim intCountItems As Integer
        If lsSequenceItems IsNot Nothing Then
            intSourceItemIndex = lsSequenceItems.IndexOfItemSequence(seqJumpTo)
            intCountItems = lsSequenceItems.Count
        End If
        ' The cache is used only if a full page of _NumberItemsToDisplay items fits after the
        ' target. For example, index 40 with 20 displayed and 55 cached gives 60, which is not
        ' below 55, so the log is reread instead.
        If intSourceItemIndex >= 0 And intSourceItemIndex + _NumberItemsToDisplay < intCountItems Then
            'change log view to include required sequence
            _BaseLogItemSequence = seqJumpTo
            Await SetLogViewItemsAsync(PreserveLogViewSelection.DontSelect)
            _VisibleLogViewItems.HighlitSequence = seqJumpTo
            Return
        End If
        If AdvancedLogDisplayMode Then
            ' The second argument here is -1, where the previous-hour jump passes 0.
            Await JumpToAsync(seqJumpTo, -1)
        Else
            _BaseLogItemSequence = seqJumpTo
            Await ReadAndUpdateLogDisplayAsync(PreserveLogViewSelection.ResetToFirst, True, RestartNotificationEnum.Delayed, False)
        End If

    End Function

#End Region

#Region "Jump to Date Time"

    ''' <summary>
    ''' Async Sub because this is started from the UI and awaits the reload without returning a
    ''' Task.
    ''' </summary>
    Private Async Sub JumpToDateTimeAsync()
        ___BRDebug.EnterMethod2(DebugMode.LogView, "")
        Const strTitle = "Select date/time"

        Dim dttmHourToGoTo As Date
        If _VisibleLogViewItems?.HighlitItem?.LogItem Is Nothing Then
            ' With no highlighted item, the dialog starts at the current local hour; at 14:37 it
            ' proposes 14:00 today.
            dttmHourToGoTo = Date.Today.AddHours(Now.Hour)
        Else
            ' Sequence bases are UTC, so the value is converted to local time for the dialog and
            ' converted back after it.
            dttmHourToGoTo = _VisibleLogViewItems.HighlitItem.LogItem.SequenceBaseDateTimeUtc.ToLocalTime()
        End If
        ' A False result is treated as the user cancelling; the dialog is limited to whole hours
        ' without seconds.
        If SelectDateTimeWindow.Show(Me, dttmHourToGoTo,
                 My.Resources.PlayoutStringResources.WhichHourDoYouWantToGoToText,
                 strTitle,
                 New SelectDateTimeWindow.SelectDateTimeWindowParams With {
                 .TimeCanOnlySelectHours = True, .ShowSeconds = False}) = False Then
            ___BRDebug.ExitMethod2(DebugMode.LogView, "user cancelled datetime dialog")
            Return
        End If

        ' The selected local hour becomes UTC before it is turned into a sequence base, matching
        ' how the hour jumps compute their targets.
        Dim dttmJumpTo = dttmHourToGoTo.ToUniversalTime
        Dim seqJumpTo As New LogItemSequence(LogItemSequence.GetSequenceBaseFromUtcDateTime(dttmJumpTo), MyriadLog.HourStartIndex)
        'check visible sequence
        If _VisibleLogViewItems IsNot Nothing Then
            Dim indexSeq = _VisibleLogViewItems.IndexOfItemSequence(seqJumpTo)
            ' A target already on screen only moves the highlight, and nothing is reread.
            If indexSeq >= 0 Then
                'found it within View Items:
                _VisibleLogViewItems.HighlitIndex = indexSeq
                ___BRDebug.ExitMethod2(DebugMode.LogView, "Found in existing view")
                Return
            End If
        End If

        'currently visible items do not include sequence. Check in whole current sequence
        Dim intSourceItemIndex As Integer
        Dim intCountItems As Integer
        Dim lsSequenceItems = GetCurrentSequenceItemsAsLogItemsViaLock()
        If lsSequenceItems IsNot Nothing Then
            intSourceItemIndex = lsSequenceItems.IndexOfItemSequence(seqJumpTo)
            intCountItems = lsSequenceItems.Count
        End If
        ' This is the same full-page check as in the next-hour jump, so the cache is only used
        ' when the rebased view can be filled.
        If intSourceItemIndex >= 0 And intSourceItemIndex + _NumberItemsToDisplay < intCountItems Then
            'change log view to include required sequence
            _BaseLogItemSequence = seqJumpTo
            Await SetLogViewItemsAsync(PreserveLogViewSelection.DontSelect)
            _VisibleLogViewItems.HighlitSequence = seqJumpTo
            ___BRDebug.ExitMethod2(DebugMode.LogView, "Found in cache")
            Return
        End If


        ' The base is set before either reread, so both display modes reload around the chosen
        ' hour.
        _BaseLogItemSequence = seqJumpTo
        If AdvancedLogDisplayMode Then
            ' Advanced mode shows a window of hours. It starts at the chosen hour and ends
            ' AdvancedViewNumberOfHours - 1 hours later, so with 3 hours from 10:00 the last hour
            ' is 12:00.
            FirstHourUtc = seqJumpTo.SequenceBaseDateTimeUtc
            LastHourUtc = FirstHourUtc.AddHours(AdvancedViewNumberOfHours - 1)
            Await ReadAndUpdateLogDisplayAsync(PreserveLogViewSelection.ResetToFirst, True, RestartNotificationEnum.Delayed, False)
        Else
            Await ReadAndUpdateLogDisplayAsync(PreserveLogViewSelection.ResetToFirst, True, RestartNotificationEnum.Delayed, False)
        End If

        ___BRDebug.ExitMethod2(DebugMode.LogView, "Success")

    End Sub

#End Region


End Class
