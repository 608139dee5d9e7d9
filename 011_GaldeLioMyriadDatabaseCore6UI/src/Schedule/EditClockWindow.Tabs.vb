' Drives the tab pages of the clock editor window around the loaded Clock and the list of item
' view models shown for it. New items go into the model's ClockItems and the displayed
' ClockItemViews at the same index, so the two lists stay aligned. Property setters raise change
' notifications only when the value differs. The rules-related setters also push the value into
' the clock and start recalculation of weightings and start times. Drags may start only from the
' filters tree. The item list accepts reorders of its own rows, filters, clocks other than the one
' being edited, station rules, media items and packets. The simulcast and start hook editors work
' on a copy or a serialized form and write back to the clock settings only when the editor reports
' success.
Option Strict On
Option Explicit On
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Threading
Imports GaldeLio.Common6.UI
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.Schedule
Imports GaldeLio.MyriadDatabaseCore6.Schedule.Rules
Imports GaldeLio.MyriadDatabaseCore6.UI.My.Resources
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadPublicData.CommonExtensions
Imports Prism.Commands
Imports Telerik.Windows.Controls

Namespace Schedule
	Partial Public Class EditClockWindow
		Inherits System.Windows.Window
		Implements INotifyPropertyChanged, GongSolutions.Wpf.DragDrop.IDragSource, GongSolutions.Wpf.DragDrop.IDropTarget

		''' <summary>
		''' Builds a link item with the window's default chain type. It goes before the selected
		''' row, or at the end when nothing is selected. A Nothing from GetNewLogItem leaves both
		''' lists unchanged.
		''' </summary>
		Private Sub NewClockItemCommandBinding_OnExecuted(sender As Object, e As Input.ExecutedRoutedEventArgs)
			Dim newItem As LogItem = Clock.GetNewLogItem(MyriadItemTypes.Link, _DefaultChainType, _MyriadDatabase)

			If newItem IsNot Nothing Then
				If (Not ClockItemsListView.SelectedIndex.Equals(-1)) Then
					' The model list and the view list get the same index, so row n in one still
					' matches row n in the other. For example, with row 3 selected the new item
					' becomes row 3 in both lists and the old row 3 moves to 4. Inserting into
					' only one list would put every later row out of step.
					Clock.ClockItems.Insert(ClockItemsListView.SelectedIndex, newItem)
					ClockItemViews.Insert(ClockItemsListView.SelectedIndex, GetNewClockItemViewModel(newItem))
				Else
					Clock.ClockItems.Add(newItem)
					ClockItemViews.Add(GetNewClockItemViewModel(newItem))
				End If
			End If
		End Sub


		''' <summary>
		''' An exception while reading the selection is swallowed, so CanExecute keeps its default
		''' of False instead of the exception propagating.
		''' </summary>
		Private Sub OpenClockItemCommandBinding_OnCanExecute(sender As Object, e As Input.CanExecuteRoutedEventArgs)
			Try
				e.CanExecute = (ClockItemsListView.SelectedItems.Count > 0)
			Catch ex As Exception
			End Try
		End Sub

		Private Sub OpenClockItemCommandBinding_OnExecuted(sender As Object, e As Input.ExecutedRoutedEventArgs)
			Try
				If ClockItemsListView.SelectedItem IsNot Nothing Then
					Dim ClockItemView = ClockItemsListView.SelectedItem
					' Narrows the selection to the single focused row, so the edit command acts on
					' one item even when several rows were selected.
					ClockItemsListView.SelectedItems.Clear()
					ClockItemsListView.SelectedItems.Add(ClockItemView)
					' Goes through the same command object used elsewhere for editing, so its type
					' checks in CanExecuteEditClockItem are not repeated here. Any exception is
					' swallowed.
					EditClockItemCommand.Execute(DirectCast(ClockItemView, ClockItemViewModel))
				End If
			Catch ex As Exception
			End Try
		End Sub

#Region "Display by day"

		Public Property AdvancedClockDuration As TimeSpan
			Get
				Return _AdvancedClockDuration
			End Get
			Set(value As TimeSpan)
				If (Not _AdvancedClockDuration.Equals(value)) Then
					_AdvancedClockDuration = value
					NotifyPropertyChanged(NameOf(AdvancedClockDuration))
				End If
			End Set
		End Property

		''' <summary>
		''' Counts Link items, and only for rotation clocks. With no clock, or any other clock type,
		''' the result is 0. For example, a rotation clock with 12 links and 4 comments gives 12.
		''' The property raises no change notification in this file.
		''' </summary>
		Public ReadOnly Property NumberSongs As Integer
			Get
				If Clock Is Nothing Then Return 0
				If Clock.ClockType <> ClockInfo.ClockTypeEnum.Rotation Then Return 0

				Return Clock.ClockItems.Where(Function(i) i.ItemType = MyriadItemTypes.Link).Count
			End Get
		End Property

