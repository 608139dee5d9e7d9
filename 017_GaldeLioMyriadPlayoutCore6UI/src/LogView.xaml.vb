' Code-behind for the log view control: it turns grid, list box, mouse-wheel and keyboard input
' into navigation, selection, editing and clipboard actions over the visible log items. Two
' display modes run through the handlers. In advanced mode the grid owns selection, and
' AdvancedSelectedItem copies it into the highlight of _VisibleLogViewItems. In the other mode the
' scrolling methods move that highlight themselves and keep a start and end selection by item
' sequence. Many handlers first call UpdateUserLastActive, and several log a metrics event tagged
' with caller type and display mode before any guard, so even no-op calls are counted.
Option Explicit On

Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Input
Imports GongSolutions.Wpf.DragDrop
Imports Prism.Commands
Imports Telerik.Windows.Controls
Imports Telerik.Windows.Controls.GridView

Imports GaldeLio.Common6
Imports GaldeLio.Common6.Metrics
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadPlayoutCore6.UI.My.Resources
Imports GaldeLio.MyriadDatabaseCore6.UI
Imports GaldeLio.MyriadDatabaseCore6.UI.Reports
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadMediaEngineCore6.UI
Imports System.Windows.Controls

Partial Public Class LogView
    Inherits UserControl
    Implements INotifyPropertyChanged, IDragSource, IDropTarget, IRowReorderBehaviorDropHandler,
        IViewTileSmartInfoSource,
        IViewTileDatabase, IViewTileDatabaseBasic, IViewTileStation, IViewRibbon, IViewTilePlayout,
        IViewTileEngine, IViewTileQae, IViewTileHardware,
        IViewTileDirectory, IViewTileReplication, IViewTileScheduledLog,
        IViewTileNotification, IViewTilePreferences, IJogable

#Region "Members"

#End Region

