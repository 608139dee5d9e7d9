#Region "IMPORTS"

Imports System.Collections.ObjectModel
Imports System.Collections.Specialized
Imports System.ComponentModel
Imports System.Data
Imports System.IO
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports System.Windows.Input
Imports System.Windows.Markup
Imports AxLanviVia
Imports GaldeLio.Common6
Imports GaldeLio.Common6.UI
Imports GaldeLio.Common6.UI.ModGeneral
Imports GaldeLio.Directory6
Imports GaldeLio.Licensing6
Imports GaldeLio.MyriadAXWrappers
Imports GaldeLio.MyriadAXWrappers.AXHelper
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadCore6.UI
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.UI
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadPlayoutCore6
Imports GaldeLio.MyriadPlayoutCore6.UI
Imports GaldeLio.MyriadPlayoutCore6.UI.SmoothEdit
Imports GaldeLio.MyriadPlayoutCore6.UI.SmoothEdit.Player
Imports GaldeLio.SmoothStream6
Imports Microsoft.Win32
Imports NetSparkle
Imports Prism.Commands
Imports Telerik.Windows.Controls
Imports Xceed.Wpf.Toolkit
Imports ___BRGeneral = GaldeLio.MyriadCore6.UI.___BRGeneral
Imports ___BRCommand = GaldeLio.MyriadCore6.UI.___BRCommand

#End Region

Partial Public Class SmoothEditWindow
    Inherits Window

#Region "FIELDS/PROPERTIES"

#Region "WINDOW MODE"

#End Region

#Region "LOOPS"

    ''' <summary>
    ''' Gets or sets the command to nudge the end of the selected Loop left
    ''' </summary>
    Public Property NudgeLoopEndLeftCommand As DelegateCommand(Of MediaLoopTiming)
        Get
            Return _NudgeLoopEndLeftCommand
        End Get
        Set(ByVal value As DelegateCommand(Of MediaLoopTiming))
            _NudgeLoopEndLeftCommand = value
        End Set
    End Property
    ''' <summary>
    ''' Gets whether we can nudge a loop back
    ''' </summary>
    Private Function CanNudgeLoopEndLeft(loopItem As MediaLoopTiming) As Boolean
        If loopItem Is Nothing Then Return False
        If _MediaItem Is Nothing Then Return False
        ' Disabled once the end is at or before the media start, since it cannot move further
        ' left.
        If loopItem.End <= _MediaItem.MediaLength.Start Then Return False
        Return True
    End Function
    ''' <summary>
    ''' Executed to nudge the loop end
    ''' </summary>
    Private Sub NudgeLoopEndLeft(loopItem As MediaLoopTiming)
        If loopItem Is Nothing Then Return
        If _MediaItem Is Nothing Then Return
        ' The playout state is read before the end moves. If it was playing, the loop is
        ' restarted so the new end is heard straight away.
        Dim currentlyPlayingOut As Boolean = _TransportStatus = SmoothEditTransportStatusEnum.PlayingOut
        ' The step is 20 ms, and 40 ms with either Shift key held. Example: end 10.000 s
        ' becomes 9.980 s, or 9.960 s with Shift.
        Dim nudgeAmount As Single = -0.02F
        'Check the shift keys
        If Keyboard.IsKeyDown(Key.LeftShift) Or Keyboard.IsKeyDown(Key.RightShift) Then
            nudgeAmount *= 2 'Double it
        End If
        'Nudge the end time
        Dim newEndTime As TimeSpan = loopItem.End.Add(TimeSpan.FromSeconds(nudgeAmount))
        'Bind to range
        If _MediaItem.MediaLength.HasLength Then
            ' The end is clamped to the media bounds only when the media has a known length.
            ' Without one, the nudged time is applied unclamped.
            newEndTime = ModGeneral.ToRange(newEndTime, _MediaItem.MediaLength.Start, _MediaItem.MediaLength.End)
        End If
        loopItem.End = newEndTime
        If currentlyPlayingOut Then Call PlayLoop(loopItem)
    End Sub


    ''' <summary>
    ''' Gets or sets the command to nudge the end of the selected Loop right
    ''' </summary>
    Public Property NudgeLoopEndRightCommand As DelegateCommand(Of MediaLoopTiming)
        Get
            Return _NudgeLoopEndRightCommand
        End Get
        Set(ByVal value As DelegateCommand(Of MediaLoopTiming))
            _NudgeLoopEndRightCommand = value
        End Set
    End Property
    ''' <summary>
    ''' Gets whether we can nudge a loop forward
    ''' </summary>
    Private Function CanNudgeLoopEndRight(loopItem As MediaLoopTiming) As Boolean
        If loopItem Is Nothing Then Return False
        If _MediaItem Is Nothing Then Return False
        ' Disabled once the end is at or past the media end.
        If loopItem.End >= _MediaItem.MediaLength.End Then Return False
        Return True
    End Function
    ''' <summary>
    ''' Executed to nudge the loop end forward
    ''' </summary>
    Private Sub NudgeLoopEndRight(loopItem As MediaLoopTiming)
        If loopItem Is Nothing Then Return
        If _MediaItem Is Nothing Then Return
        Dim currentlyPlayingOut As Boolean = _TransportStatus = SmoothEditTransportStatusEnum.PlayingOut
        ' The step is 20 ms, and 40 ms with Shift. Example: end 10.000 s becomes 10.020 s, or
        ' 10.040 s with Shift.
        Dim nudgeAmount As Single = 0.02F
        'Check the shift keys
        If Keyboard.IsKeyDown(Key.LeftShift) Or Keyboard.IsKeyDown(Key.RightShift) Then
            nudgeAmount *= 2 'Double it
        End If
        'Nudge the end time
        Dim newEndTime As TimeSpan = loopItem.End.Add(TimeSpan.FromSeconds(nudgeAmount))
        'Bind to range
        If _MediaItem.MediaLength.HasLength Then
            newEndTime = ModGeneral.ToRange(newEndTime, _MediaItem.MediaLength.Start, _MediaItem.MediaLength.End)
        End If
        loopItem.End = newEndTime
        If currentlyPlayingOut Then Call PlayLoop(loopItem)
    End Sub