#End Region

#Region "Tabs"
		Public ReadOnly Property AllItemsTree As FilterTreeRoot
			Get
				Return _AllItemsTree
			End Get
		End Property

		Public ReadOnly Property RemoveClockItemCommand As DelegateCommand(Of ClockItemViewModel)
			Get
				Return _RemoveClockItemCommand
			End Get
		End Property

		''' <summary>
		''' Any non-null row may be removed; the item type is not checked.
		''' </summary>
		Private Function CanExecuteRemoveClockItem(item As ClockItemViewModel) As Boolean
			Return item IsNot Nothing
		End Function


		Public ReadOnly Property ChangeClockItemChainTypeCommand As DelegateCommand(Of ClockItemViewModel)
			Get
				Return _ChangeClockItemChainTypeCommand
			End Get
		End Property

		Private Function CanExecuteChangeClockItemChainType(item As ClockItemViewModel) As Boolean
			Return item IsNot Nothing
		End Function

		''' <summary>
		''' Sweepable item types cycle Walk to Sweep to Segue and back to Walk. Other types toggle
		''' between Walk and Segue. Items without a log item or a chain type are left untouched. On
		''' a sweepable item, a chain type outside those three stays as it is.
		''' </summary>
		Private Sub ExecuteChangeClockItemChainType(item As ClockItemViewModel)
			If item.LogItem IsNot Nothing AndAlso item.HasChainType Then
				If MediaEngCoreShared.IsMyriadTypeSweepable(item.LogItem.ItemType) Then
					Select Case item.LogItem.ChainType
						Case LogItemChainTypeEnum.Walk
							item.LogItem.ChainType = LogItemChainTypeEnum.Sweep

						Case LogItemChainTypeEnum.Sweep
							item.LogItem.ChainType = LogItemChainTypeEnum.Segue

						Case LogItemChainTypeEnum.Segue
							item.LogItem.ChainType = LogItemChainTypeEnum.Walk

					End Select
				Else
					' Any value other than Walk, Sweep included, becomes Walk. A non-sweepable
					' item that somehow holds Sweep therefore returns to Walk on the first click.
					Dim NewChainType As LogItemChainTypeEnum = If(item.LogItem.ChainType = LogItemChainTypeEnum.Walk, LogItemChainTypeEnum.Segue, LogItemChainTypeEnum.Walk)
					item.LogItem.ChainType = NewChainType
				End If

			End If
		End Sub

		Public ReadOnly Property EditClockItemCommand As DelegateCommand(Of ClockItemViewModel)
			Get
				Return _EditClockItemCommand
			End Get
		End Property

		''' <summary>
		''' Decides per item type whether the edit command is offered. The instruction, comment,
		''' marker, VTR, placeholder, tracklist boundary and link types are always editable. Voice
		''' links depend on their kind, and every other type, like a null item, returns False.
		''' </summary>
		Private Function CanExecuteEditClockItem(item As ClockItemViewModel) As Boolean
			If item Is Nothing Then Return False
			Select Case item.ItemType
				Case MyriadItemTypes.Instruction, MyriadItemTypes.Comment, MyriadItemTypes.MarkerList, MyriadItemTypes.MarkerInstruction
					Return True

				Case MyriadItemTypes.VtrInstruction, MyriadItemTypes.NetVtrInstruction
					Return True

				Case MyriadItemTypes.Placeholder
					Return True

				Case MyriadItemTypes.UiTracklistPlaceholder, MyriadItemTypes.UiTracklistSegmentPlaceholder, MyriadItemTypes.UiTracklistStingPlaceholder, MyriadItemTypes.Link
					Return True

				Case MyriadItemTypes.VoiceLink
					' An AI voice link can be edited only when the station has an AI voice source
					' configured. Any other voice link can be edited only when it is a
					' placeholder.
					If item.IsAiVoiceLink Then
						Return StationSettings.AiVoiceLink.HasVoiceSource
					Else
						Return item.IsVoiceLinkPlaceholder
					End If

				Case MyriadItemTypes.TracklistSegmentEndPlaceholder
					Return True


				Case MyriadItemTypes.UiTracklistStart
					Return True

				Case MyriadItemTypes.UiTracklistEnd
					Return True

				Case MyriadItemTypes.TracklistSegmentStartPlaceholder
					Return True

				Case MyriadItemTypes.UiTracklistSegmentEnd
					Return True

				Case MyriadItemTypes.UiTracklistSegmentStart
					Return True

				Case Else
					Return False

			End Select
		End Function

#End Region


#Region "All Users"


		Public Property AllUsers As List(Of Directory6.Contact)
			Get
				Return _AllUsers
			End Get
			Set(value As List(Of Directory6.Contact))
				' List.Equals compares references, so assigning a new list with the same contents
				' still notifies. A current value of Nothing always takes the assignment and
				' notifies, even when the new value is also Nothing.
				If _AllUsers Is Nothing OrElse (Not _AllUsers.Equals(value)) Then
					_AllUsers = value
					NotifyPropertyChanged(NameOf(AllUsers))
				End If
			End Set
		End Property

		Public Property SelectedPresenters As ObjectModel.ObservableCollection(Of Directory6.Contact)
			Get
				' Created on first read, so bindings and callers never receive Nothing from the
				' getter.
				If _SelectedPresenters Is Nothing Then
					_SelectedPresenters = New ObjectModel.ObservableCollection(Of Directory6.Contact)
				End If
				Return _SelectedPresenters
			End Get
			Set(value As ObjectModel.ObservableCollection(Of Directory6.Contact))
				If _SelectedPresenters Is Nothing OrElse (Not _SelectedPresenters.Equals(value)) Then
					_SelectedPresenters = value
					NotifyPropertyChanged(NameOf(SelectedPresenters))
				End If
			End Set
		End Property


		''' <summary>
		''' Nothing happens here because the drag data and effect are already set in CanStartDrag.
		''' </summary>
		Public Sub StartDrag(dragInfo As GongSolutions.Wpf.DragDrop.IDragInfo) Implements GongSolutions.Wpf.DragDrop.IDragSource.StartDrag
		End Sub

		''' <summary>
		''' When the pointer is on a tree view item, the data carried is the tree's selected item,
		''' not the item under the pointer. That happens only when the tree is FiltersTree. Any
		''' other source must be a FilterItemBase whose visual source is FiltersTree; everything
		''' else is refused.
		''' </summary>
		Public Function CanStartDrag(dragInfo As GongSolutions.Wpf.DragDrop.IDragInfo) As Boolean Implements GongSolutions.Wpf.DragDrop.IDragSource.CanStartDrag
			If TypeOf dragInfo.SourceItem Is RadTreeViewItem Then
				' If the item's Parent is not a RadTreeView, the cast yields Nothing and the drag
				' is refused.
				Dim SourceTreeView = TryCast(TryCast(dragInfo.SourceItem, RadTreeViewItem).Parent, RadTreeView)
				If SourceTreeView Is Nothing Then
					dragInfo.Effects = DragDropEffects.None
					Return False
				End If
				' The selected item becomes the drag data, so a selection that is not a filter
				' must refuse the drag.
				If (Not TypeOf SourceTreeView.SelectedItem Is FilterItemBase) Then
					dragInfo.Effects = DragDropEffects.None
					Return False
				End If
				If SourceTreeView Is FiltersTree Then
					dragInfo.Effects = DragDropEffects.Copy
					dragInfo.Data = SourceTreeView.SelectedItem
					Return True
				End If
			ElseIf Not TypeOf dragInfo.SourceItem Is FilterItemBase Then
				dragInfo.Effects = DragDropEffects.None
				Return False
			End If
			If dragInfo.VisualSource Is FiltersTree Then
				dragInfo.Effects = DragDropEffects.Copy
				dragInfo.Data = dragInfo.SourceItem

				Return True
			End If

			Return False
		End Function


		Public Sub Dropped(dropInfo As GongSolutions.Wpf.DragDrop.IDropInfo) Implements GongSolutions.Wpf.DragDrop.IDragSource.Dropped
		End Sub

		Public Sub DragCancelled() Implements GongSolutions.Wpf.DragDrop.IDragSource.DragCancelled
		End Sub

		''' <summary>
		''' Returning True tells the drag-drop library to catch exceptions raised during the
		''' operation instead of letting them escape.
		''' </summary>
		Public Function TryCatchOccurredException(exception As Exception) As Boolean Implements GongSolutions.Wpf.DragDrop.IDragSource.TryCatchOccurredException
			Return True
		End Function


		''' <summary>
		''' The order of the checks matters. Reordering rows inside the list is handled first and
		''' accepts only view models: Ctrl gives a copy, otherwise a move. A filter clock or a clock
		''' that refers to the clock being edited is refused, so a clock cannot be dropped into
		''' itself. Data matching none of the branches gets no adorner or effect set here.
		''' </summary>
		Private Sub DragOver(dropInfo As GongSolutions.Wpf.DragDrop.IDropInfo) Implements GongSolutions.Wpf.DragDrop.IDropTarget.DragOver
			With dropInfo
				If .VisualTarget Is ClockItemsListView AndAlso .DragInfo IsNot Nothing AndAlso .DragInfo.VisualSource Is ClockItemsListView Then
					If TypeOf .DragInfo.Data IsNot ClockItemViewModel Then
						.Effects = DragDropEffects.None
						Return
					End If
					.DropTargetAdorner = GongSolutions.Wpf.DragDrop.DropTargetAdorners.Insert
					If dropInfo.KeyStates.HasFlag(DragDropKeyStates.ControlKey) Then
						dropInfo.Effects = DragDropEffects.Copy
					Else
						dropInfo.Effects = DragDropEffects.Move
					End If
					Return
				ElseIf TypeOf .Data Is FilterClockInfo Then

					Dim LeftItem = TryCast(.Data, FilterClockInfo)
					If LeftItem IsNot Nothing Then
						' This check matches by ClockReference. A FilterClockInfo for a different
						' clock falls through to the type checks below.
						If LeftItem.ClockInfo.ClockReference = Clock.ClockReference Then
							.Effects = DragDropEffects.None
							Return
						End If
					End If

				End If

				' Station rules are tested before the general FilterItemBase branch, so they
				' always get the copy effect through this path.
				If TypeOf .Data Is FilterStationRulesInfo Then

					If TypeOf .Data Is FilterStationRulesInfo Then
						.DropTargetAdorner = GongSolutions.Wpf.DragDrop.DropTargetAdorners.Insert
						.Effects = DragDropEffects.Copy
						Return
					End If
				ElseIf TypeOf .Data Is FilterItemBase Then
					.DropTargetAdorner = GongSolutions.Wpf.DragDrop.DropTargetAdorners.Insert
					.Effects = DragDropEffects.Copy
					Return

				ElseIf TypeOf .Data Is Clock Then
					If DirectCast(.Data, Clock).ClockReference = Clock.ClockReference Then
						.Effects = DragDropEffects.None
						Return
					End If
					.DropTargetAdorner = GongSolutions.Wpf.DragDrop.DropTargetAdorners.Insert
					.Effects = DragDropEffects.Copy
					Return
				ElseIf TypeOf .Data Is ClockInfo Then
					If DirectCast(.Data, ClockInfo).ClockReference = Clock.ClockReference Then
						.Effects = DragDropEffects.None
						Return
					End If
					.DropTargetAdorner = GongSolutions.Wpf.DragDrop.DropTargetAdorners.Insert
					.Effects = DragDropEffects.Copy
					Return
				ElseIf DbCoreUIShared.GetMediaItemFromObject(.Data) IsNot Nothing Then
					.DropTargetAdorner = GongSolutions.Wpf.DragDrop.DropTargetAdorners.Insert
					.Effects = DragDropEffects.Copy
					Return
				ElseIf DbCoreUIShared.GetMediaPacketFromObject(.Data) IsNot Nothing Then
					.DropTargetAdorner = GongSolutions.Wpf.DragDrop.DropTargetAdorners.Insert
					.Effects = DragDropEffects.Copy
					Return

				End If
			End With
		End Sub


		Public Sub DragDropOperationFinished(operationResult As System.Windows.DragDropEffects, dragInfo As GongSolutions.Wpf.DragDrop.IDragInfo) Implements GongSolutions.Wpf.DragDrop.IDragSource.DragDropOperationFinished
		End Sub
