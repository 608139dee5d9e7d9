' Part of the LogView class covering tile preferences, the log's selection state and the clipboard
' commands. Selection is held two ways: in advanced display mode the grid's selected items are
' used, while in classic mode a start and end item sequence bound a range. Changing a bound or
' clearing the selection raises CanExecuteChanged on the commands that depend on it, so their
' buttons re-evaluate. Copy gathers the selected items, refuses any set containing an hour start
' marker, prepares each item, puts them on the shared clipboard and then clears the selection. Cut
' availability is decided by IsSelectionFullyEditable, which applies the same-hour, non-empty,
' no-hour-start and editability checks.
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Controls
Imports GaldeLio.Common6
Imports GaldeLio.HardCoreClient6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.UI
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadMediaEngineCore6.UI
Imports GaldeLio.Localisation
Imports GaldeLio.MyriadPlayoutCore6.UI.My.Resources
Imports GongSolutions.Wpf.DragDrop
Imports Newtonsoft.Json
Imports Prism.Commands
Imports Telerik.Windows.Controls
Imports Xceed.Wpf.Toolkit


Partial Public Class LogView

#Region " Tile Implementation"

#Region " Properties"

	''' <summary>
	''' The log whose items are read for copying and checked for editability. It is declared
	''' WithEvents, so its events can be handled in this class.
	''' </summary>
	Private WithEvents _Log As ILog

	''' <summary>
	''' Backing field, declared WithEvents so the collection's events can be handled.
	''' </summary>
	Private WithEvents _VisibleLogViewItems As LogViewItems

	''' <summary>
	''' The items the log list shows; Nothing while no log is displayed.
	''' </summary>
	Public Property VisibleLogViewItems As LogViewItems
		Get
			Return _VisibleLogViewItems
		End Get
		Set(value As LogViewItems)
			' Reference comparison, so assigning the same instance raises no change notification.
			If _VisibleLogViewItems IsNot value Then
				_VisibleLogViewItems = value
				NotifyPropertyChanged(NameOf(VisibleLogViewItems))
			End If
		End Set
	End Property

#End Region  'Properties to maintain state

#Region " Event Handlers"

	''' <summary>
	''' Acts only in advanced mode with items shown. A change to any one of the four colour
	''' preferences copies all four flags onto every visible item view model. Other property names
	''' are ignored.
	''' </summary>
	Private Sub _TilePreferences_PropertyChanged(ByVal sender As Object, ByVal e As PropertyChangedEventArgs) Handles _TilePreferences.PropertyChanged
		If _TilePreferences IsNot Nothing Then
			If _VisibleLogViewItems IsNot Nothing Then
				If AdvancedLogDisplayMode Then
					Select Case e.PropertyName
						Case NameOf(_TilePreferences.FillEntireItemWithColor), NameOf(_TilePreferences.UseItemColor), NameOf(_TilePreferences.UseCustomColors), NameOf(_TilePreferences.UseCategoryColors)
							'	color changed
							For Each Item As LogItemViewModel In _VisibleLogViewItems
								Item.FillEntireItemWithColor = _TilePreferences.FillEntireItemWithColor
								Item.UseItemTypeColors = _TilePreferences.UseItemColor
								Item.UseCustomColors = _TilePreferences.UseCustomColors
								Item.UseCategoryColors = _TilePreferences.UseCategoryColors
							Next
					End Select
				End If
			End If
		End If
	End Sub

#End Region  'Event handlers

#Region " Preferences"


	Public Property TilePreferences As PreferencesBase Implements IViewTilePreferences.TilePreferences
		Get
			Return _TilePreferences
		End Get
		Set(ByVal Value As PreferencesBase)
			' Equal preferences are ignored. When no preferences are set yet, the value is always
			' applied, even if it is Nothing.
			If _TilePreferences Is Nothing OrElse Not _TilePreferences.Equals(Value) Then
				' The flag stays True for the whole apply step and is reset in Finally even if a
				' step throws. The outer Catch swallows errors, including a failed cast when Value
				' is not a LogTilePreferences, and the notifications below are still raised.
				_IsSettingUserPreferences = True
				Try
					_TilePreferences = CType(Value, LogTilePreferences)
					If _TilePreferences IsNot Nothing Then
						' A VB string comparison treats Nothing as empty, so this is True only for
						' a non-empty layout string.
						If _TilePreferences.AdvancedViewColumnLayout > "" Then
							Try
								' Malformed layout JSON is swallowed here, so the remaining
								' preferences are still applied.
								Dim GridLayout As GridLayoutPreferences = JsonConvert.DeserializeObject(Of GridLayoutPreferences)(_TilePreferences.AdvancedViewColumnLayout)
								If GridLayout IsNot Nothing Then
									GridLayout.SetIntoGrid(LogItemsGridView, True)
								End If
							Catch ex As Exception
							End Try
						End If
						' A refresh is scheduled only when a log is loaded and the tile has
						' started.
						If _Log IsNot Nothing AndAlso _IsTileStarted Then
							RefreshDisplayDelayed(1250, True)
						End If
						AdvancedViewNumberOfHours = _TilePreferences.AdvancedViewNumberOfHours
					End If
				Catch ex As Exception

				Finally
					_IsSettingUserPreferences = False
				End Try
				' Both names are raised because LogTilePreferences reads the same backing field.
				NotifyPropertyChanged("TilePreferences")
				NotifyPropertyChanged("LogTilePreferences")
			End If
		End Set
	End Property

	''' <summary>
	''' Typed view of the same preferences object that TilePreferences exposes.
	''' </summary>
	Public ReadOnly Property LogTilePreferences As LogTilePreferences
		Get
			Return _TilePreferences
		End Get
	End Property

	Public Sub ResetPreferences() Implements IViewTilePreferences.ResetPreferences
		' Goes through the setter, so layout, refresh and notifications apply just as for any new
		' preferences.
		TilePreferences = New LogTilePreferences
	End Sub

