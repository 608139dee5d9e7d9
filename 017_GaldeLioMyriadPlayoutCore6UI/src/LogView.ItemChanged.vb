' Keeps the view's in-memory list of displayed log items in step with change notifications from
' the log. Depending on the change, it either patches single items in place or falls back to a
' full reload. Every read or edit of the displayed list happens while holding its lock. Awaited
' screen work (a full reload or a rebinding of items) runs only after the lock is released,
' because Await is not allowed inside SyncLock. RefreshDisplayAsync is the shared full-reload
' path: it turns any failure into a False result.
Imports System.Collections.ObjectModel
Imports System.Runtime.CompilerServices
Imports System.Windows.Controls.Primitives
Imports GaldeLio.AttributesCore6
Imports GaldeLio.Common6
Imports GaldeLio.Common6.UI
Imports GaldeLio.Common6.UI.OurControls
Imports GaldeLio.Directory6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadCore6.Splits
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.UI
Imports GaldeLio.MyriadDatabaseCore6.UI.Converters
Imports GaldeLio.MyriadDatabaseCore6.UI.ViewModel
Imports GaldeLio.MyriadMediaEngineCore6.DependencyInjection
Imports GaldeLio.MyriadPlayoutCore6.Admin
Imports GaldeLio.MyriadPlayoutCore6.DependencyInjection
Imports GaldeLio.MyriadPlayoutCore6.UI.DependencyInjection
Imports GaldeLio.MyriadPublicData.Core
Imports GaldeLio.SmoothStream6.DependencyInjection
Imports GaldeLio.SmoothStream6.Qae.ViewModels
Imports GongSolutions.Wpf.DragDrop
Imports Prism.Mvvm
Imports Telerik.Windows

