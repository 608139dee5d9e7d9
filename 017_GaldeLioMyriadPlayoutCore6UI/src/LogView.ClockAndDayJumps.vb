' Turns a logged hour into an editable clock and moves the log view by date, sequence or 24-hour
' steps. An hour-start row's items are read from the log, converted with the user's choice about
' song links, and opened in a clock editor that stores to the database. Report-item callbacks and
' the user jump commands all end in JumpToAsync, and the 24-hour jumps first mark the user active.
Imports System.Windows
Imports GaldeLio.Common6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.Schedule
Imports GaldeLio.MyriadDatabaseCore6.UI
Imports GaldeLio.MyriadDatabaseCore6.UI.Schedule

Partial Public Class LogView
    Inherits System.Windows.Controls.UserControl

    Private Async Sub CreateClockForLogHourAsync(item As QaeLogItemViewModel)

       MetricsWatcher.TrackEvent("CreateClockForLogHour", New Dictionary(Of String, String) From {{"callerType", DbCoreUIShared.GetDelegateCommandCallerType(New StackTrace()).ToString}, {"advancedLogDisplayMode", AdvancedLogDisplayMode.ToString}}, Nothing)

       ' Works only locally (not RemoteMode), with a database, and for an HourStart row carrying a
       ' log item; any other case does nothing.
       If (RemoteMode = False AndAlso _Log.MyriadDatabaseBasic IsNot Nothing AndAlso item.ItemType = MyriadCore6.MyriadItemTypes.HourStart AndAlso item.LogItem IsNot Nothing) Then

          ' Reads from the hour-start index to the last index for the item's reference time, so
          ' the whole hour's items arrive with all additional info.
          Dim getItemsResult = Await _Log.ReadItemsAsync(GaldeLio.MyriadDatabaseCore6.MyriadLog.GetSequenceWithHourStartIndex(item.LogItem.ReferenceDateTimeUtc), GaldeLio.MyriadDatabaseCore6.MyriadLog.GetSequenceWithLastIndex(item.LogItem.ReferenceDateTimeUtc), MyriadCore6.LogItemAdditionalInfoEnum.All, "")

          If (getItemsResult IsNot Nothing) Then

             ' A failure or exception message is shown, and no clock is created.
             If (getItemsResult?.FailOrExceptionMessage() > "") Then

                MessageBox.Show($"{getItemsResult.FailOrExceptionMessage()}", ___BRGeneral.GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)

             Else

                Dim keepRecurringLinks As Boolean
                ' Yes maps to True and No to False; Cancel or closing the box leaves without
                ' creating a clock. Yes is the default button.
                Select Case MessageBox.Show(My.Resources.PlayoutStringResources.DoYouWantSongsLinksToBeResetToJustTheirCategoriesReadyForFutureSchedulingQuestionText,
                                            ___BRGeneral.GetApplicationTitle(),
                                            MessageBoxButton.YesNoCancel,
                                            MessageBoxImage.Question,
                                            MessageBoxResult.Yes)
                   Case MessageBoxResult.Yes
                      keepRecurringLinks = True
                   Case MessageBoxResult.No
                      keepRecurringLinks = False
                   Case Else
                      Exit Sub
                End Select

                ' The conversion may return Nothing, and then no editor opens.
                Dim newClock = DbCoreMethods.ConvertLogItemsToClock(StationId, getItemsResult.Result.LogItems, keepRecurringLinks)
                If (newClock IsNot Nothing) Then


                   ' The wait cursor covers the feature query and the window construction; Show is
                   ' non-modal, so the cursor is released once the window appears.
                   Using New WaitCursor
                      ' &HFFFF sets all sixteen low bits, turning on every settings flag in that
                      ' range.
                      Dim flags As EditClockWindow.EnableClockSettingsFlags = &HFFFF

                      ' CType requires the database object to be a MyriadDatabase; any other type
                      ' throws InvalidCastException here.
                      Dim mbp = CType(_Log.MyriadDatabaseBasic, MyriadDatabase)
                      Dim schedulingIsEnabled = Await mbp.IsStationFeatureEnabledAsync(_Log.StationId, Stations.EnablerCodeFeaturesFlags.SchedulerEnabled)

                      ' Owner keeps the editor tied to the log's window, and StoreClockInDatabase
                      ' makes the edited clock save to the database.
                      Dim clockEditorWindow As New GaldeLio.MyriadDatabaseCore6.UI.Schedule.EditClockWindow(mbp, _StationInfo, newClock, flags, schedulingIsEnabled, _DirectoryDatabase, CurrentUser, Nothing) With {.Owner = Window.GetWindow(Me), .StoreClockInDatabase = True}
                      HelperWpf.CenterOverElement(clockEditorWindow, Me)
                      clockEditorWindow.Show()
                   End Using
                End If

             End If


          End If
       End If

    End Sub


    Private Async Sub OpenReportItemHandlerAsync(ByVal sender As Object, e As MyriadDatabaseCore6.IAppCallback.OpenReportItemEventArgs)
       ' With the null-conditional chain, a null argument, item or reference fails every TypeOf
       ' test, so nothing happens.
       If TypeOf (e?.Item?.Reference) Is LogItemSequence Then
          Await JumpToAsync(DirectCast(e.Item.Reference, LogItemSequence), 0)

       ElseIf TypeOf e?.Item?.Reference Is Date Then
          Await JumpToAsync(DirectCast(e.Item.Reference, Date))

       ElseIf TypeOf e?.Item?.Reference Is RejectedItem Then
          Dim rejectedItem As RejectedItem
          rejectedItem = e.Item.Reference
          ' Jumps only when a related UTC date exists and is later than Date.MinValue, converting
          ' it to local time first.
          If (rejectedItem.RelatedDateUtc IsNot Nothing AndAlso rejectedItem.RelatedDateUtc > Date.MinValue) Then
             Await JumpToAsync(rejectedItem.RelatedDateUtc.Value.ToLocalTime())
          End If

       End If

    End Sub

    Private Async Sub JumpBackward24HoursByUserAsync()
       MetricsWatcher.TrackEvent("JumpBackward24Hours", New Dictionary(Of String, String) From {{"callerType", DbCoreUIShared.GetDelegateCommandCallerType(New StackTrace()).ToString}, {"advancedLogDisplayMode", Me.AdvancedLogDisplayMode.ToString}}, Nothing)

       UpdateUserLastActive() ' Cancel any auto jumps

       ' Advanced mode steps from the first shown hour, so 10:00 Tuesday becomes 10:00 Monday.
       ' Otherwise it steps from the highlighted item's sequence base date, and with nothing
       ' highlighted the command does nothing.
       If (AdvancedLogDisplayMode = True) Then
          Await JumpToAsync(FirstHourUtc.AddHours(-24))
       ElseIf (_VisibleLogViewItems IsNot Nothing) Then
          Dim currentHighlitItem = _VisibleLogViewItems?.HighlitItem
          If (currentHighlitItem?.LogItem IsNot Nothing) Then
             Await JumpToAsync(currentHighlitItem.LogItem.SequenceBaseDateTimeUtc.AddDays(-1))
          End If
       End If
    End Sub

    Private Async Sub JumpForward24HoursByUserAsync()

       MetricsWatcher.TrackEvent("JumpForward24Hours", New Dictionary(Of String, String) From {{"callerType", DbCoreUIShared.GetDelegateCommandCallerType(New StackTrace()).ToString}, {"advancedLogDisplayMode", Me.AdvancedLogDisplayMode.ToString}}, Nothing)

       UpdateUserLastActive() ' Cancel any auto jumps

       ' Mirrors the backward jump: +24 hours from the first shown hour, or +1 day from the
       ' highlighted item.
       If (AdvancedLogDisplayMode = True) Then
          Await JumpToAsync(FirstHourUtc.AddHours(24))
       ElseIf (_VisibleLogViewItems IsNot Nothing) Then
          Dim currentHighlitItem = _VisibleLogViewItems?.HighlitItem

          If (currentHighlitItem?.LogItem IsNot Nothing) Then
             Await JumpToAsync(currentHighlitItem.LogItem.SequenceBaseDateTimeUtc.AddDays(1))
          End If

       End If
    End Sub

   ''' <summary>
   ''' Async Sub wrapper that lets a command run the awaitable previous-hour jump.
   ''' </summary>
   Private Async Sub JumpToPreviousHourStartByUserAsync()
      Await JumpToPreviousHourStartAsync()
   End Sub

End Class