#End Region

#Region "Rules Tab"

		Public Property AllStationRules As List(Of StationRulesInformation)
			Get
				Return _AllStationRules
			End Get
			Set(value As List(Of StationRulesInformation))
				If _AllStationRules Is Nothing OrElse (Not _AllStationRules.Equals(value)) Then
					_AllStationRules = value
					NotifyPropertyChanged(NameOf(AllStationRules))
				End If
			End Set
		End Property

		''' <summary>
		''' When a clock is loaded, the flag is also written to its OverrideStationRules setting.
		''' The weightings display and the item start times are then refreshed. With no clock
		''' loaded, only the field and the notification change.
		''' </summary>
		Public Property UsePerClockRules As Boolean
			Get
				Return _UsePerClockRules
			End Get
			Set(value As Boolean)
				If (Not _UsePerClockRules.Equals(value)) Then
					_UsePerClockRules = value

					If _Clock IsNot Nothing Then
						_Clock.Settings.OverrideStationRules = _UsePerClockRules
						UpdateCategoryWeightingsDisplay()
						UpdateClockItemsStartTimesAsync()
					End If
					NotifyPropertyChanged(NameOf(UsePerClockRules))
				End If
			End Set
		End Property


		''' <summary>
		''' The new reference is stored on the clock when one is loaded, and the selected rules are
		''' then reloaded for it. This happens before listeners are notified of the change.
		''' </summary>
		Public Property StationRulesReference As Integer
			Get
				Return _StationRulesReference
			End Get
			Set(value As Integer)
				If (Not _StationRulesReference.Equals(value)) Then
					_StationRulesReference = value
					If _Clock IsNot Nothing Then
						_Clock.StationRulesReference = _StationRulesReference
					End If

					UpdateSelectedStationRulesAsync(True)

					NotifyPropertyChanged(NameOf(StationRulesReference))
				End If
			End Set

		End Property


		Public Property SelectedStationRules As StationRules
			Get
				Return _SelectedStationRules
			End Get
			Set(value As StationRules)
				' After a change, both station-rules commands re-query their can-execute state,
				' because editing depends on the selected rules.
				If _SelectedStationRules Is Nothing OrElse (Not _SelectedStationRules.Equals(value)) Then
					_SelectedStationRules = value
					NotifyPropertyChanged(NameOf(SelectedStationRules))
					EditSelectedStationRulesCommand.RaiseCanExecuteChanged()
					CreateNewStationRulesCommand.RaiseCanExecuteChanged()
				End If
			End Set
		End Property

		Public ReadOnly Property RefreshStationRulesCommand As DelegateCommand
			Get
				Return _RefreshStationRulesCommand
			End Get
		End Property


		Public ReadOnly Property EditSelectedStationRulesCommand As DelegateCommand
			Get
				Return _EditSelectedStationRulesCommand
			End Get
		End Property

		''' <summary>
		''' Editing needs the app callback and a selected rules set whose reference is positive. A
		''' rules set with a reference of zero or below can't be opened for editing.
		''' </summary>
		Private Function CanEditSelectedStationRules() As Boolean
			Return _AppCallback IsNot Nothing AndAlso _SelectedStationRules IsNot Nothing AndAlso _SelectedStationRules.RulesReference > 0
		End Function

		Private Sub EditSelectedStationRules()
			_AppCallback.EditItem(Me, New IViewTileEditable.EditScheduleElementEventArgs(_SelectedStationRules))
		End Sub

		Public ReadOnly Property CreateNewStationRulesCommand As DelegateCommand
			Get
				Return _CreateNewStationRulesCommand
			End Get
		End Property
		Private Function CanCreateNewStationRules() As Boolean
			Return _AppCallback IsNot Nothing
		End Function
		''' <summary>
		''' Asks storage for a new rules set and seeds it from the clock. The name comes from the
		''' BasedOnValueText resource with the clock name filled in. It then hands the set to the
		''' app callback for editing; nothing is saved in this method. Categories that the new set
		''' does not contain are skipped.
		''' </summary>
		Private Sub CreateNewStationRules()
			Dim NewRules = _MyriadDatabase.ScheduleStorage.GetNewStationRules(_AttributesStationId, _SchedulePlusFeaturesEnabled, True)

			If NewRules IsNot Nothing Then

				With NewRules
					.RulesName = String.Format(GeneralResources.BasedOnValueText, Clock.ClockName)

					' Only weightings of categories already present in the new set's criteria are
					' copied; other categories in the clock are ignored.
					For Each CategorySetting In _Clock.Settings.SongCategoryWeightings
						If .Settings.SongCategoryCriteria.ContainsKey(CategorySetting.ItemCategory) Then
							.Settings.SongCategoryCriteria(CategorySetting.ItemCategory).Weighting = CategorySetting.Weighting
						End If
					Next
					For Each CategorySetting In _Clock.Settings.LinkCategoryWeightings
						If .Settings.LinkCategoryCriteria.ContainsKey(CategorySetting.ItemCategory) Then
							.Settings.LinkCategoryCriteria(CategorySetting.ItemCategory).Weighting = CategorySetting.Weighting
						End If
					Next

					' Only categories marked as overriding the default rules are copied. The
					' others keep the defaults the new set came with.
					For Each CategorySetting In _Clock.SongCategoryRules
						If CategorySetting.Value.OverrideDefaultRules AndAlso .SongCategoriesRuleSet.ContainsKey(CategorySetting.Key) Then
							Dim RS = .SongCategoriesRuleSet(CategorySetting.Key)
							' The existing rules are cleared and copies are added, so the new set
							' holds exactly the clock's rules and shares no rule objects with it.
							' For example, a clock overriding song category A with two rules
							' leaves A's rule set in the new rules holding just those two copies.
							RS.Rules.Clear()

							For Each rule In CategorySetting.Value.Rules
								RS.Rules.Add(rule.GetCopy())
							Next
						End If
					Next

					For Each CategorySetting In _Clock.LinkCategoryRules
						If CategorySetting.Value.OverrideDefaultRules AndAlso .LinkCategoriesRuleSet.ContainsKey(CategorySetting.Key) Then
							Dim RS = .LinkCategoriesRuleSet(CategorySetting.Key)
							RS.Rules.Clear()

							For Each rule In CategorySetting.Value.Rules
								RS.Rules.Add(rule.GetCopy())
							Next
						End If
					Next
				End With
				_AppCallback.EditItem(Me, New IViewTileEditable.EditScheduleElementEventArgs(NewRules))
			End If

		End Sub

#End Region

#Region "Weighter Tab"

		Public ReadOnly Property EditRulesCommand As DelegateCommand(Of CategorySettings)
			Get
				Return _EditRulesCommand
			End Get
		End Property

		''' <summary>
		''' Always True, even for a Nothing argument.
		''' </summary>
		Private Function CanExecuteEditRules(item As CategorySettings) As Boolean
			Return True
		End Function

		''' <summary>
		''' The weightings display is refreshed at once. The start-time recalculation goes through
		''' the delayed request rather than being run directly, so a burst of slider movements can
		''' be handled together.
		''' </summary>
		Private Sub WeighterSlider_ValueChanged(sender As Object, e As RoutedPropertyChangedEventArgs(Of Double))

			UpdateCategoryWeightingsDisplay()
			RequestUpdateStartTimesAfterDelayAsync()
		End Sub

#End Region

#Region "Miscellaneous Tab"
		Private Sub EditSimulcastSettingsButton_Click(sender As Object, e As RoutedEventArgs) Handles EditSimulcastSettingsButton.Click
			' The editor works on a clone, so the clock's settings stay unchanged until the dialog
			' is confirmed. If the clone has no file path, a clone of the station's main log
			' location is used instead, keeping the clock's own import-enabled flag.
			Dim l_SpecialLocation As LogFilesLocation = DirectCast(GaldeLio.Common6.UI.CloneObject.CloneEx(Of LogFilesLocation)(Clock.Settings.SimulcastLogFilesLocation), LogFilesLocation)
			If (Not l_SpecialLocation.HasFilePath) Then
				l_SpecialLocation = DirectCast(GaldeLio.Common6.UI.CloneObject.CloneEx(Of LogFilesLocation)(Me.StationSettings.MainLogs), LogFilesLocation)
				l_SpecialLocation.IsImportEnabled = Clock.Settings.SimulcastLogFilesLocation.IsImportEnabled
			End If
			Dim l_win As New EditClockSimulcastSettingsWindow(MyriadDatabase, l_SpecialLocation) With {
				.Owner = Me
			}
			' ShowDialog returns a nullable Boolean. Only True writes the edited location back;
			' False or Nothing discards it.
			If l_win.ShowDialog() Then Clock.Settings.SimulcastLogFilesLocation = l_win.Location
		End Sub

		Private Async Sub EditStartAutoHook_Click(sender As Object, e As RoutedEventArgs) Handles EditStartAutoHook.Click
			' The start hook is edited as the auto-hook line the clock puts first in the hour, carrying
			' its settings as JSON in the first information string, as Clock builds it.
			Dim autoHookItem As New LogItem With {.ItemType = MyriadItemTypes.AutoHook}
			' The settings make a round trip through JSON. They are serialized into the temporary
			' item, the editor edits that string in place, and they are deserialized back only
			' when the editor returns True.
			autoHookItem.InformationString(1) = Newtonsoft.Json.JsonConvert.SerializeObject(Clock.Settings.StartAutoHook)
			If Await DbCoreUIShared.EditAutoHookAsync(Me, _MyriadDatabase, Station.StationId, Nothing, autoHookItem, False, _AppCallback) Then
				Clock.Settings.StartAutoHook = Newtonsoft.Json.JsonConvert.DeserializeObject(Of AutoHookParams)(autoHookItem.InformationString(1))
			End If
		End Sub

#End Region

	End Class
End Namespace