#Region "Command Handlers"

    Private Sub RunTestedLogItemsReport(item As LogItemViewModel)
        ' The caller type is worked out from a fresh stack trace, so metrics can tell which kind
        ' of invoker ran the command.
        Dim callerType As DelegateCommandCallerTypeEnum = DbCoreUIShared.GetDelegateCommandCallerType(New StackTrace)

        Dim properties = New Dictionary(Of String, String)() From {
            {"callerType", callerType.ToString()},
            {"advancedLogDisplayMode", AdvancedLogDisplayMode.ToString()}
        }
        ' The event is tracked before the null check, so an invocation with no item is still
        ' counted.
        MetricsWatcher.TrackEvent("RunTestedLogItemsReport", properties, Nothing)

        If item Is Nothing Then Return

        ' The message appears only when both conditions hold: the item is not of type
        ' TestedButRejected and the station's KeepTestedItemsList setting is off. Either a
        ' rejected item or the setting being on lets the report run.
        If item.ItemType <> MyriadItemTypes.TestedButRejected AndAlso
           Not Log.StationSettings.Scheduling.KeepTestedItemsList Then
            MessageBox.Show(PlayoutStringResources.ToSeeItemsConsideredTurnOnTestedButRejectedSettingText,
                            ___BRGeneral.GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
            Return
        End If

        Try
            ' The returned window may be Nothing; a handler for opening report items is attached
            ' only when a window came back.
            Dim window = Scheduling.RunTestedLogItemsReport(Me, MyriadDatabase, _Log, item.LogItem, False)
            If window IsNot Nothing Then window.OpenReportItemDelegate = AddressOf OpenReportItemHandlerAsync
        Catch ex As Exception
            ' Any failure while building or showing the report is caught and reported here, so the
            ' command never throws into the UI.
            ___BRDebug.ReportError(AnalysisResources.DisplayingTheScheduleDiscrepancyReportText, ex, False)
        End Try
    End Sub


    Private Sub RunLogAnalysis(item As LogItemViewModel)
        Dim callerType As DelegateCommandCallerTypeEnum = DbCoreUIShared.GetDelegateCommandCallerType(New StackTrace)

        Dim properties = New Dictionary(Of String, String)() From {
            {"callerType", callerType.ToString()},
            {"advancedLogDisplayMode", AdvancedLogDisplayMode.ToString()}
        }
        MetricsWatcher.TrackEvent("RunLogAnalysis", properties, Nothing)

        If item Is Nothing Then Return

        Dim stationInfo As StationInfoViewModel = MyriadDatabase.GetStationInfoViewModel(StationId)
        ' Owning the analysis window with this control's host window keeps it tied to that window,
        ' while Show leaves it modeless.
        Dim logAnalysisWindow = New LogAnalysisWindow(MyriadDatabase, stationInfo, CurrentUser) With {
                .Owner = Window.GetWindow(Me)
            }
        ' The analysis range covers the item's hour. For example, a base time of 14:00 local gives
        ' 14:00:00 to 14:59:59, because one second is taken off the next hour.
        logAnalysisWindow.StartDateLocal = item.LogItem.SequenceBaseDateTimeUtc.ToLocalTime
        logAnalysisWindow.EndDateLocal = logAnalysisWindow.StartDateLocal.AddHours(1).AddSeconds(-1)

        logAnalysisWindow.Show()
    End Sub

    Private Function CanRunLogAnalysis(item As LogItemViewModel) As Boolean
        If item Is Nothing Then Return False
        ' Only items with a positive LogReference can be analysed; a null item or a reference of 0
        ' or less disables the command.
        Return item.LogReference > 0
    End Function

    Public ReadOnly Property RunLogAnalysisCommand As DelegateCommand(Of LogItemViewModel)
        Get
            Return _RunLogAnalysisCommand
        End Get
    End Property

    Public Property JumpBackward24HoursCommand As Prism.Commands.DelegateCommand
        Get
            Return _JumpBackward24HoursCommand
        End Get
        Set
            _JumpBackward24HoursCommand = Value
        End Set
    End Property

    Private Function CanJumpBackward24Hours() As Boolean
        ' The 24-hour and hour-start jumps have no precondition, so these commands are always
        ' enabled.
        Return True
    End Function

    Public Property JumpForward24HoursCommand As Prism.Commands.DelegateCommand
        Get
            Return _JumpForward24HoursCommand
        End Get
        Set
            _JumpForward24HoursCommand = Value
        End Set
    End Property

    Private Function CanJumpForward24Hours() As Boolean
        Return True
    End Function

    Public Property JumpToPreviousHourStartCommand As Prism.Commands.DelegateCommand
        Get
            Return _JumpToPreviousHourStartCommand
        End Get
        Set
            _JumpToPreviousHourStartCommand = Value
        End Set
    End Property

    Private Function CanJumpToPreviousHourStart() As Boolean
        Return True
    End Function

    Public Property JumpToNextHourStartCommand As Prism.Commands.DelegateCommand
        Get
            Return _JumpToNextHourStartCommand
        End Get
        Set
            _JumpToNextHourStartCommand = Value
        End Set
    End Property

    Private Function CanJumpToNextHourStart() As Boolean
        Return True
    End Function

    Public Property JumpToDateTimeCommand As Prism.Commands.DelegateCommand
        Get
            Return _JumpToDateTimeCommand
        End Get
        Set
            _JumpToDateTimeCommand = Value
        End Set
    End Property

    Public Property JumpToNowCommand As DelegateCommand(Of DelegateCommandCallerTypeEnum?)
        Get
            Return _JumpToNowCommand
        End Get
        Set
            _JumpToNowCommand = Value
        End Set
    End Property


#End Region

    Private Sub LogItemsGridView_AddingNewDataItem(sender As Object, e As Telerik.Windows.Controls.GridView.GridViewAddingNewEventArgs) Handles LogItemsGridView.AddingNewDataItem
        ' Rows can never be added through the grid's own new-row feature; items enter the log by
        ' other paths.
        e.Cancel = True
    End Sub


#Region "LogItemsGridView Events"

    Public Property AdvancedSelectedItem As QaeLogItemViewModel
        Get
            Return _AdvancedSelectedItem
        End Get
        Set(value As QaeLogItemViewModel)
            ' When the stored item is Nothing, the update path always runs, even for another
            ' Nothing, so PropertyChanged is raised in that case too.
            If _AdvancedSelectedItem Is Nothing OrElse
               Not _AdvancedSelectedItem.Equals(value) Then
                _AdvancedSelectedItem = value
                If HasItems(_VisibleLogViewItems) AndAlso _AdvancedSelectedItem IsNot Nothing Then
                    ' The selected item's sequence is pushed into the visible collection's
                    ' highlight, so the advanced grid and the highlight-based code agree on the
                    ' current item.
                    _VisibleLogViewItems.HighlitSequence = _AdvancedSelectedItem.LogItem.ItemSequence
                End If
                ' The date picker is moved only for items with a real base time; DateTime.MinValue
                ' marks an item without one.
                If _AdvancedSelectedItem?.LogItem IsNot Nothing AndAlso _AdvancedSelectedItem.LogItem.SequenceBaseDateTimeUtc > DateTime.MinValue Then
                    ' The flag is raised only while the picker's date is written through the
                    ' dispatcher, then cleared, so code reading it can tell a programmatic date
                    ' change from a user pick.
                    _UpdatingTimeBarSelection = True
                    DispatchService.Invoke(
                        Sub()
                            LogDateTimePicker.SelectedDate = _FirstHourUtc.ToLocalTime.Date
                        End Sub)
                    _UpdatingTimeBarSelection = False
                End If

                NotifyPropertyChanged("AdvancedSelectedItem")
            End If
        End Set
    End Property

    Private Sub LogItemsGridView_PreviewMouseDown(sender As Object, e As MouseButtonEventArgs) _
        Handles LogItemsGridView.PreviewMouseDown
        UpdateUserLastActive()
    End Sub

    Private Sub LogItemsGridView_PreviewKeyDown(sender As Object, e As KeyEventArgs) _
        Handles LogItemsGridView.PreviewKeyDown
        UpdateUserLastActive()
    End Sub

    Private Sub LogItemsGridView_SelectionChanged(sender As Object, e As SelectionChangeEventArgs) _
        Handles LogItemsGridView.SelectionChanged
        Dim selectedGridItems As Collections.ObjectModel.ObservableCollection(Of Object) = LogItemsGridView.SelectedItems
        ' An empty selection returns at once and leaves the current selection state untouched.
        If Not HasItems(selectedGridItems) Then Return

        Dim selectedItems = selectedGridItems.OfType(Of QaeLogItemViewModel).ToList
        ' Items are in the selection but none is a log item view model, so the stored selection
        ' and the advanced item are reset.
        If Not HasItems(selectedItems) Then
            ClearSelection()
            AdvancedSelectedItem = Nothing
            Return
        End If

        ' The first and last selected entries give the selection range; the first also becomes the
        ' advanced item, and its setter updates the highlight sequence.
        SelectionStartItemSequence = selectedItems.FirstOrDefault.LogItem.ItemSequence
        SelectionEndItemSequence = selectedItems.LastOrDefault.LogItem.ItemSequence
        AdvancedSelectedItem = selectedItems.FirstOrDefault


        ' The highlight reference is set after the setter ran; 0 stands for no selected item.
        If HasItems(_VisibleLogViewItems) Then _VisibleLogViewItems.HighlitReference = If(_AdvancedSelectedItem Is Nothing, 0, _AdvancedSelectedItem.LogItem.Reference)
    End Sub

    Private Sub LogItemsGridView_BeginningEdit(sender As Object, e As GridViewBeginningEditRoutedEventArgs) _
        Handles LogItemsGridView.BeginningEdit
        ' In-place cell editing is always cancelled. Edits go to the item editor instead, or to
        ' SegEditCommand for media items the user cannot edit when the preference to open it on
        ' double-click is set.
        e.Cancel = True
        Dim item = AdvancedSelectedItem
        If item Is Nothing Then Return
        If Not CanViewEditItem(item) Then
            If LogTilePreferences IsNot Nothing AndAlso LogTilePreferences.OpenSegEditOnDoubleClick AndAlso
                MediaEngCoreShared.IsMyriadTypeMediaItem(item.ItemType, False) Then
                SegEditCommand.Execute(item)
            End If
            Return
        End If
        EditItemAsync(item)
    End Sub

    Public ReadOnly Property HandleSearchResultsDoubleClickCommand As DelegateCommand(Of Object)
        Get
            Return _HandleSearchResultsDoubleClickCommand
        End Get
    End Property

    Private Sub HandleSearchResultsDoubleClick(obj As Object)
        ' The command argument is cast to mouse-button event args, and the code walks up from the
        ' clicked element to the containing row. Clicks outside a row end here.
        Dim gridViewRow = FindParent(Of GridViewRow)(CType(obj, MouseButtonEventArgs).OriginalSource)
        If gridViewRow Is Nothing Then Return
        Dim item As QaeLogItemViewModel = TryCast(gridViewRow.DataContext, QaeLogItemViewModel)
        If item Is Nothing Then Return
        ' Same rule as in BeginningEdit: editable items open the editor, and others may open
        ' SegEdit only when they are media items and the preference is on.
        If Not CanViewEditItem(item) Then
            If LogTilePreferences IsNot Nothing AndAlso LogTilePreferences.OpenSegEditOnDoubleClick AndAlso
                MediaEngCoreShared.IsMyriadTypeMediaItem(item.ItemType, False) Then
                SegEditCommand.Execute(item)
            End If
            Return
        End If
        EditItemAsync(item)
    End Sub

    Private Sub LogItemsGridView_Copying(sender As Object, e As GridViewClipboardEventArgs) _
        Handles LogItemsGridView.Copying
        ' The grid's built-in copy is suppressed and replaced by copying the advanced selected
        ' item.
        e.Handled = True
        e.Cancel = True
        CopyHighlitItem(AdvancedSelectedItem)
    End Sub

    Private Sub LogItemsGridView_CopyingCellClipboardContent(sender As Object, e As GridViewCellClipboardEventArgs) _
        Handles LogItemsGridView.CopyingCellClipboardContent
        ' Handled is left False so these clipboard events keep routing to other listeners.
        e.Handled = False
    End Sub

    Private Sub LogItemsGridView_Copied(sender As Object, e As Telerik.Windows.RadRoutedEventArgs) _
        Handles LogItemsGridView.Copied
        e.Handled = False
    End Sub

    Private Sub LogItemsGridView_Pasting(sender As Object, e As GridViewClipboardEventArgs) _
        Handles LogItemsGridView.Pasting
        ' The grid's built-in paste is cancelled; the paste is applied at the advanced selected
        ' item instead.
        e.Cancel = True
        e.Handled = True
        PasteSelection(AdvancedSelectedItem)
    End Sub

    Private Sub LogItemsGridView_Deleting(sender As Object, e As GridViewDeletingEventArgs) _
        Handles LogItemsGridView.Deleting
        ' The grid never removes the row itself. The Shift flag picks DeleteItemCommand, and any
        ' other Delete toggles soft delete or restore. HasFlag means Ctrl+Shift+Delete also takes
        ' the DeleteItemCommand path.
        e.Cancel = True
        If Keyboard.Modifiers.HasFlag(ModifierKeys.Shift) Then
            DeleteItemCommand.Execute(Nothing)
            Return
        End If
        SoftDeleteRestoreItemCommand.Execute(Nothing)
    End Sub

    Private Sub LogItemsGridView_Deleted(sender As Object, e As GridViewDeletedEventArgs) _
        Handles LogItemsGridView.Deleted
    End Sub


#End Region

#Region "JOG Applied Move Up Down Page Up Down"

    Public Property ScrollItemUpCommand As Prism.Commands.DelegateCommand
        Get
            Return _ScrollItemUpCommand
        End Get
        Set
            _ScrollItemUpCommand = Value
        End Set
    End Property

    Private Function CanScrollItemUp() As Boolean
        Return True
    End Function

    Public Sub ScrollItemUpByUser()
        ' In advanced mode the grid handles arrow navigation, so only user activity is recorded.
        If AdvancedLogDisplayMode Then
            UpdateUserLastActive()
        Else
            Dim currentHighlitSequence As New LogItemSequence
            ' The highlight is captured before scrolling so a Shift-extended selection can anchor
            ' at where the highlight started.
            If _VisibleLogViewItems IsNot Nothing Then currentHighlitSequence = _VisibleLogViewItems.HighlitSequence

            ScrollUpByAsync(1)

            If _VisibleLogViewItems IsNot Nothing Then
                Dim shiftPressed As Boolean = False
                ' Keyboard modifiers are read through the dispatcher. The test is equality, so
                ' only Shift alone extends the selection; Ctrl+Shift does not.
                DispatchService.Invoke(
                    Sub()
                        shiftPressed = (Keyboard.Modifiers = ModifierKeys.Shift)
                    End Sub)

                If shiftPressed Then
                    ' A SequenceBase of 0 means no anchor is set yet. The anchor becomes the
                    ' pre-scroll highlight when that had a sequence, or else the new highlight.
                    If _SelectionStartItemSequence.SequenceBase = 0 Then
                        If currentHighlitSequence.SequenceBase > 0 Then
                            SelectionStartItemSequence = currentHighlitSequence
                        Else
                            SelectionStartItemSequence = _VisibleLogViewItems.HighlitSequence
                        End If
                    End If
                    SelectionEndItemSequence = _VisibleLogViewItems.HighlitSequence
                    SelectionMode = LogItemSelectedEnum.Selected
                Else
                    ' Without Shift the selection collapses to the new highlight, unless a cut is
                    ' pending, so a cut survives plain navigation.
                    If SelectionMode <> LogItemSelectedEnum.Cut Then
                        ClearSelection()
                        SelectionStartItemSequence = _VisibleLogViewItems.HighlitSequence
                    End If
                End If
            End If

        End If
    End Sub

    Public Property ScrollItemDownCommand As Prism.Commands.DelegateCommand
        Get
            Return _ScrollItemDownCommand
        End Get
        Set
            _ScrollItemDownCommand = Value
        End Set
    End Property

    Private Function CanScrollItemDown() As Boolean
        ' Scrolling down needs a visible collection, unlike scrolling up, which is always allowed.
        If _VisibleLogViewItems Is Nothing Then Return False

        Return True
    End Function

    Public Sub ScrollItemDownByUser()
        If AdvancedLogDisplayMode Then
            UpdateUserLastActive()
        Else
            ' Same sequence as ScrollItemUpByUser but moving down: capture the highlight, scroll
            ' one item, then extend or reset the selection by the Shift state.
            Dim currentHighlitSequence As New LogItemSequence
            If _VisibleLogViewItems IsNot Nothing Then currentHighlitSequence = _VisibleLogViewItems.HighlitSequence

            ScrollDownByAsync(1)

            If _VisibleLogViewItems IsNot Nothing Then
                Dim shiftPressed As Boolean = False
                DispatchService.Invoke(
                    Sub()
                        shiftPressed = (Keyboard.Modifiers = ModifierKeys.Shift)
                    End Sub)

                If shiftPressed Then
                    If _SelectionStartItemSequence.SequenceBase = 0 Then
                        If currentHighlitSequence.SequenceBase > 0 Then
                            SelectionStartItemSequence = currentHighlitSequence
                        Else
                            SelectionStartItemSequence = _VisibleLogViewItems.HighlitSequence
                        End If
                    End If
                    SelectionEndItemSequence = _VisibleLogViewItems.HighlitSequence
                    SelectionMode = LogItemSelectedEnum.Selected
                Else
                    If SelectionMode <> LogItemSelectedEnum.Cut Then
                        ClearSelection()
                        SelectionStartItemSequence = _VisibleLogViewItems.HighlitSequence
                    End If
                End If

            End If
        End If
    End Sub

    Public Property ScrollPageUpCommand As Prism.Commands.DelegateCommand
        Get
            Return _ScrollPageUpCommand
        End Get
        Set
            _ScrollPageUpCommand = Value
        End Set
    End Property

    Private Function CanScrollPageUp() As Boolean
        Return True
    End Function

    Public Sub ScrollPageUp()
        Dim callerType As DelegateCommandCallerTypeEnum = DbCoreUIShared.GetDelegateCommandCallerType(New StackTrace)

        Dim properties = New Dictionary(Of String, String)() From {
            {"callerType", callerType.ToString()},
            {"advancedLogDisplayMode", AdvancedLogDisplayMode.ToString()}
        }
        MetricsWatcher.TrackEvent("ScrollPageUp", properties, Nothing)

        UpdateUserLastActive()

        If Not AdvancedLogDisplayMode AndAlso _VisibleLogViewItems IsNot Nothing Then
            ' First press moves the highlight to the top row. Only when it is already there does
            ' the view scroll, by one less than a page so one item stays in view. With 12 items on
            ' screen it scrolls 11.
            If _VisibleLogViewItems.HighlitIndex <= 0 Then

                ScrollUpByAsync(_NumberItemsToDisplay - 1)
            Else
                _VisibleLogViewItems.HighlitIndex = 0
            End If
        End If
    End Sub

    Public Property ScrollPageDownCommand As Prism.Commands.DelegateCommand
        Get
            Return _ScrollPageDownCommand
        End Get
        Set
            _ScrollPageDownCommand = Value
        End Set
    End Property

    Private Function CanScrollPageDown() As Boolean
        If _VisibleLogViewItems Is Nothing Then Return False

        Return True
    End Function

    Public Sub ScrollPageDown()
        Dim callerType As DelegateCommandCallerTypeEnum = DbCoreUIShared.GetDelegateCommandCallerType(New StackTrace)

        Dim properties = New Dictionary(Of String, String)() From {
            {"callerType", callerType.ToString()},
            {"advancedLogDisplayMode", AdvancedLogDisplayMode.ToString()}
        }
        MetricsWatcher.TrackEvent("ScrollPageDown", properties, Nothing)

        UpdateUserLastActive()

        If Not AdvancedLogDisplayMode AndAlso _VisibleLogViewItems IsNot Nothing Then
            ' Mirror of ScrollPageUp: jump the highlight to the last row first, then scroll by a
            ' page minus one once it is already there.
            If _VisibleLogViewItems.HighlitIndex >= _VisibleLogViewItems.Count - 1 Then
                ScrollDownByAsync(_NumberItemsToDisplay - 1)
            Else
                _VisibleLogViewItems.HighlitIndex = _VisibleLogViewItems.Count - 1
            End If
        End If
    End Sub

#End Region

#Region "Mouse Key Events"

#Region "LogView Mouse Events"

    Private Sub LogView_MouseDown(sender As Object, e As MouseButtonEventArgs)
        ' Any exception from taking focus is caught and ignored so a mouse press never fails.
        Try
            Focus()
        Catch expFocus As Exception
        End Try
    End Sub

#End Region

#Region "LogView Key Handlers"

    Private Sub LogView_PreviewKeyUp(sender As Object, e As KeyEventArgs)
        If e.Key = Key.Apps Then
            ' The context-menu key is consumed here. Nothing further happens when there is no
            ' highlighted item or the item is of type Inserts.
            e.Handled = True
            Dim item As QaeLogItemViewModel = _VisibleLogViewItems?.HighlitItem
            If item Is Nothing OrElse item.ItemType = MyriadItemTypes.Inserts Then Return
            Dim listBoxItem As FrameworkElement = LogItemsListBox.ItemContainerGenerator.ContainerFromItem(item)
            If listBoxItem Is Nothing Then Return
            ' The list box container is tagged with this view so code working from the item's
            ' container can reach the log view.
            listBoxItem.Tag = Me
            Dim logItemView As LogItemView = FindVisualChild(Of LogItemView)(listBoxItem)
            Return
        End If
    End Sub

    Private Sub LogItemsListBox_MouseDown(sender As Object, e As MouseButtonEventArgs) Handles LogItemsListBox.MouseDown
        UpdateUserLastActive()
    End Sub

    Private Sub LogItemsListBox_MouseWheel(sender As Object, e As MouseWheelEventArgs) Handles LogItemsListBox.MouseWheel
        UpdateUserLastActive()
    End Sub

    Private Sub LogItemsListBox_KeyDown(sender As Object, e As KeyEventArgs) Handles LogItemsListBox.KeyDown
        UpdateUserLastActive()
    End Sub

#End Region

    Private Sub LogView_MouseWheel(sender As Object, e As MouseWheelEventArgs)
        If AdvancedLogDisplayMode Then
            ' Advanced mode leaves the wheel event unhandled so the grid scrolls on its own.
            e.Handled = False
            Return
        End If

        ' Each 120-unit wheel notch moves one item, in either direction. A delta of 240 moves 2
        ' items. CInt rounds half to even, so a delta of 60 moves 0 and 180 moves 2.
        Dim numberItemsToAdjust As Integer = CInt(Math.Abs(0.0R + e.Delta) / 120.0R)
        Dim currentHighlitSequence As New LogItemSequence
        If _VisibleLogViewItems IsNot Nothing Then currentHighlitSequence = _VisibleLogViewItems.HighlitSequence

        If e.Delta > 0 Then
            If CanScrollItemUp() Then
                ScrollUpByAsync(numberItemsToAdjust)
            End If
        Else
            If CanScrollItemDown() Then
                ScrollDownByAsync(numberItemsToAdjust)
            End If
        End If
        ' After a wheel scroll the same Shift-extend or collapse selection rules apply as for
        ' single-item scrolling.
        If _VisibleLogViewItems IsNot Nothing Then
            Dim shiftPressed As Boolean = False
            DispatchService.Invoke(
                    Sub()
                        shiftPressed = (Keyboard.Modifiers = ModifierKeys.Shift)
                    End Sub)
            If shiftPressed Then
                If _SelectionStartItemSequence.SequenceBase = 0 Then
                    If currentHighlitSequence.SequenceBase > 0 Then
                        SelectionStartItemSequence = currentHighlitSequence
                    Else
                        SelectionStartItemSequence = _VisibleLogViewItems.HighlitSequence
                    End If
                End If
                SelectionEndItemSequence = _VisibleLogViewItems.HighlitSequence
                SelectionMode = LogItemSelectedEnum.Selected
            Else
                If SelectionMode <> LogItemSelectedEnum.Cut Then
                    ClearSelection()
                    SelectionStartItemSequence = _VisibleLogViewItems.HighlitSequence
                End If
            End If
        End If
    End Sub

#End Region

#Region "UI Preferences Handlers"

    Private Function RecalculateLogItemDisplayCount() As Boolean
        ' Advanced mode does not size its display by item count, so it never reports a change.
        If AdvancedLogDisplayMode Then Return False

        ' The row height allowance is 30 by default, 45 with large fonts, 50 for double height,
        ' and 75 for double height with large fonts. A nullable font flag that is Nothing counts
        ' as off.
        Dim itemHeightAllowance As Double = 30.0R
        If CurrentUser IsNot Nothing AndAlso _TilePreferences IsNot Nothing Then
            If _TilePreferences.DoubleHeight Then
                itemHeightAllowance = 50
                If _CurrentUser?.Preferences?.Layout?.ShowLargeFonts Then itemHeightAllowance = 75
            ElseIf _CurrentUser?.Preferences?.Layout?.ShowLargeFonts Then
                itemHeightAllowance = 45
            End If
        End If
        ' Before layout, when the grid height is 0, a count of 10 is used. Otherwise the count is
        ' height divided by allowance, with the divisor never below 20; a 610-high grid at 30
        ' gives 20 items.
        Dim actualHeight As Integer = 10
        If LogDisplayContainerGrid.ActualHeight > 0.0R Then
            actualHeight = CInt(LogDisplayContainerGrid.ActualHeight / Math.Max(20, itemHeightAllowance))
        End If
        ' The result is True only when the count changed, so callers refresh only when something
        ' moved.
        If actualHeight = _NumberItemsToDisplay Then Return False
        _NumberItemsToDisplay = actualHeight
        Return True
    End Function

    Private Sub DoubleHeightRadioButton_Checked(sender As Object, e As RoutedEventArgs) _
        Handles DoubleHeightRadioButton.Checked, SingleHeightRadioButton.Checked
        ' Both the single and double height buttons lead here, because row height changes the
        ' number of items that fit.
        UserDisplayPrefsChangedAsync()
    End Sub

#End Region

#Region "QaeMode"

    Private Function CanToggleQaeMode() As Boolean
        ' Toggling needs both the Qae object and its state; changing to a chosen mode needs only
        ' the Qae object.
        If _Qae?.QaeState Is Nothing Then Return False
        Return True
    End Function

    Public Property ToggleQaeModeCommand As Prism.Commands.DelegateCommand
        Get
            Return _ToggleQaeModeCommand
        End Get
        Set
            _ToggleQaeModeCommand = Value
        End Set
    End Property

    Private Function CanChangeQaeMode(newMode As DbCoreShared.QaeModeEnum?) As Boolean
        If _Qae Is Nothing Then Return False
        Return True
    End Function

    Public Property ChangeQaeModeCommand As DelegateCommand(Of DbCoreShared.QaeModeEnum?)
        Get
            Return _ChangeQaeModeCommand
        End Get
        Set
            _ChangeQaeModeCommand = Value
        End Set
    End Property

    Public ReadOnly Property ShowAutoModeButton As Boolean
        Get
            ' The registry is read on every get: a DWORD named ShowAutoModeButton under the shared
            ' current-user key's LogView subkey. It defaults to 0, so the button is hidden unless
            ' that value is non-zero.
            Return BRRegistry.ReadDWord(BRRegistry.HiveConstants.HKEY_CURRENT_USER, PlayoutSettingsCore.SharedHkcuRegistryKey & "\LogView", "ShowAutoModeButton", 0) <> 0
        End Get
    End Property

#End Region

    Public ReadOnly Property RequestJumpToMediaItemCommand As Prism.Commands.DelegateCommand
        Get
            Return _RequestJumpToMediaItemCommand
        End Get
    End Property

End Class
