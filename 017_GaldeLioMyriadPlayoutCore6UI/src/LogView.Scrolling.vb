Option Strict On
Option Explicit On
Option Infer Off

Imports System.Windows.Threading
Imports GaldeLio.Common6.Preferences
Imports GaldeLio.Directory6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadCore6.MyriadTypes
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.UI
Imports GaldeLio.MyriadMediaEngineCore6.UI
Imports GaldeLio.Multimedia6
Imports GaldeLio.Multimedia6.Utilities
Imports Telerik.Windows.Controls
Imports GongSolutions.Wpf.DragDrop

Partial Public Class LogView


#Region "Jump to options"

#Region "Jump to date"


    '* ************************************************************************************************
    '* Procedure: LogDateTimePicker_SelectionChanged
    '* Type: Sub
    '* ************************************************************************************************
    Private Async Sub LogDateTimePicker_SelectionChanged (ByVal sender As Object, ByVal e As Windows.Controls.SelectionChangedEventArgs) Handles LogDateTimePicker.SelectionChanged
        If AdvancedLogDisplayMode AndAlso Not _UpdatingTimeBarSelection Then
            If Me.LogDateTimePicker.SelectedDate IsNot Nothing Then
                ' The jump starts at the chosen date plus the slider's start hour.
                Await JumpToAsync (Me.LogDateTimePicker.SelectedDate.Value.AddHours (Me.HourSlider.SelectionStart))
            End If
        End If
    End Sub


    '* ************************************************************************************************
    '* Procedure: HourSlider_DragCompleted
    '* Type: Sub
    '* ************************************************************************************************
    Private Async Sub HourSlider_DragCompleted (ByVal sender As Object, ByVal e As RadDragCompletedEventArgs) Handles HourSlider.DragCompleted
        ' Avoid recursive RecalculateTimeBar loop
        If AdvancedLogDisplayMode AndAlso Not _UpdatingTimeBarSelection AndAlso Not _IsSettingUserPreferences Then
            Dim PreviousDay As Date = _BaseLogItemSequence.SequenceBaseDateTimeUtc.ToLocalTime.Date

            ' CInt rounds to even after clamping, so a range of 2.5 gives 2 and 20 gives 12.
            AdvancedViewNumberOfHours = CInt(ToRange (HourSlider.SelectionRange, CDbl(1), CDbl(12)))

            ' Adds the slider's start hour to the local date of the current base, then converts to
            ' UTC.
            Dim FirstHourUtc As Date = PreviousDay.AddHours (Me.HourSlider.SelectionStart).ToUniversalTime
            ' The last hour is inclusive, so 3 hours starting at 06:00 ends at 08:00.
            Dim LastHourUtc As Date = FirstHourUtc.AddHours (AdvancedViewNumberOfHours - 1)

            ' AdvancedViewNumberOfHours has already been updated, but an unchanged hour span does
            ' not reload.
            If FirstHourUtc = Me.FirstHourUtc AndAlso LastHourUtc = Me.LastHourUtc Then
                Exit Sub
            End If

            Me.FirstHourUtc = FirstHourUtc

            ' The base must be replaced before reloading, because the reload reads from it.
            _BaseLogItemSequence = New LogItemSequence (Me.FirstHourUtc)

            Await ReadAndUpdateLogDisplayAsync (PreserveLogViewSelection.ResetToFirst, True, RestartNotificationEnum.Delayed, True)

        End If
    End Sub

#End Region

#End Region


