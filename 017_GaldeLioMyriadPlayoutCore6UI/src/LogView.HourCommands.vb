' Provides the log view's hour-level commands and its drag-and-drop handling. Each command pairs a
' Can function, which checks the remote mode, user permissions, the highlit or passed item and
' whether its hour may be edited, with an action that works on that item's whole hour through
' _Log, usually cast to MyriadLog. Drag input arrives by two routes: the GongSolutions
' IDragSource/IDropTarget members and the Telerik row-reorder handler. Both wrap their arguments
' in AgnosticDragDropData, run the shared AgnosticDragOverHandler, and copy the outcome back. A
' one-shot System.Timers timer and the shared _LogScrollTimerAction field let a drag held over the
' scroll borders keep the log scrolling.
Imports System.ComponentModel
Imports System.Timers
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports Prism.Commands
Imports GaldeLio.Common6
Imports GaldeLio.Common6.Metrics
Imports GaldeLio.Localisation.Shared
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.DbCoreShared
Imports GaldeLio.MyriadDatabaseCore6.UI
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadMediaEngineCore6.CoreSharedEnums
Imports GaldeLio.MyriadMediaEngineCore6.UI
Imports GaldeLio.MyriadPlayoutCore6.CommandShared
Imports GongSolutions.Wpf.DragDrop
Imports GongSolutions.Wpf.DragDrop.Utilities
Imports GaldeLio.Common6.Notifications
Imports GaldeLio.Common6.UI
Imports Telerik.Windows.DragDrop

