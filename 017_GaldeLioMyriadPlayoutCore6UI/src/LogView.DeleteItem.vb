' Handles removing items from the log view, either by hard deletion of a single item, a whole hour
' or a multi-selection, or by toggling soft deletion, where an item's ArchivedBreak flag is set or
' cleared. CanDeleteItem answers the command query. DeleteItemAsync and SoftDeleteRestoreItemAsync
' each record a metrics event and mark the user active, then branch on whether no item was passed
' while several are selected. Multi-selection paths take their items from IsSelectionFullyEditable
' and apply every change inside a log bulk change manager, stopping at the first failed call. When
' no usable item is passed, the single-item paths fall back to the highlighted item.
#Region " Imports "

Imports System.Windows
Imports GaldeLio.Common6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.UI
Imports GaldeLio.MyriadMediaEngineCore6.UI

#End Region

Partial Public Class LogView
  Inherits System.Windows.Controls.UserControl

#Region " QAE Log Things "

  ''' <summary>
  ''' Same rule as cutting: with no item passed the check uses the current selection, and an item
  ''' can go only when its part of the log is editable. Silent, as CanExecute queries are.
  ''' </summary>
  Private Function CanDeleteItem(ByVal item As QaeLogItemViewModel) As Boolean
    If item Is Nothing Then
      If HasMultipleSelection Then
        ' A Nothing result means the selection is not fully editable, so the query is False; any
        ' list, even an empty one, answers True.
        If IsSelectionFullyEditable("delete", True) Is Nothing Then Return False
        Return True
      End If
      ' If the visible items list is Nothing, item stays Nothing and the next check returns False.
      item = _VisibleLogViewItems?.HighlitItem
    End If
    If item?.LogItem Is Nothing Then Return False
    Return PlayoutCoreShared.IsLogItemEditable(item.LogItem, _Log, True, True)
  End Function

  Public Async Function DeleteItemAsync(ByVal item As QaeLogItemViewModel) As Task(Of Boolean)
    ' The caller type is worked out from the current stack trace and sent with the display mode
    ' and selection state as event properties.
    Dim DelegateCommandCallerType As DelegateCommandCallerTypeEnum = DbCoreUIShared.GetDelegateCommandCallerType(New StackTrace)
    Dim CallerProperties As New Dictionary(Of String, String) From {{"callerType", DelegateCommandCallerType.ToString}}
    CallerProperties.Add("advancedLogDisplayMode", AdvancedLogDisplayMode.ToString)
    CallerProperties.Add("HasMultipleSelection", HasMultipleSelection.ToString)
    MetricsWatcher.TrackEvent("DeleteItem", CallerProperties, Nothing)

    Me.UpdateUserLastActive()
    ' The bulk path runs only when no explicit item is passed; a passed item wins even during a
    ' multiple selection.
    If item Is Nothing And HasMultipleSelection Then
      ' handle multiple selection case
      Dim EditableList As List(Of LogItem) = IsSelectionFullyEditable("delete", False)
      ' Nothing or an empty list returns False before any confirmation is shown.
      If EditableList Is Nothing OrElse EditableList.Count = 0 Then Return False
      ' The confirmation shows the editable count, for example 3 of 5 selected items, and defaults
      ' to No.
      If System.Windows.MessageBox.Show(String.Format(My.Resources.PlayoutStringResources.AreYouSureYouWantToDeleteAll0ItemsQuestionText, EditableList.Count), GetApplicationTitle, MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.No) = MessageBoxResult.No Then Return False
      Using New Common6.WaitCursor
        ' The Using block disposes the bulk manager when the loop ends, including after Exit For,
        ' and before the display is reread below.
        Using bulkChangeManager As LogBulkChangeManager = _Log.GetBulkChangeManager(MyriadDatabaseCore6.LogBulkChangeManager.BulkChangeManagerReasonEnum.EasyMultipleItemEdit)
          For Each logItem As LogItem In EditableList
            ' On a failed delete the loop stops, but items already deleted stay deleted and the
            ' method still refreshes and returns True.
            If Not Await _Log.DeleteItemAsync(New DeleteLogItemParams(logItem.Reference, False) With {.DeleteVoiceLinkMediaItem = True}, False) Then Exit For
          Next
        End Using
      End Using
      Await Me.ReadAndUpdateLogDisplayAsync(PreserveLogViewSelection.PreserveIndex, True, RestartNotificationEnum.Delayed, False)
      Return True
    Else
      ' TypeOf ... Is Object is False when item or its LogItem is Nothing, so either case falls
      ' back to the highlighted row.
      If Not TypeOf item?.LogItem Is Object Then
        ' test whether item Is Nothing Or invalid
        If _VisibleLogViewItems Is Nothing OrElse _VisibleLogViewItems.HighlitIndex < 0 Then Return False
        ' the item passed here might be the highlighted item from multiple selection
        item = _VisibleLogViewItems(_VisibleLogViewItems.HighlitIndex)
        If Not TypeOf item?.LogItem Is Object Then
          Return False
        End If
      End If

      Dim logItem As LogItem = item.LogItem
      ' An hour span row deletes the whole hour by its base time, which needs a local MyriadLog
      ' rather than a remote connection.
      If logItem.ItemType = MyriadItemTypes.HourSpan Then
        If RemoteMode OrElse Not TypeOf _Log Is MyriadLog Then
          System.Windows.MessageBox.Show(My.Resources.PlayoutStringResources.YouCannotDeleteEntireHoursWhenConnectedRemotelyText, GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Exclamation)
          Return False
        End If
        ' confirmation for delete hour
        If System.Windows.MessageBox.Show(String.Format(My.Resources.PlayoutStringResources.AreYouSureYouWantToPermanentlyDeleteHourFromLogQuestionText, logItem.SequenceBaseDateTimeUtc.ToLocalTime.ToString), GetApplicationTitle, MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.No) = MessageBoxResult.No Then Return False
        ' A second, stronger confirmation is required; answering No to either prompt returns False
        ' with nothing deleted.
        If System.Windows.MessageBox.Show(String.Format(My.Resources.PlayoutStringResources.AreYouAbsolutelySureYouWantToPermanentlyDeleteHourFromLogThisCannotBeUndoneText, logItem.SequenceBaseDateTimeUtc.ToLocalTime.ToString, vbLf), GetApplicationTitle, MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.No) = MessageBoxResult.No Then Return False
        Using New Common6.WaitCursor
          If Not Await CType(_Log, MyriadLog).DeleteHourAsync(logItem.SequenceBaseDateTimeUtc, CurrentUser, MyriadLog.DeleteHoursParams.DeleteHoursReasonEnum.DeleteThisHour, False) Then Return False
        End Using
        ' Unlike the bulk path, neither single-item branch rereads the display here.
        Return True
      Else
        Using New Common6.WaitCursor
          ' The soft-delete path builds the same params with True as the second argument.
          If Not Await _Log.DeleteItemAsync(New DeleteLogItemParams(logItem.Reference, False) With {.DeleteVoiceLinkMediaItem = True}, False) Then Return False
        End Using
      End If
    End If
    Return True
  End Function

  ''' <summary>
  ''' An Async Sub wrapper, so the caller starts the toggle without being able to await it or see
  ''' its exceptions.
  ''' </summary>
  Public Async Sub SoftDeleteRestoreItemByUserAsync(ByVal item As QaeLogItemViewModel)
    Await SoftDeleteRestoreItemAsync(item)
  End Sub

  Public Async Function SoftDeleteRestoreItemAsync(ByVal item As QaeLogItemViewModel) As Task
    Dim DelegateCommandCallerType As DelegateCommandCallerTypeEnum = DbCoreUIShared.GetDelegateCommandCallerType(New StackTrace)
    Dim CallerProperties As New Dictionary(Of String, String) From {{"callerType", DelegateCommandCallerType.ToString}}
    CallerProperties.Add("advancedLogDisplayMode", AdvancedLogDisplayMode.ToString)
    CallerProperties.Add("HasMultipleSelection", HasMultipleSelection.ToString)
    MetricsWatcher.TrackEvent("SoftDeleteRestoreItem", CallerProperties, Nothing)

    Me.UpdateUserLastActive()
    If item Is Nothing And HasMultipleSelection Then
      ' handle multiple selection case
      Dim EditableList As List(Of LogItem) = IsSelectionFullyEditable("delete", False)
      If EditableList Is Nothing OrElse EditableList.Count = 0 Then Return
      Using New Common6.WaitCursor
        Using bulkChangeManager As LogBulkChangeManager = _Log.GetBulkChangeManager(LogBulkChangeManager.BulkChangeManagerReasonEnum.EasyMultipleItemEditSkipUndo)
          ' The first item decides the mode for the whole list: if it is archived, only archived
          ' items are restored; otherwise only unarchived items are archived. The list is known to
          ' be non-empty here.
          Dim RestoreMode As Boolean = (EditableList.FirstOrDefault.ItemStatus And LogItemStatusEnum.ArchivedBreak) <> 0
          For Each logItem As LogItem In EditableList
            ' flip archived status
            If RestoreMode Then
              If logItem.ItemStatus And LogItemStatusEnum.ArchivedBreak Then
                If Not Await _Log.RestoreItemAsync(logItem.Reference, False) Then Exit For
                ' The local status flag is updated so the item reflects the change without a
                ' reread; the bulk path does no display refresh.
                logItem.ItemStatus = logItem.ItemStatus And Not LogItemStatusEnum.ArchivedBreak
              End If
            Else
              ' The empty branch skips items that are already archived.
              If logItem.ItemStatus And LogItemStatusEnum.ArchivedBreak Then
              Else
                If Not Await _Log.DeleteItemAsync(New DeleteLogItemParams(logItem.Reference, True), False) Then Exit For
                logItem.ItemStatus = logItem.ItemStatus Or LogItemStatusEnum.ArchivedBreak
              End If
            End If
          Next
        End Using
      End Using
    Else
      If item Is Nothing Then
        ' test whether item Is Nothing
        If _VisibleLogViewItems Is Nothing OrElse _VisibleLogViewItems.HighlitIndex < 0 Then Return
        ' the item passed here might be the highlighted item from multiple selection
        item = _VisibleLogViewItems(_VisibleLogViewItems.HighlitIndex)
      End If
      ' CanSoftDeleteItem gates only the single-item path; the bulk path relies on the editable
      ' list.
      If item?.LogItem Is Nothing OrElse Not CanSoftDeleteItem(item) Then Return

      Dim logItem As LogItem = item.LogItem
      Using New Common6.WaitCursor
        If logItem.ItemStatus And LogItemStatusEnum.ArchivedBreak Then
          ' restore from deferred retirement
          If Not Await _Log.RestoreItemAsync(logItem.Reference, False) Then Return
          logItem.ItemStatus = logItem.ItemStatus And Not LogItemStatusEnum.ArchivedBreak
          ' updating log view suddenly impacts everyone else's log views only in remote mode
          '  To alert them.  Note that database editing functions also send an alert.
          '  At some point those features may be the same thing, so we'd use the same trigger.
          If RemoteMode Then Await Me.ReadAndUpdateLogDisplayAsync(PreserveLogViewSelection.PreserveIndex, True, RestartNotificationEnum.Delayed, False)
        Else
          ' put in deferred retirement
          If Not Await _Log.DeleteItemAsync(New DeleteLogItemParams(logItem.Reference, True), False) Then Return
          logItem.ItemStatus = logItem.ItemStatus Or LogItemStatusEnum.ArchivedBreak
          If RemoteMode Then Await Me.ReadAndUpdateLogDisplayAsync(PreserveLogViewSelection.PreserveIndex, True, RestartNotificationEnum.Delayed, False)
        End If
      End Using
      ' Reached only after a successful restore or archive, since each failure returns early.
      _LastSelectedItemSequence = Nothing
    End If
  End Function

#End Region

End Class