#End Region

#Region "NOW PLAYING ITEMS"

    Private WithEvents _NowPlayingItems As TrulyObservableCollection(Of MediaNowPlayingItemViewModel)
    ''' <summary>
    ''' Gets or sets list of now playing items in from our media item
    ''' </summary>
    Public Property NowPlayingItems As TrulyObservableCollection(Of MediaNowPlayingItemViewModel)
        Get
            ' Created on first read, so this getter never returns Nothing. HasNowPlayingItems
            ' reads the field directly and does not create it.
            If _NowPlayingItems Is Nothing Then _NowPlayingItems = New TrulyObservableCollection(Of MediaNowPlayingItemViewModel)
            Return _NowPlayingItems
        End Get
        Set(value As TrulyObservableCollection(Of MediaNowPlayingItemViewModel))
            If _NowPlayingItems Is Nothing OrElse Not _NowPlayingItems.Equals(value) Then
                ' The field is WithEvents, so assigning it detaches the handlers below from
                ' the old collection and attaches them to the new one.
                _NowPlayingItems = value
                NotifyPropertyChanged("NowPlayingItems")
                NotifyPropertyChanged("HasNowPlayingItems")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Gets whether we have now playing items
    ''' </summary>
    Public ReadOnly Property HasNowPlayingItems As Boolean
        Get
            ' Reads the field rather than the property so checking emptiness never allocates a
            ' collection.
            Return _NowPlayingItems IsNot Nothing AndAlso _NowPlayingItems.Count > 0
        End Get
    End Property
    ''' <summary>
    ''' Handles the collection of now playing items changing
    ''' </summary>
    Private Sub _NowPlayingItems_CollectionChanged(sender As Object, e As NotifyCollectionChangedEventArgs) Handles _NowPlayingItems.CollectionChanged
        ' Only Replace updates a single marker here. Adds and removes go through
        ' AddNewNowPlayingItem and RemoveNowPlayingItem, which refresh markers themselves. The
        ' marker id is NowPlayingItemMarker plus the model's index in
        ' _MediaItem.NowPlayingItems, and a model not in that list (index -1) gets no marker
        ' update.
        If e.Action = NotifyCollectionChangedAction.Replace Then
            For Each item As MediaNowPlayingItemViewModel In e.NewItems
                'Get the index of the now playing item
                Dim nowPlayingIndex As Integer = _MediaItem.NowPlayingItems.IndexOf(item.Model)
                If nowPlayingIndex >= 0 Then
                    'Update the marker
                    UpdateMarker(MediaItemTimingPointsEnum.NowPlayingItemMarker + nowPlayingIndex)
                End If
            Next
        End If
        ' Every collection action, including Replace, Add, Remove and Reset, marks the item as
        ' edited and re-raises HasNowPlayingItems.
        NotifyPropertyChanged("HasNowPlayingItems")
        'Our item has edits
        IsEdited = True
    End Sub
    ''' <summary>
    ''' Handles the property changed event of a now playing item
    ''' </summary>
    Private Sub _NowPlayingItems_ItemPropertyChangedEvent(sender As Object, e As ComponentModel.PropertyChangedEventArgs) Handles _NowPlayingItems.ItemPropertyChangedEvent
        IsEdited = True
    End Sub