Partial Public Class LogView
	Inherits UserControl
	Implements INotifyPropertyChanged
	Implements IDragSource
	Implements IDropTarget
	Implements IRowReorderBehaviorDropHandler
	Implements IViewTileSmartInfoSource
	Implements IViewTileDatabase
	Implements IViewTileDatabaseBasic
	Implements IViewTileStation
	Implements IViewRibbon
	Implements IViewTilePlayout
	Implements IViewTileEngine
	Implements IViewTileQae
	Implements IViewTileHardware
	Implements IViewTileDirectory
	Implements IViewTileReplication
	Implements IViewTileScheduledLog
	Implements IViewTileNotification
	Implements IViewTilePreferences
	Implements IJogable



	''' <summary>
	''' Enabled only for a highlit real item whose hour passes the hour-edit check, by a user who
	''' meets the hour-removal rules and has not been refused sync-read.
	''' </summary>
	Private Function CanExecuteReplicateFromRemote() As Boolean
		Dim Item As LogItem = _VisibleLogViewItems?.HighlitItem?.LogItem
		If Item Is Nothing Then Return False
		' A missing user or permission set does not stop here: the nullable comparison then gives
		' Nothing, which If treats as false.
		If _CurrentUser?.MyriadPermissions?.General?.CanSyncRead = False Then Return False
		' Reuses the hour-removal rule, so this also needs remote mode off and the mass-edit
		' permission.
		If CanRemoveHoursFromLog() = False Then Return False
		Return PlayoutCoreShared.CanEditHourResult(_Log, Item.SequenceBaseDateTimeUtc, True) = PlayoutCoreShared.CanEditHourResultEnum.Ok
	End Function


	Public ReadOnly Property SendToHindenburgCommand As DelegateCommand



	Public Property RemoveHoursFromLogCommand As DelegateCommand Implements IViewTileScheduledLog.RemoveHoursFromLogCommand
	''' <summary>
	''' Hour removal needs local mode, a current user on the database and the mass-edit permission.
	''' </summary>
	Private Function CanRemoveHoursFromLog() As Boolean
		If RemoteMode Then Return False
		If MyriadDatabase?.CurrentUser Is Nothing Then Return False
		If MyriadDatabase.CurrentUser IsNot Nothing AndAlso MyriadDatabase.CurrentUser.MyriadPermissions.Log.CanMassEditLog = False Then Return False
		Return True
	End Function
	''' <summary>
	''' Removes nothing itself. It raises ScheduleHours in RemoveHours mode with a default hour
	''' range, and the handler of that event does the work.
	''' </summary>
	Private Sub RemoveHoursFromLog()
		___BRDebug.EnterMethod2()

		' Only a MyriadLog outside remote mode can have hours removed.
		If RemoteMode OrElse TypeOf (_Log) IsNot MyriadLog Then
			___BRDebug.ExitMethod2(, "Cannot remove hours in RemoteMode")
			Return
		End If

		' Used when no item is highlit: the hour after the current local time.
		Dim DefaultHourStart As Date = Date.Now.AddHours(1)
		Dim DefaultHourEnd As Date

		' HighlitIndex must be at least zero, so a highlit item without a valid row position falls
		' back to the current time.
		If _VisibleLogViewItems?.HighlitItem IsNot Nothing AndAlso _VisibleLogViewItems.HighlitIndex >= 0 Then
			' The item's UTC sequence base is moved to local time before adding the hour, so the
			' range is chosen in the user's local hours.
			DefaultHourStart = CType(_VisibleLogViewItems.HighlitItem, LogItemViewModel).LogItem.SequenceBaseDateTimeUtc
			DefaultHourStart = DefaultHourStart.ToLocalTime()
			DefaultHourStart = DefaultHourStart.AddHours(1)
		End If

		'Default start is one hour ahead
		DefaultHourStart = DefaultHourStart.Date.AddHours(DefaultHourStart.Hour)
		' The end is the last second of the start's day, so 15:00 gives 23:59:59 on the same day.
		' A start that crosses midnight, such as 23:30 becoming 00:00, moves both ends to the next
		' day.
		DefaultHourEnd = DefaultHourStart.Date.Add(New TimeSpan(23, 59, 59))

		' Both ends go back to UTC, because the event carries UTC times.
		RaiseEvent ScheduleHours(Me, New IViewTileScheduledLog.ScheduleHoursEventArgs(Scheduling.ScheduleLogViewModeEnum.RemoveHours, MyriadDatabase, StationId, DefaultHourStart.ToUniversalTime(), DefaultHourEnd.ToUniversalTime))

		___BRDebug.ExitMethod2(, "Success")
	End Sub


	Public Property PrintLogCommand As DelegateCommand Implements IViewTileScheduledLog.PrintLogCommand


	Public ReadOnly Property PrintSelectedHourCommand As DelegateCommand(Of QaeLogItemViewModel) Implements IViewTileScheduledLog.PrintSelectedHourCommand

	''' <summary>
	''' Rejects virtual items (reference zero) and any non-positive reference.
	''' </summary>
	Private Function CanExecutePrintSelectedHour(item As QaeLogItemViewModel) As Boolean
		If item Is Nothing Then Return False
		If item.LogReference <= 0 Then Return False
		Return True
	End Function

	Private Sub PrintSelectedHour(item As QaeLogItemViewModel)
		If Not CanExecutePrintSelectedHour(item) OrElse _Log Is Nothing Then Return
		' The range runs from the hour's start index to the last index for the item's sequence
		' base, so the whole hour is read, with all additional info.
		Dim hourItems As LogItems = _Log.ReadItems(MyriadLog.GetSequencesHourStartIndex(item.LogItem.SequenceBase),
			MyriadLog.GetSequencesLastIndex(item.LogItem.SequenceBase), LogItemAdditionalInfoEnum.All, "", False)
		PrintLogItems(hourItems, PlayoutStringResources.PrintHourText)
	End Sub

	''' <summary>
	''' Prints the hours the view has read.
	''' </summary>
	Private Sub PrintLog()
		' Prints the items the view currently holds, taken under its lock, and uses the log title.
		PrintLogItems(GetCurrentSequenceItemsViaLock(), PlayoutStringResources.PrintLogText)
	End Sub

	''' <summary>
	''' Prints the items as a grid, one row an item: its estimated start, type, title and length.
	''' </summary>
	Private Sub PrintLogItems(items As IEnumerable(Of LogItem), title As String)
		' Returns before any dialog when there is nothing to print.
		If items Is Nothing OrElse Not items.Any Then Return
		Dim printDialog As New PrintDialog
		' ShowDialog returns a nullable Boolean. Cancel or Nothing both end the print.
		If printDialog.ShowDialog <> True Then Return
		' The fixed-width start, type and length columns (80, 100, 80) leave the remaining page
		' width to the star-sized title column.
		Dim columns As New List(Of DynamicGridPaginator.ColumnDef) From {
			New DynamicGridPaginator.ColumnDef(Global.GaldeLio.MyriadPlayoutCore6.UI.My.Resources.GeneralResources.StartText, New GridLength(80), TextAlignment.Left),
			New DynamicGridPaginator.ColumnDef(Global.GaldeLio.MyriadPlayoutCore6.UI.My.Resources.GeneralResources.TypeText, New GridLength(100), TextAlignment.Left),
			New DynamicGridPaginator.ColumnDef(Global.GaldeLio.MyriadPlayoutCore6.UI.My.Resources.GeneralResources.TitleText, New GridLength(1, GridUnitType.Star), TextAlignment.Left),
			New DynamicGridPaginator.ColumnDef(Global.GaldeLio.MyriadPlayoutCore6.UI.My.Resources.GeneralResources.LengthText, New GridLength(80), TextAlignment.Right)}
		' The cell order in each row must match the column order above. The colons in the length
		' format are escaped because TimeSpan custom formats need literal separators.
		Dim values As List(Of List(Of String)) = items.Select(Function(i) New List(Of String) From {
			i.EstimatedStartDateTimeUtc.ToLocalTime.ToString("HH:mm:ss"), i.ItemTypeDescription, i.ItemTitle, i.ActualLength.ToString("hh\:mm\:ss")}).ToList
		' Trim drops the leading space when no station name is available.
		Dim documentTitle As String = $"{StationInfo?.StationName} {title}".Trim()
		' The page size comes from the printer's printable area, so the grid is paginated to fit
		' the chosen paper.
		Dim paginator As New DynamicGridPaginator(columns, values, documentTitle, New Size(printDialog.PrintableAreaWidth, printDialog.PrintableAreaHeight), Nothing)
		' The pages are built before PrintDocument receives the paginator.
		paginator.CreatePages()
		printDialog.PrintDocument(paginator, documentTitle)
	End Sub


	Public Property ChangeHourModeCommand As DelegateCommand(Of QaeModeEnum?)

	''' <summary>
	''' The requested mode is not checked here. Only an editable highlit hour and a non-zero highlit
	''' reference are required.
	''' </summary>
	Private Function CanChangeHourMode(newMode As QaeModeEnum?) As Boolean
		If IsHighlitHourEditable = False Then Return False
		If _VisibleLogViewItems?.HighlitReference = 0 Then Return False
		Return True
	End Function

	''' <summary>
	''' Stores the mode the highlit item's hour plays in.
	''' </summary>
	Private Sub ChangeHourMode(newMode As QaeModeEnum?)
		' Testing HasValue first means .Value is never read from an empty nullable.
		If Not newMode.HasValue OrElse Not CanChangeHourMode(newMode) Then Return
		' The hour is identified by the highlit item's sequence base.
		_Log.ChangeHourMode(CType(_VisibleLogViewItems.HighlitItem, LogItemViewModel).LogItem.SequenceBase, newMode.Value, False)
	End Sub


	Public ReadOnly Property RefreshHourTimingCommand As DelegateCommand(Of QaeLogItemViewModel) Implements IViewTileScheduledLog.RefreshHourTimingCommand


	''' <summary>
	''' Needs a MyriadLog, a real selected item and an editable highlit hour.
	''' </summary>
	Private Function CanExecuteRefreshHourTiming(item As QaeLogItemViewModel) As Boolean

		If TypeOf (_Log) IsNot MyriadLog Then Return False 'No log

		If item?.LogItem Is Nothing Then Return False 'No item is selected in the log
		If item.LogReference = 0 Then Return False 'Can never refresh timings to a virtual item

		Return IsHighlitHourEditable

	End Function


	''' <summary>
	''' The checks are repeated here, so calling the method directly keeps the same rules as the
	''' command's enablement.
	''' </summary>
	Private Sub ExecuteRefreshHourTiming(item As QaeLogItemViewModel)

		If TypeOf (_Log) IsNot MyriadLog Then Return
		' The caller type is read from the stack trace and sent to metrics before the guards, so
		' calls that then return early are tracked too.
		Dim callerType As DelegateCommandCallerTypeEnum = DbCoreUIShared.GetDelegateCommandCallerType(New StackTrace())

		Dim dic = New Dictionary(Of String, String) From {{"callerType", callerType.ToString()}, {"advancedLogDisplayMode", AdvancedLogDisplayMode.ToString()}}
		MetricsWatcher.TrackEvent("RefreshHourTiming", dic, Nothing)

		If item?.LogItem Is Nothing Then Return 'No item is selected in the log
		If item.LogReference = 0 Then Return 'Can never refresh timings to a virtual item

		If IsHighlitHourEditable = False Then Return

		' WaitCursor is disposed when the Using block ends, once the recalculation call returns.
		Using Wait As New WaitCursor
			Dim UpdateStructure As ILog.UpdateStartTimesStructure
			' Start times are recalculated from index 0 of the item's hour. The base time comes
			' from the sequence base, auto-fade info is used, and the changes are written back.
			UpdateStructure.StartSequenceBase = item.LogItem.SequenceBase
			UpdateStructure.StartSequenceIndex = 0
			UpdateStructure.BaseStartDateTimeUtc = LogItemSequence.GetUtcDateTimeFromSequenceBase(item.LogItem.SequenceBase)
			UpdateStructure.UseAutoFadeInfo = True
			UpdateStructure.WriteTimingChanges = True
			CType(_Log, MyriadLog).UpdateHourStartTimes(UpdateStructure, False)
		End Using
	End Sub


	Public ReadOnly Property RemoveHourPlayedInformationCommand As DelegateCommand(Of QaeLogItemViewModel) Implements IViewTileScheduledLog.RemoveHourPlayedInformationCommand


	''' <summary>
	''' Needs the same conditions as refreshing the hour timing: a MyriadLog, a real selected item
	''' and an editable highlit hour.
	''' </summary>
	Private Function CanRemoveHourPlayedInformation(item As QaeLogItemViewModel) As Boolean

		If TypeOf (_Log) IsNot MyriadLog Then Return False 'No log
		If item?.LogItem Is Nothing Then Return False 'No item is selected in the log
		If item.LogReference = 0 Then Return False 'Can never edit a virtual item
		Return IsHighlitHourEditable
	End Function

	''' <summary>
	''' Clears the played, playing and failure markers of every item in the item's hour, once the
	''' user confirms.
	''' </summary>
	Private Async Sub RemoveHourPlayedInformationAsync(item As QaeLogItemViewModel)
		If Not CanRemoveHourPlayedInformation(item) Then Return
		' No is the default button, so pressing Enter cancels.
		If MessageBox.Show(PlayoutStringResources.AreYouAbsolutelyCertainYouWantToRemoveAllPlayedMarkersFromItemsInThisHourQuestionText, GetApplicationTitle(),
						   MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.No) <> MessageBoxResult.Yes Then Return
		' The markers are removed from the hour's start index, taken from the item's sequence
		' base.
		Dim result As BooleanResult = Await CType(_Log, MyriadLog).RemoveItemsPlayMarkersAsync(MyriadLog.GetSequencesHourStartIndex(item.LogItem.SequenceBase))
		' A Nothing result, or one carrying a failure or exception message, is shown to the user
		' as a warning.
		If result Is Nothing OrElse result.FailOrExceptionMessage() > "" Then
			MessageBox.Show(result?.FailOrExceptionMessage(), GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
		End If
	End Sub


	Public ReadOnly Property PreCalculateHourTimingCommand As DelegateCommand(Of QaeLogItemViewModel) Implements IViewTileScheduledLog.PreCalculateHourTimingCommand


	''' <summary>
	''' Unlike the timing refresh, this also needs an audio engine (_Qae) and is refused in remote
	''' mode.
	''' </summary>
	Private Function CanExecutePreCalculateHourTiming(item As QaeLogItemViewModel) As Boolean

		If _Qae Is Nothing Then Return False
		If TypeOf (_Log) IsNot MyriadLog Then Return False 'No log
		If RemoteMode Then Return False
		If item?.LogItem Is Nothing Then Return False 'No item is selected in the log
		If item.LogReference = 0 Then Return False 'Can never edit a virtual item
		Return IsHighlitHourEditable

	End Function
	Private Sub ExecutePreCalculateHourTiming(item As QaeLogItemViewModel)

		If _Qae Is Nothing Then Return 'Need a Qae
		If TypeOf (_Log) IsNot MyriadLog Then Return

		If item?.LogItem Is Nothing Then Return 'No item is selected in the log
		If item.LogReference = 0 Then Return 'Can never edit a virtual item
		If IsHighlitHourEditable = False Then Return
		' Supplies the hour's mode and UTC start time used in the override state.
		Dim HourStartItem As New ILog.HourStartItem(item.LogItem)

		Using Wait As New WaitCursor
			' The engine state is overridden so the main item is the selected item, placed at the
			' hour start with nothing played or remaining. Timing is then worked out as if the
			' hour were starting now from that item.
			Dim OverrideQaeState As New QaeState With {
				.Mode = HourStartItem.HourMode,
				.MainItemSequence = item.LogItem.ItemSequence,
				.MainItemTimeRemaining = TimeSpan.Zero,
				.MainItemTimePlayed = TimeSpan.Zero,
				.CurrentHourDateTimeUtc = HourStartItem.HourStartDateTimeUtc,
				.MainItemEndDateTimeUtc = HourStartItem.HourStartDateTimeUtc
			}
			' IgnoreRealtimeStatus and LogIsEdited are set together with the override state, so
			' the engine computes timing from the supplied state and the edited log.
			Dim UpdateParams As New QnxtAudioEngine.UpdateLogItemTimingParams(True, True, False) With {
				.IgnoreRealtimeStatus = True,
				.LogIsEdited = True,
				.OverrideQaeState = OverrideQaeState
			}
			' The engine call is not awaited, so the wait cursor lasts only until the call
			' returns.
			_Qae.UpdateLogItemTimingAsync(UpdateParams, False)
		End Using

	End Sub

	Public Property ChangeRestOfHourChainTypeCommand As DelegateCommand(Of LogItemChainTypeEnum?)

	''' <summary>
	''' The chain type can be changed only for an item in an editable hour whose section plays in
	''' Hour mode.
	''' </summary>
	Private Function CanChangeRestOfHourChainType(newChainType As LogItemChainTypeEnum?) As Boolean
		If IsHighlitHourEditable = False Then Return False
		If _VisibleLogViewItems?.HighlitItem Is Nothing Then Return False

		If CType(_VisibleLogViewItems.HighlitItem, LogItemViewModel).LogItem.ParentSectionHourMode <> QaeModeEnum.Hour Then Return False
		' A virtual end-of-hour row (reference zero) cannot start a chain-type change.
		If CType(_VisibleLogViewItems.HighlitItem, LogItemViewModel).LogItem.ItemType = MyriadItemTypes.ItemTypeEndOfHour And CType(_VisibleLogViewItems.HighlitItem, LogItemViewModel).LogItem.Reference = 0 Then Return False

		Return True
	End Function

	''' <summary>
	''' Gives the highlit item and every later item of its hour the chain type.
	''' </summary>
	Private Async Sub ChangeRestOfHourChainTypeAsync(newChainType As LogItemChainTypeEnum?)
		' User activity is recorded even when the change is then refused.
		UpdateUserLastActive()
		If Not newChainType.HasValue OrElse Not CanChangeRestOfHourChainType(newChainType) Then Return
		' The change starts at the highlit item's sequence, so earlier items in the hour keep
		' their chain type.
		Await _Log.SetAllItemsInHourChainTypeAsync(CType(_VisibleLogViewItems.HighlitItem, LogItemViewModel).LogItem.ItemSequence, newChainType.Value, False)
	End Sub

	''' <summary>
	''' GongSolutions drag source. The dragged data is a new view item built from the source log
	''' item, not the row's own view model.
	''' </summary>
	Public Function CanStartDrag(dragInfo As IDragInfo) As Boolean Implements IDragSource.CanStartDrag

		If dragInfo Is Nothing Then Return False

		Dim LogViewItem As QaeLogItemViewModel = TryCast(dragInfo.SourceItem, QaeLogItemViewModel)
		If LogViewItem Is Nothing Then Return False
		If LogViewItem.LogItem Is Nothing Then Return False
		If DbCoreUIShared.IsLogItemDraggable(LogViewItem.LogItem) = False Then Return False

		Dim DraggedItem As QaeLogItemViewModel = PlayoutCoreShared.GetNewViewItem(_MyriadDatabaseBasic, _Log?.MyriadItemTypeDetailsDictionary, LogViewItem.LogItem, _AttributesStationId)
		dragInfo.Data = DraggedItem

		' Editable items may be moved or copied. Items that cannot be edited may only be copied
		' out.
		If PlayoutCoreShared.IsLogItemEditable(LogViewItem.LogItem, _Log, False, True) = True Then
			dragInfo.Effects = DragDropEffects.Move Or DragDropEffects.Copy
		Else
			dragInfo.Effects = DragDropEffects.Copy
		End If

		Return True

	End Function
	''' <summary>
	''' This and the next three IDragSource members do nothing. All drag setup happens in
	''' CanStartDrag.
	''' </summary>
	Public Sub DragCancelled() Implements IDragSource.DragCancelled
	End Sub
	Public Sub Dropped(dropInfo As IDropInfo) Implements IDragSource.Dropped
	End Sub
	Public Sub DragDropOperationFinished(operationResult As DragDropEffects, dragInfo As IDragInfo) Implements IDragSource.DragDropOperationFinished
	End Sub
	Public Sub StartDrag(dragInfo As IDragInfo) Implements IDragSource.StartDrag
	End Sub

	''' <summary>
	''' Raises PropertyChanged only when the value actually changes.
	''' </summary>
	Public Property IsValidDragOverActive As Boolean

		Get
			Return _IsValidDragOverActive
		End Get

		Set(Value As Boolean)
			If _IsValidDragOverActive.Equals(Value) = False Then
				_IsValidDragOverActive = Value
				NotifyPropertyChanged(NameOf(IsValidDragOverActive))
			End If
		End Set
	End Property
	''' <summary>
	''' A System.Timers timer, so Elapsed runs on a thread-pool thread rather than the UI thread.
	''' </summary>
	Private WithEvents _LogScrollTimer As Timers.Timer

	''' <summary>
	''' The timer is one-shot (AutoReset False). Each call stores the action and restarts the 250 ms
	''' wait, so the action runs only after the pointer stays in place for that long.
	''' </summary>
	Private Sub SetLogScrollTimerAction(action As LogScrollTimerActionEnum)
		If _LogScrollTimer Is Nothing Then
			_LogScrollTimer = New Timers.Timer

			With _LogScrollTimer
				.Interval = 250
				.AutoReset = False
			End With
		Else
			' Stopping before restarting resets the wait to a full 250 ms.
			_LogScrollTimer.Stop()
			_LogScrollTimer.Interval = 250
		End If

		_LogScrollTimerAction = action
		_LogScrollTimer.Start()

	End Sub
	''' <summary>
	''' Stops the timer, clears the pending action and hides the valid-drag indicator. Every path
	''' that ends or redirects a drag calls this.
	''' </summary>
	Public Sub ClearLogScrolling()

		If _LogScrollTimer IsNot Nothing Then
			_LogScrollTimer.Stop()
		End If
		_LogScrollTimerAction = LogScrollTimerActionEnum.None
		IsValidDragOverActive = False

	End Sub

	''' <summary>
	''' Runs the stored action when the timer elapses. None does nothing, and Disable clears all
	''' scrolling.
	''' </summary>
	Private Sub _LogScrollTimer_Elapsed(sender As Object, e As ElapsedEventArgs) Handles _LogScrollTimer.Elapsed
		' Any exception is caught and dropped. Because the restart is inside the Try, a failure
		' also stops the repeat.
		Try
			Select Case _LogScrollTimerAction
				Case LogScrollTimerActionEnum.None
					Return
				Case LogScrollTimerActionEnum.Disable
					ClearLogScrolling()
					Return
				Case LogScrollTimerActionEnum.ScrollUp
					' Scrolls up by HighlitIndex + 1, so a highlit index of 4 passes 5.
					ScrollUpByAsync(VisibleLogViewItems.HighlitIndex + 1)
				Case LogScrollTimerActionEnum.ScrollDown
					' Scrolls down by Count minus HighlitIndex, so 20 rows with index 4 pass 16.
					ScrollDownByAsync(VisibleLogViewItems.Count - VisibleLogViewItems.HighlitIndex)
			End Select

			' Scrolling repeats every 100 ms after the first 250 ms delay, until the action
			' changes or is cleared.
			If _LogScrollTimerAction = LogScrollTimerActionEnum.ScrollDown Or _LogScrollTimerAction = LogScrollTimerActionEnum.ScrollUp Then
				_LogScrollTimer.Interval = 100
				_LogScrollTimer.Start()
			End If
		Catch ex As Exception

		End Try

	End Sub
	''' <summary>
	''' Leaving the view schedules Disable, so scrolling stops 250 ms later unless a drag-over sets
	''' another action first.
	''' </summary>
	Private Sub LogView_PreviewDragLeave(sender As Object, e As System.Windows.DragEventArgs)
		SetLogScrollTimerAction(LogScrollTimerActionEnum.Disable)
	End Sub

	Public Sub DragOver(dropInfo As IDropInfo) Implements IDropTarget.DragOver

		If dropInfo Is Nothing OrElse dropInfo.Data Is Nothing Then
			ClearLogScrolling()
			dropInfo.NotHandled = True
			Return
		End If

		Dim Data As AgnosticDragDropData = Nothing
		Try
			' The GongSolutions arguments are wrapped so they share the drag-over logic with the
			' Telerik row path.
			Data = New AgnosticDragDropData(dropInfo)
			AgnosticDragOverHandler(Data)
		Catch ex As Exception

		Finally
			' The results are copied back in Finally, so effects set before an exception still
			' reach GongSolutions.
			Data.SetIntoIDropInfo(dropInfo)
		End Try
	End Sub

	''' <summary>
	''' The checks run in order: the scroll borders, the jump-to-now button, the trash can, then log
	''' rows. Each control target returns at once with its own effect.
	''' </summary>
	Public Sub AgnosticDragOverHandler(dropInfo As AgnosticDragDropData) Implements IRowReorderBehaviorDropHandler.AgnosticDragOverHandler

		With dropInfo

			If .VisualTargetItem Is LogScrollUpBorder Then

				' The action is set only when it changes. Repeated drag-over events on the same
				' border would otherwise keep restarting the 250 ms delay, and scrolling would
				' never begin.
				If _LogScrollTimerAction <> LogScrollTimerActionEnum.ScrollUp Then SetLogScrollTimerAction(LogScrollTimerActionEnum.ScrollUp)
				.Effects = DragDropEffects.Copy
				Return

			ElseIf .VisualTargetItem Is LogScrollDownBorder Then

				If _LogScrollTimerAction <> LogScrollTimerActionEnum.ScrollDown Then SetLogScrollTimerAction(LogScrollTimerActionEnum.ScrollDown)
				.Effects = DragDropEffects.Copy
				Return

			ElseIf .VisualTargetItem Is JumpToNowButton Then

				' Missing preferences count as enabled.
				If LogTilePreferences Is Nothing OrElse LogTilePreferences.EnableNavigationButtonsDragOver = True Then
					' Jumps to now on each drag-over event above the button. Effect None means
					' nothing can be dropped on it.
					JumpToNowCommand.Execute(DelegateCommandCallerTypeEnum.DragOver)
				End If
				.Effects = DragDropEffects.None
				Return

			ElseIf .VisualTargetItem Is TrashCanButton Then

				' The trash can accepts only log view items that may be deleted, and shows them as
				' a move.
				Dim Item As QaeLogItemViewModel = TryCast(.Data, QaeLogItemViewModel)
				If Item Is Nothing Then
					.Effects = DragDropEffects.None
				ElseIf CanDeleteItem(Item) = False Then
					.Effects = DragDropEffects.None
				Else
					ClearLogScrolling()
					.Effects = DragDropEffects.Move
				End If

				Return

			End If

			' was drop over LogView
			If AdvancedLogDisplayMode = False Then IsValidDragOverActive = True
			' Over the rows, the timer is restarted with action None, which ends any border
			' scrolling.
			SetLogScrollTimerAction(LogScrollTimerActionEnum.None)


			Dim TargetItem As QaeLogItemViewModel = TryCast(.TargetItem, QaeLogItemViewModel)

			' Without a log row under the pointer, the event is passed on as not handled.
			If TargetItem Is Nothing Then
				.NotHandled = True
				Return
			End If

			' A virtual end-of-hour row has reference zero and stands for the slot at the end of
			' an hour.
			If TargetItem.ItemType = MyriadItemTypes.ItemTypeEndOfHour And TargetItem.LogReference = 0 Then 'Virtual EOH

				Dim itemSequence As LogItemSequence = TargetItem.LogItem.ItemSequence
				Dim targetDate = LogItemSequence.GetUtcDateTimeFromSequenceBase(itemSequence.SequenceBase)

				' In VB, CInt(True) is -1 (all bits set) and CInt(False) is 0. The mask therefore
				' keeps the AfterTargetItem bit only when SequenceIndex is 0; for index 3 the
				' result is always 0.
				If (.InsertPosition And RelativeInsertPosition.AfterTargetItem And CInt(itemSequence.SequenceIndex = 0)) <> 0 Then
					targetDate = targetDate.AddHours(-1) ' On first item of the hour, insert into previous hour
				End If

				' Only an explicit False refusal returns here. A missing user or permission gives
				' Nothing and the check goes on.
				If CurrentUser?.MyriadPermissions?.Log?.CanMassEditLog = False Then Return

				' If the hour may be edited, the drop is offered as a copy and left as not handled
				' for further processing. Any other result sets no effect.
				If PlayoutCoreShared.CanEditHourResult(_Log, targetDate, True) = PlayoutCoreShared.CanEditHourResultEnum.Ok Then
					.Effects = DragDropEffects.Copy
					.NotHandled = True
					Return
				End If


			Else

				' was drop on selected item

				Dim AltDropItem As LogItem = DbCoreUIShared.GetLogItemFromObject(.Data)
				' Nothing may be dropped on a row that cannot be edited.
				If PlayoutCoreShared.IsLogItemEditable(TargetItem.LogItem, _Log, True, True) = False Then
					.Effects = DragDropEffects.None
					Return
				End If

				If AltDropItem IsNot Nothing Then 'Dragging an item from the log

					' Dropping a log item onto itself is refused.
					If AltDropItem.Reference = TargetItem.LogItem.Reference Then
						.Effects = DragDropEffects.None
						Return
					End If

					.DropTargetAdorner = DropTargetAdorners.Insert


					' Holding Ctrl always copies, even from a locked item. Without Ctrl, a locked
					' item cannot be moved.
					If ((.KeyStates And DragDropKeyStates.ControlKey) = DragDropKeyStates.ControlKey) Then
						.Effects = DragDropEffects.Copy
					ElseIf MyriadLog.IsItemLocked(AltDropItem, True, True) Then
						.Effects = DragDropEffects.None
					Else
						.Effects = DragDropEffects.Move
					End If

					Return

				End If

				Dim Data As Object = .Data
				' GongSolutions data may come wrapped in a DataObject under its own format name.
				' It is unwrapped here so the type checks below see the payload.
				If TypeOf (.Data) Is DataObject AndAlso .Data.GetDataPresent(GongSolutions.Wpf.DragDrop.DragDrop.DataFormat.Name) Then Data = .Data.GetData(GongSolutions.Wpf.DragDrop.DragDrop.DataFormat.Name)

				' A non-empty list of media items, or one media item, is inserted as a copy.
				Dim MediaList As List(Of MediaItemViewModel) = TryCast(Data, List(Of MediaItemViewModel))
				If MediaList IsNot Nothing AndAlso MediaList.Count > 0 Then


					.DropTargetAdorner = DropTargetAdorners.Insert
					.Effects = DragDropEffects.Copy

				ElseIf DbCoreUIShared.GetMediaItemFromObject(Data) IsNot Nothing Then

					.DropTargetAdorner = DropTargetAdorners.Insert
					.Effects = DragDropEffects.Copy
				Else
					dropInfo = Nothing
				End If

			End If

		End With
	End Sub


	''' <summary>
	''' Telerik row reorder uses the same draggable and editable rules as CanStartDrag, but sets
	''' AllowedEffects and leaves the dragged data unchanged.
	''' </summary>
	Public Function RowReorderCanStartDrag(sender As Object, draggedItem As Object, details As DropIndicationDetails, targetCollection As System.Collections.IList, e As DragInitializeEventArgs) As Boolean Implements IRowReorderBehaviorDropHandler.RowReorderCanStartDrag

		If details Is Nothing Then Return False

		Dim LogItem As LogItemViewModel = TryCast(details?.CurrentDraggedItem, LogItemViewModel)
		If LogItem Is Nothing Then Return False
		If DbCoreUIShared.IsLogItemDraggable(LogItem.LogItem) = False Then Return False

		If PlayoutCoreShared.IsLogItemEditable(LogItem.LogItem, _Log, False, True) = True Then
			e.AllowedEffects = DragDropEffects.Move Or DragDropEffects.Copy
		Else
			e.AllowedEffects = DragDropEffects.Copy
		End If

		Return True

	End Function
	Public Sub RowReorderDragOverHandler(sender As Object, draggedItem As Object, details As DropIndicationDetails, targetCollection As System.Collections.IList, e As Telerik.Windows.DragDrop.DragEventArgs) Implements IRowReorderBehaviorDropHandler.RowReorderDragOverHandler

		' Any drag over a row stops border scrolling and counts as user activity.
		ClearLogScrolling()
		UpdateUserLastActive()

		If details Is Nothing Then
			e.Handled = False
			Return
		End If

		Dim Data As AgnosticDragDropData = Nothing
		Try
			Data = New AgnosticDragDropData(sender, details, e)
			AgnosticDragOverHandler(Data)

		Catch ex As Exception

		Finally
			' The null-conditional call keeps the Finally from throwing when the wrapper was never
			' built.
			Data?.SetIntoDragEventArgs(e)
		End Try


	End Sub

	''' <summary>
	''' A Telerik row drop goes through the same drop handling as the other drag paths.
	''' </summary>
	Public Async Sub RowReorderCompleteDrop(sender As Object, draggedItem As Object, details As DropIndicationDetails, targetCollection As System.Collections.IList, e As Telerik.Windows.DragDrop.DragEventArgs) Implements IRowReorderBehaviorDropHandler.RowReorderCompleteDrop
		ClearLogScrolling()
		If details Is Nothing Then Return
		Dim Data As New AgnosticDragDropData(sender, details, e)
		' The drop handling is awaited before the results are written into the Telerik event
		' arguments.
		Await AgnosticDropHandler(Data)
		Data.SetIntoDragEventArgs(e)
	End Sub

	''' <summary>
	''' Returns True for every exception it is given.
	''' </summary>
	Public Function TryCatchOccurredException(ex As Exception) As Boolean Implements IDragSource.TryCatchOccurredException
		Return True
	End Function

	''' <summary>
	''' Declared WithEvents so methods in the class can handle its events with a Handles clause.
	''' </summary>
	Private WithEvents _TilePreferences As LogTilePreferences

End Class