Partial Public Class LogView
	Inherits System.Windows.Controls.UserControl

	''' <summary>
	''' Because this is an Async Sub, the log's raise returns at the first Await, so a later
	''' notification can start handling before an earlier refresh finishes.
	''' </summary>
	Private Async Sub _Log_ItemChangedEvent(ByVal sender As ILog, ByVal e As ILog.LogItemChangedEventArgs) Handles _Log.ItemChangedEvent
		If _CurrentSequenceLogDisplayItems IsNot Nothing Then
			Select Case e.ChangeType
				Case ILog.ItemChangeTypeEnum.ItemInserted
					' Inserts made during a bulk change are not patched in one by one here.
					If _Log.IsBulkChangeActive Then Exit Select
					Dim insertedItem = TryCast(e.Value, LogItem)
					If insertedItem Is Nothing Then Exit Select
					Try
						Dim NeedToRefreshAll = False
						Dim Need2UpdateScreen = False
						SyncLock _CurrentSequenceLogDisplayItemsLock
							' An empty display list gives no first or last sequence to test
							' against, so an insert into an empty view is not shown by this path.
							If _CurrentSequenceLogDisplayItems.Count > 0 Then
								Dim firstItemSequence = insertedItem.ItemSequence

								' Only inserts that fall within the displayed window are handled.
								' For example, with rows 10 to 20 shown, an insert at 15 is placed
								' and an insert at 25 is ignored.
								If firstItemSequence.IsInRange(_CurrentSequenceLogDisplayItems.First.ItemSequence, _CurrentSequenceLogDisplayItems.Last.ItemSequence) Then
									' A sequence that is already displayed is skipped, so a
									' repeated notification does not add a duplicate row.
									If _CurrentSequenceLogDisplayItems.IndexOfItemSequence(insertedItem.ItemSequence) < 0 Then
										' The position is the index of the first displayed item
										' with a higher sequence, and the new item goes in at that
										' index.
										Dim InsertedAfter = _CurrentSequenceLogDisplayItems.Select(Function(existingLogItem, i) New With {.LogItem = existingLogItem, .Index = i}).FirstOrDefault(Function(n) n.LogItem.ItemSequence > insertedItem.ItemSequence)
										' With no higher item there is no anchor for the insert, so
										' the whole view is reloaded instead.
										If InsertedAfter Is Nothing Then
											NeedToRefreshAll = True '2022-08-31 Must be bug where log invalidates but I haven't found why. Fix in release mode - catch item inserted at start of log somewhere other than the front so that it updates.
										Else
											' The new item takes the hour mode of the first later
											' row whose mode is non-empty. For example, inserting
											' 15 before rows 16 (empty) and 17 ("X") gives it "X".
											Dim parentSectionLogItemAfter = _CurrentSequenceLogDisplayItems.Where(Function(x) x.ItemSequence > insertedItem.ItemSequence AndAlso x.ParentSectionHourMode <> "").FirstOrDefault
											If parentSectionLogItemAfter IsNot Nothing Then
												insertedItem.ParentSectionHourMode = parentSectionLogItemAfter.ParentSectionHourMode
											End If
											' Inserting at the index of the first higher row puts
											' the new item just before it, which keeps the list in
											' ascending sequence order.
											_CurrentSequenceLogDisplayItems.Insert(InsertedAfter.Index, insertedItem)
											Need2UpdateScreen = True
										End If
									End If
								End If
							End If
						End SyncLock

						' A full reload takes priority; otherwise only the bound items are reset,
						' keeping the selected index.
						If NeedToRefreshAll Then
							Await RefreshDisplayAsync()
						ElseIf Need2UpdateScreen Then
							Await SetLogViewItemsAsync(PreserveLogViewSelection.PreserveIndex)
						End If
					Catch ex As Exception
					End Try
				' An added group and a resized group both refresh the same fields on every
				' matching row.
				Case ILog.ItemChangeTypeEnum.SplitGroupAdded, ILog.ItemChangeTypeEnum.SplitGroupLengthUpdated
					If TypeOf e.Value Is SplitGroup Then
						Dim group As SplitGroup = DirectCast(e.Value, SplitGroup)
						SyncLock _CurrentSequenceLogDisplayItemsLock
							' The group's items: split group items holding its id (the rows the log updates).
							For Each groupItem In _CurrentSequenceLogDisplayItems.Where(Function(x) x.ItemType = MyriadItemTypes.SplitGroup AndAlso x.LogItemMatchesSplitGroupPredicate(group))
								groupItem.ItemTitle = group.GroupTitle
								groupItem.ActualLength = group.EffectiveLength
								groupItem.Information(LogItemInformationEnum.SplitMinDuration) = group.ShortestLength.TotalSeconds
								groupItem.Information(LogItemInformationEnum.SplitMaxDuration) = group.LongestLength.TotalSeconds
								' A positive effective length clears Compilable and sets Split,
								' and zero does the reverse. All other status flags are kept; for
								' example, a 0-second group ends up Compilable.
								groupItem.ItemStatus = If(group.EffectiveLength.TotalSeconds > 0, ((groupItem.ItemStatus) And Not LogItemStatusEnum.Compilable) Or LogItemStatusEnum.Split, ((groupItem.ItemStatus) And Not LogItemStatusEnum.Split) Or LogItemStatusEnum.Compilable)
							Next
						End SyncLock
					End If
				Case ILog.ItemChangeTypeEnum.LogCleared
					Await RefreshDisplayAsync()
				Case Else
					'Drill-down to the LogItem.
					Dim changedItem As LogItem
					Dim NeedToRefreshAll = False
					SyncLock _CurrentSequenceLogDisplayItemsLock
						' Other changes are matched to a displayed row by the reference held in
						' the event's sequence.
						changedItem = _CurrentSequenceLogDisplayItems.ItemByReference(e.ItemSequence.Reference)
						If changedItem Is Nothing Then 'Our collection did not have the item.
							' A move or update of an item that is not displayed still forces a
							' reload when its new sequence lands inside the displayed window, so
							' the item can appear.
							If (e.ChangeType = ILog.ItemChangeTypeEnum.ItemMoved OrElse e.ChangeType = ILog.ItemChangeTypeEnum.LogItemsUpdated) AndAlso TypeOf e.Value Is LogItemSequence Then
								Dim valueLogItemSequence As LogItemSequence = DirectCast(e.Value, LogItemSequence)
								If _CurrentSequenceLogDisplayItems.Count >= 1 AndAlso valueLogItemSequence.IsInRange(_CurrentSequenceLogDisplayItems.First.ItemSequence, _CurrentSequenceLogDisplayItems.Last.ItemSequence) Then
									NeedToRefreshAll = True
								End If
							End If
							' Exit Select from inside SyncLock still releases the lock, since
							' SyncLock behaves as Try/Finally.
							If Not NeedToRefreshAll Then Exit Select
						End If
					End SyncLock
					If NeedToRefreshAll Then
						Await RefreshDisplayAsync()
						Exit Select
					End If
					'Do the property change.
					Select Case e.ChangeType
						Case ILog.ItemChangeTypeEnum.ChainTypeChanged
							changedItem.ChainType = e.Value
						Case ILog.ItemChangeTypeEnum.UnPlayed
							changedItem.ItemStatus = changedItem.ItemStatus And Not LogItemStatusEnum.Played
						Case ILog.ItemChangeTypeEnum.Played
							changedItem.ItemStatus = changedItem.ItemStatus Or LogItemStatusEnum.Played
						Case ILog.ItemChangeTypeEnum.PlayingStateChanged
							Dim lipse As LogItemPlayingStateEnum
							' If e.Value does not parse, the playing state is left as it was, but
							' the command's CanExecute is still re-evaluated.
							If System.Enum.TryParse(Of LogItemPlayingStateEnum)(e.Value, lipse) Then
								changedItem.PlayingState = lipse
							End If
							ChangeHighlitItemChainTypeCommand.RaiseCanExecuteChanged()
						Case ILog.ItemChangeTypeEnum.FailureCodeChanged
							Dim lipfcf As LogItemFailureCodeFlags
							If System.Enum.TryParse(Of LogItemFailureCodeFlags)(e.Value, lipfcf) Then
								changedItem.FailureCode = lipfcf
							End If
						Case ILog.ItemChangeTypeEnum.PlayedValuesChanged 'Played Date, Played Length.
							Dim li = TryCast(e.Value, LogItem)
							If li Is Nothing Then Exit Select
							changedItem.PlayedDateTime = li.PlayedDateTime
							changedItem.PlayedLength = li.PlayedLength
							changedItem.PlayedLocation = li.PlayedLocation
						Case ILog.ItemChangeTypeEnum.EstimatedStartedDateTimeChanged
							If TypeOf e.Value Is DateTime Then
								' The start time is stored as UTC. When the event carries a
								' status, it replaces the whole item status.
								changedItem.EstimatedStartDateTimeUtc = DirectCast(e.Value, DateTime).ToUniversalTime
								If e.ItemStatus.HasValue Then changedItem.ItemStatus = e.ItemStatus.Value
							End If
						Case ILog.ItemChangeTypeEnum.ActualLengthChanged
							If TypeOf e.Value Is TimeSpan Then
								changedItem.ActualLength = DirectCast(e.Value, TimeSpan)
							End If
						Case ILog.ItemChangeTypeEnum.SplitBreakValuesChanged
							If TypeOf e.Value Is SplitBreak Then
								Dim breakValues = DirectCast(e.Value, SplitBreak)
								changedItem.ActualLength = breakValues.EffectiveLength
								changedItem.Information(LogItemInformationEnum.SplitMinDuration) = breakValues.ShortestLength.TotalSeconds
								changedItem.Information(LogItemInformationEnum.SplitMaxDuration) = breakValues.LongestLength.TotalSeconds
								' Unlike the split-group path, this replaces the entire status
								' with a single flag instead of toggling one flag.
								changedItem.ItemStatus = If(breakValues.EffectiveLength.TotalSeconds > 0, LogItemStatusEnum.Split, LogItemStatusEnum.Compilable)
							End If
						Case ILog.ItemChangeTypeEnum.EstimationOverridden
							' DirectCast yields Nothing for a Nothing value and throws for any
							' other non-LogItem value.
							Dim logItemEstimationParent = DirectCast(e.Value, LogItem)
							If logItemEstimationParent IsNot Nothing Then
								' The view model is looked up among the visible items. Both the
								' view model and the matching display-list entry are switched to
								' the new parent item, and the view model is then reloaded from
								' the database.
								Dim logItemQaeEstimationChild = _VisibleLogViewItems.ItemByReference(logItemEstimationParent.Reference)
								If logItemQaeEstimationChild IsNot Nothing Then
									logItemQaeEstimationChild.LogItem = logItemEstimationParent
									DbCoreShared.SetLogItemViewModelFromDatabase(logItemQaeEstimationChild, _MyriadDatabaseBasic, _AttributesStationId)
									SyncLock _CurrentSequenceLogDisplayItemsLock
										Dim index = _CurrentSequenceLogDisplayItems.IndexOfReference(logItemEstimationParent.Reference)
										If index >= 0 Then _CurrentSequenceLogDisplayItems(index) = logItemEstimationParent
									End SyncLock
									' The remembered selection sequence is reset before the
									' highlight change is raised.
									_LastSelectedItemSequence = New LogItemSequence
									_VisibleLogViewItems?.TriggerHighlitItemChanged()
								End If
							End If
						Case ILog.ItemChangeTypeEnum.ItemDeleted, ILog.ItemChangeTypeEnum.ItemMoved, ILog.ItemChangeTypeEnum.LogItemsUpdated, ILog.ItemChangeTypeEnum.ItemReplaced, ILog.ItemChangeTypeEnum.ItemsReordered
							' Structural changes reload the whole view, but not while a bulk
							' change is active.
							If Not _Log.IsBulkChangeActive Then
								Await RefreshDisplayAsync()
							End If
					End Select
					' Raised after any change to an item found in the list, even when no inner
					' case matched. It is not raised when the item was missing or a reload already
					' ran above.
					NotifyPropertyChanged(NameOf(GapTimeText))
			End Select
		End If
	End Sub

	''' <summary>
	''' Both branches make the same reload call, keeping the selected index; advanced mode also
	''' shows a wait cursor for its duration. Any exception returns False. The Finally block
	''' disposes the cursor and logs the method exit on every path.
	''' </summary>
	Private Async Function RefreshDisplayAsync() As Task(Of Boolean)
		___BRDebug.EnterMethod2(DebugMode.Display, String.Format("StationId: {0}", StationId))
		Dim busyCursor As WaitCursor = Nothing
		Try
			If AdvancedLogDisplayMode Then
				busyCursor = New WaitCursor
				Return Await ReadAndUpdateLogDisplayAsync(PreserveLogViewSelection.PreserveIndex, True, RestartNotificationEnum.Delayed, False)
			Else
				Return Await ReadAndUpdateLogDisplayAsync(PreserveLogViewSelection.PreserveIndex, True, RestartNotificationEnum.Delayed, False)
			End If
		Catch ex As Exception
			Return False
		Finally
			If busyCursor IsNot Nothing Then
				busyCursor.Dispose()
			End If
			___BRDebug.ExitMethod2(DebugMode.Display, String.Format("StationId: {0}", StationId))
		End Try
	End Function

End Class