#Region "IMPORT/EXPORT"

    ''' <summary>
    ''' Gets the command to import now playing items from a "cue" file
    ''' </summary>
    Public ReadOnly Property ImportNowPlayingFromCueFileCommand As DelegateCommand
        Get
            Return _ImportNowPlayingFromCueFileCommand
        End Get
    End Property
    ''' <summary>
    ''' Gets or sets the command to add a NP item
    ''' </summary>
    Public Property AddNowPlayingItemCommand As DelegateCommand
        Get
            Return _AddNowPlayingItemCommand
        End Get
        Set(ByVal value As DelegateCommand)
            _AddNowPlayingItemCommand = value
        End Set
    End Property
    ''' <summary>
    ''' Gets whether we can add a NP item
    ''' </summary>
    Private Function CanAddNowPlayingItem() As Boolean
        ' Adding is blocked while the window is loading, and for media with no length.
        If _IsLoading Then Return False
        If _MediaItem Is Nothing Then Return False
        Return _MediaItem.HasLength
    End Function
    ''' <summary>
    ''' Adds a NP item from our selection, or an empty one if we have none
    ''' </summary>
    Private Sub AddNewNowPlayingItem()
        If _MediaItem Is Nothing Then Return
        Dim startTime As TimeSpan = SelectedStartTime
        Dim endTime As TimeSpan = SelectedEndTime
        ' With no selection, the section starts at the playhead and runs 210 seconds (3:30).
        ' Example: playhead at 1:00 gives 1:00 to 4:30 before the end is clamped to the media
        ' length.
        If Not HasMediaSelection Then
            'Start from the current position
            startTime = CurrentPosition
            'Add 3:30
            endTime = CurrentPosition.Add(TimeSpan.FromSeconds(210))
        End If
        'Check if if we don't have a now playing item in this period
        If _MediaItem.NowPlayingItems.Where(Function(l) CheckForNowPlayingItemOverlap(l, startTime, endTime) = True).Select(Function(l) l).Count > 0 Then
            ' The overlap test runs before the end time is clamped, so it uses the full 3:30
            ' window even when that runs past the media end.
            System.Windows.MessageBox.Show("You already have a Now Playing section for this period", ___BRGeneral.GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            Return
        End If
        'Bind the end time to our media item length
        endTime = ToRange(endTime, startTime, _MediaItem.MediaLength.End)
        'Add a new now playing item to the media item (And our view model)
        Dim newNowPlayingItem As New MediaNowPlayingItem(startTime, endTime) With {.ItemTitle = "Now Playing"}
        'Make sure the title is unique
        Dim counter As Int32 = 1
        ' The base title stays "Now Playing" throughout the loop, so the suffix never piles
        ' up. A title counts as taken when it matches an item's ItemTitle, or its SongTitle
        ' when ItemTitle is empty. Example: "Now Playing" and "Now Playing 2" exist, so the
        ' new item gets "Now Playing 3".
        Dim originalTitle As String = newNowPlayingItem.ItemTitle
        Do
            If _MediaItem.NowPlayingItems.Where(Function(l) If(Not String.IsNullOrEmpty(l.ItemTitle), l.ItemTitle, l.SongTitle) = originalTitle).ToList.Count = 0 Then
                newNowPlayingItem.ItemTitle = originalTitle
                Exit Do
            End If
            counter += 1
            ' The counter starts at 2 on the first clash, so no item is ever named "Now
            ' Playing 1".
            originalTitle = newNowPlayingItem.ItemTitle + " " + counter.ToInvariantString
        Loop
        ' The model list and the view-model list are kept in step by adding to both. Marker
        ' ids are based on the model list's indices.
        _MediaItem.NowPlayingItems.Add(newNowPlayingItem)
        NowPlayingItems.Add(New MediaNowPlayingItemViewModel(newNowPlayingItem))
        'Sort the now playing markers
        _MediaItem.UpdateNowPlayingItemMarkers()
        'Add a marker
        UpdateMarker(MediaItemTimingPointsEnum.NowPlayingItemMarker + _MediaItem.NowPlayingItems.Count - 1)
        'Update our nudging logic
        NudgeNowPlayingItemStartLeftCommand.RaiseCanExecuteChanged()
        NudgeNowPlayingItemStartRightCommand.RaiseCanExecuteChanged()
        NudgeNowPlayingItemEndLeftCommand.RaiseCanExecuteChanged()
        NudgeNowPlayingItemEndRightCommand.RaiseCanExecuteChanged()
    End Sub

    ''' <summary>
    ''' Gets or sets the command to remove a NP
    ''' </summary>
    Public Property RemoveNowPlayingItemCommand As DelegateCommand(Of MediaNowPlayingItemViewModel)
        Get
            Return _RemoveNowPlayingItemCommand
        End Get
        Set(ByVal value As DelegateCommand(Of MediaNowPlayingItemViewModel))
            _RemoveNowPlayingItemCommand = value
        End Set
    End Property
    ''' <summary>
    ''' Remove a NP item
    ''' </summary>
    Private Sub RemoveNowPlayingItem(item As MediaNowPlayingItemViewModel)
        If _MediaItem Is Nothing Then Return
        If item Is Nothing Then Return
        ' Removed from both lists so they stay in step. Later items' indices shift down by
        ' one, which is why every marker is rebuilt below and not just one.
        _MediaItem.NowPlayingItems.Remove(item.Model)
        NowPlayingItems.Remove(item)
        'Update everything
        _MediaItem.UpdateNowPlayingItemMarkers()
        UpdateMarkers()
    End Sub

    Public Property PlayNowPlayingItemCommand As DelegateCommand(Of MediaNowPlayingItemViewModel)
        Get
            Return _PlayNowPlayingItemCommand
        End Get
        Set(ByVal value As DelegateCommand(Of MediaNowPlayingItemViewModel))
            _PlayNowPlayingItemCommand = value
        End Set
    End Property

    Public Property ZoomNowPlayingItemCommand As DelegateCommand(Of MediaNowPlayingItemViewModel)
        Get
            Return _ZoomNowPlayingItemCommand
        End Get
        Set(ByVal value As DelegateCommand(Of MediaNowPlayingItemViewModel))
            _ZoomNowPlayingItemCommand = value
        End Set
    End Property
    ''' <summary>
    ''' Zooms our visible area to the size of the NP item
    ''' </summary>
    Private Sub ZoomNowPlayingItem(item As MediaNowPlayingItemViewModel)
        If _MediaItem Is Nothing Then Return
        If item Is Nothing Then Return
        'Set the selection
        SetSelection(item.Model.Start, item.Model.Length)
        'Zoom in
        ZoomExecute(SmoothEditZoomModeEnum.ToSelection)
        ' The editor is redrawn so the new zoom and selection are shown.
        _AxEditor.Editor.Refresh()
    End Sub

    ''' <summary>
    ''' Gets or sets the command to nudge the start of the selected now playing item left
    ''' </summary>
    Public Property NudgeNowPlayingItemStartLeftCommand As DelegateCommand(Of MediaNowPlayingItemViewModel)
        Get
            Return _NudgeNowPlayingItemStartLeftCommand
        End Get
        Set(ByVal value As DelegateCommand(Of MediaNowPlayingItemViewModel))
            _NudgeNowPlayingItemStartLeftCommand = value
        End Set
    End Property
    ''' <summary>
    ''' Gets whether we can nudge an item start left
    ''' </summary>
    Private Function CanNudgeNowPlayingItemStartLeft(item As MediaNowPlayingItemViewModel) As Boolean
        If item Is Nothing Then Return False
        If _MediaItem Is Nothing Then Return False
        ' Disabled once the start reaches the media start.
        If item.Model.Start <= _MediaItem.MediaLength.Start Then Return False
        Return True
    End Function
    ''' <summary>
    ''' Performs the nudge of the item start time left
    ''' </summary>
    Private Sub NudgeNowPlayingItemStartLeft(item As MediaNowPlayingItemViewModel)
        If item Is Nothing Then Return
        If _MediaItem Is Nothing Then Return
        Dim currentlyPlayingOut As Boolean = _TransportStatus = SmoothEditTransportStatusEnum.PlayingOut
        Dim nudgeAmount As Single = -1 * NUDGE_NOWPLAYING
        'Check the shift keys
        If Keyboard.IsKeyDown(Key.LeftShift) Or Keyboard.IsKeyDown(Key.RightShift) Then
            nudgeAmount *= 2 'Double it
        End If
        'Nudge the start time
        Dim newStartTime As TimeSpan = item.Model.Start.Add(TimeSpan.FromSeconds(nudgeAmount))
        'Bind to range
        If _MediaItem.MediaLength.HasLength Then
            ' Clamped to the media bounds only when the media has a length. The item's own end
            ' is not used as a bound.
            newStartTime = ModGeneral.ToRange(newStartTime, _MediaItem.MediaLength.Start, _MediaItem.MediaLength.End)
        End If
        item.Model.Start = newStartTime
        ' If playout was running before the change, the section is replayed with its new
        ' start.
        If currentlyPlayingOut Then Call PlayNowPlayingItem(item)
    End Sub

    ''' <summary>
    ''' Gets or sets the command to nudge the start of the selected now playing item right
    ''' </summary>
    Public Property NudgeNowPlayingItemStartRightCommand As DelegateCommand(Of MediaNowPlayingItemViewModel)
        Get
            Return _NudgeNowPlayingItemStartRightCommand
        End Get
        Set(ByVal value As DelegateCommand(Of MediaNowPlayingItemViewModel))
            _NudgeNowPlayingItemStartRightCommand = value
        End Set
    End Property
    ''' <summary>
    ''' Gets whether we can nudge an item start forward
    ''' </summary>
    Private Function CanNudgeNowPlayingItemStartRight(item As MediaNowPlayingItemViewModel) As Boolean
        If item Is Nothing Then Return False
        If _MediaItem Is Nothing Then Return False
        ' Enabled until the start reaches the media end. The start is not limited to the
        ' item's own end here.
        If item.Model.Start >= _MediaItem.MediaLength.End Then Return False
        Return True
    End Function
    ''' <summary>
    ''' Performs the nudge of the item start time right
    ''' </summary>
    Private Sub NudgeNowPlayingItemStartRight(item As MediaNowPlayingItemViewModel)
        If item Is Nothing Then Return
        If _MediaItem Is Nothing Then Return
        Dim currentlyPlayingOut As Boolean = _TransportStatus = SmoothEditTransportStatusEnum.PlayingOut
        Dim nudgeAmount As Single = NUDGE_NOWPLAYING
        'Check the shift keys
        If Keyboard.IsKeyDown(Key.LeftShift) Or Keyboard.IsKeyDown(Key.RightShift) Then
            nudgeAmount *= 2 'Double it
        End If
        'Nudge the start time
        Dim newStartTime As TimeSpan = item.Model.Start.Add(TimeSpan.FromSeconds(nudgeAmount))
        'Bind to range
        If _MediaItem.MediaLength.HasLength Then
            newStartTime = ModGeneral.ToRange(newStartTime, _MediaItem.MediaLength.Start, _MediaItem.MediaLength.End)
        End If
        item.Model.Start = newStartTime
        If currentlyPlayingOut Then Call PlayNowPlayingItem(item)
    End Sub

    ''' <summary>
    ''' Gets or sets the command to nudge the end of the selected now playing item left
    ''' </summary>
    Public Property NudgeNowPlayingItemEndLeftCommand As DelegateCommand(Of MediaNowPlayingItemViewModel)
        Get
            Return _NudgeNowPlayingItemEndLeftCommand
        End Get
        Set(ByVal value As DelegateCommand(Of MediaNowPlayingItemViewModel))
            _NudgeNowPlayingItemEndLeftCommand = value
        End Set
    End Property
    ''' <summary>
    ''' Gets whether we can nudge an item end left
    ''' </summary>
    Private Function CanNudgeNowPlayingItemEndLeft(item As MediaNowPlayingItemViewModel) As Boolean
        If item Is Nothing Then Return False
        If _MediaItem Is Nothing Then Return False
        ' Disabled when the section has zero or negative length.
        If item.Model.Length <= TimeSpan.Zero Then Return False
        Return True
    End Function
    ''' <summary>
    ''' Performs the nudge of the item end time left
    ''' </summary>
    Private Sub NudgeNowPlayingItemEndLeft(item As MediaNowPlayingItemViewModel)
        If item Is Nothing Then Return
        If _MediaItem Is Nothing Then Return
        Dim currentlyPlayingOut As Boolean = _TransportStatus = SmoothEditTransportStatusEnum.PlayingOut
        Dim nudgeAmount As Single = -1 * NUDGE_NOWPLAYING
        'Check the shift keys
        If Keyboard.IsKeyDown(Key.LeftShift) Or Keyboard.IsKeyDown(Key.RightShift) Then
            nudgeAmount *= 2 'Double it
        End If
        'Nudge the end time
        Dim newEndTime As TimeSpan = item.Model.End.Add(TimeSpan.FromSeconds(nudgeAmount))
        'Bind to range
        If _MediaItem.MediaLength.HasLength Then
            ' Clamped to the media range only, not to the item's start.
            newEndTime = ModGeneral.ToRange(newEndTime, _MediaItem.MediaLength.Start, _MediaItem.MediaLength.End)
        End If
        item.Model.End = newEndTime
        If currentlyPlayingOut Then Call PlayNowPlayingItem(item)
    End Sub

    ''' <summary>
    ''' Gets or sets the command to nudge the end of the selected now playing item right
    ''' </summary>
    Public Property NudgeNowPlayingItemEndRightCommand As DelegateCommand(Of MediaNowPlayingItemViewModel)
        Get
            Return _NudgeNowPlayingItemEndRightCommand
        End Get
        Set(ByVal value As DelegateCommand(Of MediaNowPlayingItemViewModel))
            _NudgeNowPlayingItemEndRightCommand = value
        End Set
    End Property
    ''' <summary>
    ''' Gets whether we can nudge an item end forward
    ''' </summary>
    Private Function CanNudgeNowPlayingItemEndRight(item As MediaNowPlayingItemViewModel) As Boolean
        If item Is Nothing Then Return False
        If _MediaItem Is Nothing Then Return False
        ' Disabled once the end reaches the media end.
        If item.Model.End >= _MediaItem.MediaLength.End Then Return False
        Return True
    End Function
    ''' <summary>
    ''' Performs the nudge of the item end time right
    ''' </summary>
    Private Sub NudgeNowPlayingItemEndRight(item As MediaNowPlayingItemViewModel)
        If item Is Nothing Then Return
        If _MediaItem Is Nothing Then Return
        Dim currentlyPlayingOut As Boolean = _TransportStatus = SmoothEditTransportStatusEnum.PlayingOut
        Dim nudgeAmount As Single = NUDGE_NOWPLAYING
        'Check the shift keys
        If Keyboard.IsKeyDown(Key.LeftShift) Or Keyboard.IsKeyDown(Key.RightShift) Then
            nudgeAmount *= 2 'Double it
        End If
        'Nudge the end time
        Dim newEndTime As TimeSpan = item.Model.End.Add(TimeSpan.FromSeconds(nudgeAmount))
        'Bind to range
        If _MediaItem.MediaLength.HasLength Then
            newEndTime = ModGeneral.ToRange(newEndTime, _MediaItem.MediaLength.Start, _MediaItem.MediaLength.End)
        End If
        item.Model.End = newEndTime
        If currentlyPlayingOut Then Call PlayNowPlayingItem(item)
    End Sub

#End Region

#End Region


    ''' <summary>
    ''' Displays the restrictions tab
    ''' </summary>
    Private Sub MediaEditorCategorisationControl_OnShowSchedulingRestrictionsClicked(sender As Object, e As EventArgs)
        ' Goes through the command so the categorisation control and any bound UI open the tab
        ' the same way.
        ShowSchedulingRestrictionsCommand.Execute()
    End Sub

    Public ReadOnly Property ShowSchedulingRestrictionsCommand As DelegateCommand
        Get
            Return _ShowSchedulingRestrictionsCommand
        End Get
    End Property
    ''' <summary>
    ''' Shows the scheduling restrictions tab
    ''' </summary>
    Private Sub ShowSchedulingRestrictions()
        'Select our tab
        Try
            RestrictionsTabItem.IsSelected = True
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Handles the preview mouse down event for an hour restrictions cell
    ''' </summary>
    Private Sub HourRestrictionsCell_PreviewMouseDown(sender As Object, e As MouseButtonEventArgs)
        ' This runs before the grid changes its selection, so it captures the state the
        ' pressed cell had when the press began. Non-zero is stored as True.
        If TypeOf sender Is DataGridCell Then
            Dim dgCell As DataGridCell = CType(sender, DataGridCell)
            'Get the parent column
            Dim dgcol As DataGridColumn = dgCell.Column
            If dgcol IsNot Nothing Then
                Dim colIndex As Integer = dgcol.DisplayIndex
                ' Only display columns 0 to 23 are hour cells. A press elsewhere leaves the
                ' down value unset.
                If IsInRange(colIndex, 0, 23) Then
                    'Get the item's context
                    Dim daytoggles As DayHourRestriction = TryCast(dgCell.DataContext, DayHourRestriction)
                    If daytoggles IsNot Nothing Then
                        'Store the cell check value
                        _HourRestrictionsCellDownValue = daytoggles.HourRestrictions(colIndex) <> 0
                        dgCell = Nothing
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Handles the mouse up event that toggles the hour restrictions cell
    ''' </summary>
    Private Sub HourRestrictionsGrid_PreviewMouseUp(sender As Object, e As MouseButtonEventArgs) Handles HourRestrictionsGrid.PreviewMouseUp

        'We have edits
        IsEdited = True

        ' A click on a column header selects that hour's cell in every row. The loop below
        ' then toggles the whole column, taking its new value from the first row it visits.
        Dim dch As DataGridColumnHeader = TryCast(CType(e, RoutedEventArgs)?.OriginalSource, DataGridColumnHeader)
        If dch IsNot Nothing Then
            'Ensure no individually selected cells are selected
            HourRestrictionsGrid.SelectedCells.Clear()
            'Add all cells in this column to the selected cells
            For Each item In HourRestrictionsGrid.Items
                ' One cell per row is added for the header's column. Any earlier cell
                ' selection was cleared just above, so only this column is affected.
                HourRestrictionsGrid.SelectedCells.Add(New DataGridCellInfo(item, dch.Column))
            Next
        End If

        Dim newCellValue As Integer?
        'If the value is known, toggle it
        If _HourRestrictionsCellDownValue IsNot Nothing Then
            ' The pressed cell's state is inverted. Non-zero (True) gives 0 and zero gives 1,
            ' so pressing an active hour clears the whole selection.
            newCellValue = If(_HourRestrictionsCellDownValue, 0, 1)
        End If
        ' Cleared straight away so a later header click, which never records a down value,
        ' does not reuse the state from an earlier cell press.
        _HourRestrictionsCellDownValue = Nothing
        'Toggle the selected cells
        For Each selectedCell As DataGridCellInfo In HourRestrictionsGrid.SelectedCells
            ' DisplayIndex is used as the hour index into HourRestrictions. The first 24
            ' displayed columns must therefore be hours 0 to 23 in order, and other columns
            ' are skipped.
            Dim dayColOffset As Integer = selectedCell.Column.DisplayIndex
            If IsInRange(dayColOffset, 0, 23) Then
                ' The value applied to every selected cell is fixed once per mouse-up. It
                ' comes from the pressed cell when one was recorded, otherwise from the first
                ' valid cell met here, so a drag or column selection sets every cell the same
                ' way instead of flipping each one. Example: press an "on" cell and drag
                ' across three cells, one of which is already off, and all three end up 0.
                Dim selectedItem As DayHourRestriction = TryCast(selectedCell.Item, DayHourRestriction)
                If selectedItem IsNot Nothing Then
                    'Get the new value (The first item we find)
                    If newCellValue Is Nothing Then newCellValue = If(selectedItem.HourRestrictions(dayColOffset) = 0, 1, 0)
                    'Set the value
                    selectedItem.HourRestrictions(dayColOffset) = newCellValue
                End If
            End If
        Next
        'Unselect our selected items in the grid
        HourRestrictionsGrid.SelectedCells.Clear()

    End Sub

    ''' <summary>
    ''' Gets or sets the collection of hour restriction presets
    ''' </summary>
    Public Property HourRestrictionsPresets As ObservableCollection(Of PresetItem)
        Get
            Return _HourRestrictionsPresets
        End Get
        Set(value As ObservableCollection(Of PresetItem))
            ' The change notice is sent only when the collection instance differs, or when the
            ' current one is Nothing.
            If _HourRestrictionsPresets Is Nothing OrElse Not _HourRestrictionsPresets.Equals(value) Then
                _HourRestrictionsPresets = value
                NotifyPropertyChanged("HourRestrictionsPresets")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the currently selected hour restrictions preset
    ''' </summary>
    Public Property SelectedHourRestrictionPreset As PresetItem
        Get
            Return _SelectedHourRestrictionPreset
        End Get
        Set(value As PresetItem)
            ' Any change of the selected preset changes whether apply, delete and save can
            ' run, so all three are re-evaluated.
            If _SelectedHourRestrictionPreset Is Nothing OrElse Not _SelectedHourRestrictionPreset.Equals(value) Then
                _SelectedHourRestrictionPreset = value
                NotifyPropertyChanged("SelectedHourRestrictionPreset")
                'Update the preset commands
                ApplyHourRestrictionsPresetCommand.RaiseCanExecuteChanged()
                DeleteHourRestrictionsPresetCommand.RaiseCanExecuteChanged()
                SaveHourRestrictionsPresetCommand.RaiseCanExecuteChanged()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Gets the command to apply an hour restrictions preset
    ''' </summary>
    Public ReadOnly Property ApplyHourRestrictionsPresetCommand As DelegateCommand(Of MediaItemPerStationDetails)
        Get
            Return _ApplyHourRestrictionsPresetCommand
        End Get
    End Property
    ''' <summary>
    ''' Gets whether we can apply an hour restrictions preset
    ''' </summary>
    Private Function CanExecuteApplyHourRestrictionsPreset(ByVal stationItem As MediaItemPerStationDetails) As Boolean
        ' Applying needs only a selected preset. The station argument is not checked.
        Return SelectedHourRestrictionPreset IsNot Nothing
    End Function

#End Region

End Class