#End Region  'Preferences

#End Region  'Tile Implementation

	''' <summary>
	''' Returns the same shared clipboard that CopyHighlitItem writes to.
	''' </summary>
	Public ReadOnly Property MyriadClipboard As PlayoutCoreShared.MyriadClipboard
		Get
			Return PlayoutCoreShared.Clipboard
		End Get
	End Property

	Public Property SelectionMode As LogItemSelectedEnum
		Get
			Return _SelectionMode
		End Get
		Set(ByVal Value As LogItemSelectedEnum)
			If Not _SelectionMode.Equals(Value) Then
				_SelectionMode = Value
				NotifyPropertyChanged("SelectionMode")
			End If
		End Set
	End Property

	Public Property SelectionStartItemSequence As LogItemSequence
		Get
			Return _SelectionStartItemSequence
		End Get
		Set(ByVal Value As LogItemSequence)
			' ClearSelection assigns Nothing here; HasMultipleSelection treats a SequenceBase of 0
			' as an unset bound.
			If Not _SelectionStartItemSequence.Equals(Value) Then
				_SelectionStartItemSequence = Value
				NotifyPropertyChanged("SelectionStartItemSequence")
				NotifyPropertyChanged("HasMultipleSelection")
				' A change to the start bound re-evaluates Paste. A change to the end bound
				' re-evaluates Preview and Replace.
				PasteItemsCommand.RaiseCanExecuteChanged()
			End If
		End Set
	End Property

	Public Property SelectionEndItemSequence As LogItemSequence
		Get
			Return _SelectionEndItemSequence
		End Get
		Set(ByVal Value As LogItemSequence)
			If Not _SelectionEndItemSequence.Equals(Value) Then
				_SelectionEndItemSequence = Value
				NotifyPropertyChanged("SelectionEndItemSequence")
				NotifyPropertyChanged("HasMultipleSelection")
				PreviewItemCommand.RaiseCanExecuteChanged()
				ReplaceItemCommand.RaiseCanExecuteChanged()
			End If
		End Set
	End Property

	''' <summary>
	''' In advanced mode this is True when more than one grid row is selected. In classic mode both
	''' bounds must be set and must differ. For example, start and end at the same sequence gives
	''' False.
	''' </summary>
	Public ReadOnly Property HasMultipleSelection As Boolean
		Get
			If AdvancedLogDisplayMode Then
				If LogItemsGridView.SelectedItems IsNot Nothing AndAlso LogItemsGridView.SelectedItems.Count > 1 Then
					Return True
				End If
			Else
				If _SelectionStartItemSequence.SequenceBase = 0 Or _SelectionEndItemSequence.SequenceBase = 0 Then
					Return False
				End If
				Return Not _SelectionStartItemSequence.IsSameSequence(_SelectionEndItemSequence)
			End If
			Return False
		End Get
	End Property

	''' <summary>
	''' Returns the selected items when every check passes, otherwise Nothing. The reason is
	''' formatted into each message. silentMode suppresses the message boxes and is also passed on
	''' to the per-item editability check, which lets CanCutSelectedItems use this for button state.
	''' </summary>
	Private Function IsSelectionFullyEditable(ByVal reason As String, ByVal silentMode As Boolean) As List(Of LogItem)
		' Returns Nothing in both modes when there are no current sequence display items.
		If _CurrentSequenceLogDisplayItems Is Nothing Then Return Nothing
		Dim SelectedItems As List(Of LogItem)
		If AdvancedLogDisplayMode Then
			SelectedItems = LogItemsGridView.SelectedItems _
			.OfType(Of LogItemViewModel) _
			.Select(Function(i) i.LogItem).ToList
		Else
			Dim StartSequence As LogItemSequence = SelectionStartItemSequence
			' When no end bound is set, the selection is the single start item.
			Dim EndSequence As LogItemSequence = If(SelectionEndItemSequence.SequenceBase > 0, SelectionEndItemSequence, StartSequence)
			' A range spanning two SequenceBase values (the message calls these hours) is
			' rejected. For example, start base 5 and end base 6 returns Nothing.
			If StartSequence.SequenceBase <> EndSequence.SequenceBase Then
				If Not silentMode Then
					System.Windows.MessageBox.Show(String.Format(PlayoutStringResources.YouCanOnly0MultipleItemsThatAreInSameHourText, reason),
									GetApplicationTitle,
									MessageBoxButton.OK, MessageBoxImage.Exclamation)
				End If
				Return Nothing
			End If
			' The current items are ordered by base and then index, and only those within the
			' start to end range are kept.
			SelectedItems = GetCurrentSequenceItemsViaLock.OrderBy(Function(i) i.ItemSequence.SequenceBase).ThenBy(Function(i) i.ItemSequence.SequenceIndex).
				Where(Function(i) i.ItemSequence.IsInRange(StartSequence, EndSequence)).ToList
		End If
		If SelectedItems Is Nothing OrElse SelectedItems.Count = 0 Then
			If Not silentMode Then
				System.Windows.MessageBox.Show(String.Format(PlayoutStringResources.ThereAreNoItemsTo0InCurrentSelectionText, reason),
								GetApplicationTitle,
								MessageBoxButton.OK, MessageBoxImage.Exclamation)
			End If
			Return Nothing
		End If
		' A single hour start marker anywhere rejects the whole selection.
		If SelectedItems.Any(Function(i) i.ItemType = MyriadItemTypes.HourStartMarker) Then
			If Not silentMode Then
				System.Windows.MessageBox.Show(String.Format(PlayoutStringResources.YouCannot0ASelectionThatIncludesAnHourStartText, reason),
								GetApplicationTitle,
								MessageBoxButton.OK, MessageBoxImage.Exclamation)
			End If
			Return Nothing
		End If
		'	check all are editable
		For Each item In SelectedItems
			' The first item that is not editable aborts the check.
			If Not PlayoutCoreShared.IsLogItemEditable(item, _Log, True, silentMode) Then Return Nothing
		Next
		Return SelectedItems
	End Function


#Region " Cut, Copy, Paste"

#Region " ClearClipboard Command"
	Public ReadOnly Property ClearClipboardCommand As DelegateCommand
		Get
			Return _ClearClipboardCommand
		End Get
	End Property

	''' <summary>
	''' A selection marked as cut, or an active swap, depends on the clipboard, so it is cleared
	''' with it. A plain selection is kept.
	''' </summary>
	Private Sub ClearClipboard()
		UpdateUserLastActive()
		If SelectionMode = LogItemSelectedEnum.Cut Or IsSwapModeActive Then
			ClearSelection()
		End If
		MyriadClipboard.ClearData()
		PasteItemsCommand.RaiseCanExecuteChanged()
	End Sub

#End Region  'ClearClipboard Command

#Region " ClearSelection Command"

	Public ReadOnly Property ClearSelectionCommand As DelegateCommand
		Get
			Return _ClearSelectionCommand
		End Get
	End Property

	''' <summary>
	''' Resets both bounds, the advanced selected item and the mode, then refreshes the dependent
	''' commands. Swap mode is turned off last.
	''' </summary>
	Public Sub ClearSelection()
		SelectionStartItemSequence = Nothing
		SelectionEndItemSequence = Nothing
		If AdvancedLogDisplayMode Then
			AdvancedSelectedItem = Nothing
		End If
		SelectionMode = LogItemSelectedEnum.None
		CopyItemsCommand.RaiseCanExecuteChanged()
		CutItemsCommand.RaiseCanExecuteChanged()
		PasteItemsCommand.RaiseCanExecuteChanged()
		SwapItemCommand.RaiseCanExecuteChanged()
		IsSwapModeActive = False
	End Sub

#End Region  'ClearSelection Command

#Region " CopyItems Command"

	Public ReadOnly Property CopyItemsCommand As DelegateCommand(Of QaeLogItemViewModel)
		Get
			Return _CopyItemsCommand
		End Get
	End Property

	''' <summary>
	''' Only items with a positive LogReference can be copied.
	''' </summary>
	Private Function CanCopyHighlitItem(ByVal item As QaeLogItemViewModel) As Boolean
		If item Is Nothing Then Return False
		Return item.LogReference > 0
	End Function

	''' <summary>
	''' The metrics event is recorded before any checks, so it is logged even when nothing ends up
	''' being copied.
	''' </summary>
	Private Sub CopyHighlitItem(ByVal item As QaeLogItemViewModel)
		EnterMethod2(DebugMode.UserInterface, "", "CopyHighlitItem", "D:\Developer\Repos\MyriadPlayout6\MyriadPlayoutCore6.UI\LogItems\LogView.xaml.vb", 11376)
		Dim ParamData As New Dictionary(Of String, String)
		' The caller type is worked out from the current stack trace.
		Dim CallerType As DelegateCommandCallerTypeEnum = DbCoreUIShared.GetDelegateCommandCallerType(New StackTrace)
		ParamData.Add("callerType", CallerType.ToString)
		ParamData.Add("advancedLogDisplayMode", AdvancedLogDisplayMode.ToString)
		ParamData.Add("HasMultipleSelection", HasMultipleSelection.ToString)
		MetricsWatcher.TrackEvent("CopyItem", ParamData, Nothing)

		UpdateUserLastActive()
		' An argument with a LogItem is required in both modes, even though advanced mode then
		' copies the grid selection instead.
		If item?.LogItem Is Nothing Then
			ExitMethod2(DebugMode.UserInterface, "No DestItem", "CopyHighlitItem", "D:\Developer\Repos\MyriadPlayout6\MyriadPlayoutCore6.UI\LogItems\LogView.xaml.vb", 11388)
			Return
		End If
		Dim Items As New LogItems
		Using waitCursor = New WaitCursor
			Dim HeadItem As LogItem
			If AdvancedLogDisplayMode Then
				'	modern interface
				For Each item In LogItemsGridView.SelectedItems
					HeadItem = CType(item, LogItemViewModel)?.LogItem
					If HeadItem IsNot Nothing Then
						HeadItem = HeadItem.DeepCopy
						Items.Add(HeadItem)
					End If
				Next
			Else
				'	classic interface
				If SelectionMode = LogItemSelectedEnum.None Then
					ClearSelection()
					SelectionStartItemSequence = item.LogItem.ItemSequence
					SelectionEndItemSequence = item.LogItem.ItemSequence
					SelectionMode = LogItemSelectedEnum.Selected
				End If
				'	have start and end selection. Read the items required

				Dim StartItemSequence As LogItemSequence
				Dim EndItemSequence As LogItemSequence
				StartItemSequence = SelectionStartItemSequence
				EndItemSequence = SelectionEndItemSequence
				' The bounds are swapped when the start is after the end, so ReadItems receives
				' them in order. For example, selecting index 4 and then index 1 reads from 1 to
				' 4.
				If StartItemSequence.IsAfter(EndItemSequence) Then
					StartItemSequence = SelectionEndItemSequence
					EndItemSequence = SelectionStartItemSequence
				End If
				' Classic mode reads the range from the log with all additional info and replaces
				' the empty Items collection.
				Items = _Log.ReadItems(StartItemSequence, EndItemSequence, LogItemAdditionalInfoEnum.All, "", False)
			End If
			If Items Is Nothing OrElse Items.Count = 0 Then
				ExitMethod2(DebugMode.UserInterface, "no items read from database", "CopyHighlitItem", "D:\Developer\Repos\MyriadPlayout6\MyriadPlayoutCore6.UI\LogItems\LogView.xaml.vb", 11431)
				Return
			End If

			' The whole copy is refused and the selection cleared; partial copies are not made.
			If Items.Any(Function(i) i.ItemType = MyriadItemTypes.HourStartMarker) Then
				'	Cannot copy selection of items including the hourmarker item
				waitCursor.DisableCursorOverride = True
				System.Windows.MessageBox.Show(PlayoutStringResources.YouCannotCopySelectionThatIncludesAnHourStartItemText,
								GetApplicationTitle,
								MessageBoxButton.OK, MessageBoxImage.Exclamation)
				ClearSelection()
				ExitMethod2(DebugMode.UserInterface, "Cannot copy selection including Hour start", "CopyHighlitItem", "D:\Developer\Repos\MyriadPlayout6\MyriadPlayoutCore6.UI\LogItems\LogView.xaml.vb", 11440)
				Return
			End If

			' Every item is prepared before the toast reports the count and before the items go to
			' the clipboard.
			Items.ToList.ForEach(Sub(i) PrepareLogItemForClipboard(i))
			' The toast is anchored to whichever list control the current display mode shows.
			Dim FrmwkElem As FrameworkElement = If(AdvancedLogDisplayMode = False, LogItemsListBox, LogItemsGridView)
			Dim MyToast As MaterialToast = New MaterialToast(FrmwkElem, MaterialToastLocationEnum.BottomCenter) With {
				.SlidingDirection = Orientation.Vertical,
				.Content = String.Format(PlayoutStringResources.Copied0ItemsToClipboardText, Items.Count),
				.DisplayTime = TimeSpan.FromSeconds(2),
				.HideOnClick = True,
				.IsCloseButtonVisible = False,
				.CornerRadius = New CornerRadius(3)
			}
			MyToast.ShowToast()

			' Once the clipboard holds the items, the selection is cleared and Paste is
			' re-evaluated.
			PlayoutCoreShared.Clipboard.SetLogItems(Items)
			ClearSelection()
			PasteItemsCommand.RaiseCanExecuteChanged()
			ExitMethod2(DebugMode.UserInterface, "", "CopyHighlitItem", "D:\Developer\Repos\MyriadPlayout6\MyriadPlayoutCore6.UI\LogItems\LogView.xaml.vb", 11468)
		End Using
	End Sub

#End Region  'CopyItems Command

#Region " CutItems Command"

	Public ReadOnly Property CutItemsCommand As DelegateCommand(Of QaeLogItemViewModel)
		Get
			Return _CutItemsCommand
		End Get
	End Property

	''' <summary>
	''' When called with no item and multiple items selected, the full selection check runs
	''' silently. Otherwise the highlit item is used, and it must have a LogItem that is editable
	''' (checked silently).
	''' </summary>
	Private Function CanCutSelectedItems(ByVal item As QaeLogItemViewModel) As Boolean
		If item Is Nothing Then
			'	highlit display mode
			If HasMultipleSelection Then
				Return IsSelectionFullyEditable("cut", True) IsNot Nothing
			Else
				item = _VisibleLogViewItems?.HighlitItem
			End If
		End If
		If item?.LogItem Is Nothing Then Return False
		If Not PlayoutCoreShared.IsLogItemEditable(item.LogItem, _Log, True, True) Then Return False
		Return True
	End Function

#End Region  'CutItems Command


#End Region  'Cut, Copy, paste


End Class