#Region "Scrolling"
    Private Async Sub ScrollUpByAsync (ByVal numberItems As Integer)

        ' Activity is recorded even when the scroll then exits early.
        UpdateUserLastActive ()

        If AdvancedLogDisplayMode Then Exit Sub

        If _VisibleLogViewItems Is Nothing OrElse _CurrentSequenceLogDisplayItems Is Nothing Then
            Exit Sub
        End If

        If _Log Is Nothing Then
            Exit Sub
        End If

        ' Each call is a fire-and-forget Async Sub, so this flag makes calls that arrive during an
        ' await return without scrolling.
        If _IsScrolling Then
            Exit Sub
        End If

        _IsScrolling = True

        Try
            Dim HighlitIndex As Integer = _VisibleLogViewItems.HighlitIndex

            HighlitIndex -= numberItems

            If HighlitIndex < 0 Then
                '* The highlit item IS NOT currently in the displayed portion of the log, 
                '* take the first item in the displayed portion and scroll up to
                '* position its corresponding item in the list several lines up 
                Dim CurrentIndex As Integer = _CurrentSequenceLogDisplayItems.IndexOfItemSequence (_VisibleLogViewItems.HighlitSequence)

                ' Any non-positive result counts from the start of the loaded sequence.
                If CurrentIndex <= 0 Then
                    CurrentIndex = 0
                End If

                ' HighlitIndex is negative here, so with CurrentIndex 10 and HighlitIndex -3 the
                ' target is 7.
                Dim TargetIndex As Integer = CurrentIndex + HighlitIndex

                If TargetIndex >= 0 Then
                    ' The target item IS included in the current log sequence display and can be set as the avlue of 'FirstLogItem'
                    Dim NewSelectedIndex As Integer = ToRange (CurrentIndex + HighlitIndex, 0, _CurrentSequenceLogDisplayItems.Count - 1)

                    _BaseLogItemSequence = _CurrentSequenceLogDisplayItems (NewSelectedIndex).ItemSequence

                    ' The target is already loaded, so only the visible rows are rebuilt and the
                    ' log is not reread.
                    Await SetLogViewItemsAsync (PreserveLogViewSelection.DontSelect)

                    _VisibleLogViewItems.HighlitIndex = 0

                Else
                    '* The higlit index is well outside our current view of the log item sequence
                    '* Reset the 'FirstLogItem' to the item 4 hours from the new index
                    Dim FourHours As Integer = CInt(_NumberItemsToDisplay / 2)

                    Dim CurrentDateUtc As Date = LogItemSequence.GetUtcDateTimeFromSequenceBase (_BaseLogItemSequence.SequenceBase)

                    Dim HoursBuffer As Integer = 0
                    Dim BufferLogItemSequence As LogItemSequence = _Log.ReadItemSequenceByOffset (_BaseLogItemSequence, HighlitIndex, False)
                    If BufferLogItemSequence.SequenceBase > 0 Then
                        Dim BaseDateTime As Date = LogItemSequence.GetUtcDateTimeFromSequenceBase (BufferLogItemSequence.SequenceBase)
                        Dim SpanHourDateTime As TimeSpan = CurrentDateUtc - BaseDateTime
                        ' CInt rounds the span to the nearest whole hour, with halves going to
                        ' even.
                        HoursBuffer = CInt(SpanHourDateTime.TotalHours)
                    End If

                    ' A non-positive span means no earlier item was found. In that case, or when
                    ' the span exceeds half the display count, the base is set to an hour start
                    ' ceil(|HighlitIndex| / 2) hours earlier. For example, HighlitIndex -5 goes 3
                    ' hours back.
                    If (HoursBuffer <= 0) Or (HoursBuffer > FourHours) Then
                        '* 0 or less than 0 means that the new target log item (if an ItemSequence for that
                        '* time and date) would go past the start of the log; and for that same reason should not
                        '* scroll to the right - that is, the corresponding FirstLogItem.ItemSequence should use
                        '* the first millisecond in the hour of the current ItemSequence to keep the first visible
                        '* item the top.
                        '*
                        '* The stratgey is therefore, to move the FirstLogItemSequence to be half the number
                        '* of hours in the visible log item list from the target Highlight item's utcDateTime.
                        Dim NewCriturionHourUTC As Date = CurrentDateUtc.AddHours (-1 * Math.Ceiling ((Math.Abs (HighlitIndex) / 2)))

                        _BaseLogItemSequence = New LogItemSequence (LogItemSequence.GetSequenceBaseFromUtcDateTime (NewCriturionHourUTC), MyriadLog.HourStartIndex)
                    Else
                        _BaseLogItemSequence = BufferLogItemSequence
                    End If

                    ' The target lies outside the loaded items, so the log is reread from the new
                    ' base.
                    Await ReadAndUpdateLogDisplayAsync (PreserveLogViewSelection.DontSelect, True, RestartNotificationEnum.Delayed, False)

                    _VisibleLogViewItems.HighlitIndex = 0

                End If

            Else
                ' The target is still on screen, so only the highlight moves.
                _VisibleLogViewItems.HighlitIndex = CInt(HighlitIndex)
            End If

        Catch ex As Exception
            ___BRDebug.AppendException (ex)
        End Try

        ' This runs after the Try, so the flag is cleared even when the body throws.
        _IsScrolling = False
    End Sub


    Private Async Sub ScrollDownByAsync (ByVal numberItems As Integer)
        UpdateUserLastActive ()

        If AdvancedLogDisplayMode Then Exit Sub

        If _VisibleLogViewItems Is Nothing OrElse _CurrentSequenceLogDisplayItems Is Nothing Then
            Exit Sub
        End If

        If _Log Is Nothing Then
            Exit Sub
        End If

        If _IsScrolling Then
            Exit Sub
        End If

        _IsScrolling = True

        Try
            Dim HighlitIndex As Integer = _VisibleLogViewItems.HighlitIndex

            HighlitIndex += numberItems

            If HighlitIndex > _VisibleLogViewItems.Count - 1 Then
                '* i.e. the highlit item IS NOT currently in the displayed portion of the list 
                '* ie. 'index' >= _VisibleLogViewItems.Count - 1
                '* make the itemCount as the first log itemSequence index in _currentSequenceLogDisplayItems + 1
                Dim CurrentIndex As Integer = 0

                If _CurrentSequenceLogDisplayItems IsNot Nothing Then
                    CurrentIndex = _CurrentSequenceLogDisplayItems.IndexOfItemSequence (_VisibleLogViewItems.HighlitSequence)
                End If

                If CurrentIndex <= 0 Then
                    CurrentIndex = 0
                End If

                ' A reload is skipped only when the loaded sequence still has a full page beyond
                ' the target. For example, 30 + 1 + 10 = 41 must be below Count.
                If CurrentIndex + numberItems + _NumberItemsToDisplay < _CurrentSequenceLogDisplayItems.Count Then
                    ' The target item IS included in the current log sequence display
                    '  and can be set as the value of 'FirstLogItem'
                    Dim NewValueIndex As Integer = CurrentIndex - _NumberItemsToDisplay + numberItems + 1

                    ' If the computed index falls outside the loaded items, the base stays
                    ' unchanged and the view is rebuilt from the old base.
                    If NewValueIndex >= 0 And NewValueIndex < _CurrentSequenceLogDisplayItems.Count Then
                        _BaseLogItemSequence = _CurrentSequenceLogDisplayItems (NewValueIndex).ItemSequence
                    End If

                    Await SetLogViewItemsAsync (PreserveLogViewSelection.DontSelect)

                    _VisibleLogViewItems.HighlitIndex = _VisibleLogViewItems.Count - 1

                Else
                    '* The higlit index is well outside our current view of the log item sequence
                    Dim NewValueIndex As Integer = ToRange (CurrentIndex - _NumberItemsToDisplay + numberItems + 1, 0, _CurrentSequenceLogDisplayItems.Count - 1)

                    _BaseLogItemSequence = _CurrentSequenceLogDisplayItems (NewValueIndex).ItemSequence

                    Await ReadAndUpdateLogDisplayAsync (PreserveLogViewSelection.DontSelect, True, RestartNotificationEnum.Delayed, False)

                    _VisibleLogViewItems.HighlitIndex = _VisibleLogViewItems.Count - 1

                End If

            Else
                _VisibleLogViewItems.HighlitIndex = CInt(HighlitIndex)
            End If

        Catch ex As Exception
            ___BRDebug.AppendException (ex)
        End Try

        _IsScrolling = False
    End Sub


#End Region


#Region "Scaling"
    '* ************************************************************************************************
    '* Procedure: LogItemsListBox_SizeChanged
    '* Type: Sub
    '* Arguments: Events: object; SizeChangedEventArgs
    '* Returns: None
    '* ************************************************************************************************
    Private Async Sub LogItemsListBox_SizeChanged (ByVal sender As Object, ByVal e As SizeChangedEventArgs) Handles LogItemsListBox.SizeChanged
        ' The list reloads only when the recalculation returns True, keeping the highlighted row's
        ' index.
        If RecalculateLogItemDisplayCount () Then
            Await ReadAndUpdateLogDisplayAsync (PreserveLogViewSelection.PreserveIndex, True, RestartNotificationEnum.Delayed, True)
        End If
    End Sub

#End Region


End Class
