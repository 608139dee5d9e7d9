' Drives the options side of the schedule log view: it numbers and labels the process steps for
' the current schedule mode, sets the start and end of the range through a dialog or a preset
' range, edits the day-by-hour restriction grid with press-and-release gestures, and reorders song
' and link categories. ScheduleMode is the hub, and changing it refreshes the date display, the
' step captions, the start command and IsPassOrderEditable. The category list handlers keep
' SelectedCategory current, and its setter re-evaluates both move commands. InitialiseCancellation
' makes a fresh cancellation source for a run, and CancelProcess trips and drops it; both refresh
' IsCancellable and the cancel command.
Imports System.ComponentModel
Imports System.Threading
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports System.Windows.Input
Imports GaldeLio.Common6
Imports GaldeLio.Common6.UI
Imports GaldeLio.MyriadDatabaseCore6.Scheduling
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadMediaEngineCore6.UI
Imports Prism.Commands

Namespace Scheduling

    Partial Public Class ScheduleLogView
        Inherits System.Windows.Controls.UserControl

        Implements INotifyPropertyChanged
        Implements IViewTileLogEditable
        Implements IViewTileStation
        Implements IViewTileDatabase

#Region "Fields"

#End Region

#Region "Methods"

        ''' <summary>
        ''' Sets the step prefix, caption and checkbox visibility of each task in Params for the
        ''' current ScheduleMode. Only the properties named in the matching branch are written, so
        ''' values set by an earlier mode stay on tasks that the new mode leaves alone. Inside the
        ''' With block, a leading dot and an explicit Params both refer to the same object.
        ''' </summary>
        Private Sub UpdateTaskCaptions()
            With Params
                Select Case ScheduleMode

                    Case ScheduleLogViewModeEnum.Schedule
                        ' The create task's caption and the step numbering depend on whether the
                        ' station imports its main log and gives log files priority.
                        If Log.StationSettings.MainLogs.IsImportEnabled AndAlso Log.StationSettings.LogImport.Priority = StationSettings.LogImportPriorityEnum.LogFile Then
                            .CreateScheduleTask.Caption = My.Resources.DatabaseResources.ImportLogFromLogFilesText
                            Params.ScheduleAdvertsTask.CaptionPrefix = My.Resources.DatabaseResources.Step2ColonText
                            Params.ShowWarningsTask.CaptionPrefix = My.Resources.DatabaseResources.Step3ColonText
                            Dim step_index As Integer = 3
                            If DisplayShowScheduledLogOption Then
                                Params.ShowScheduledLogTask.CaptionPrefix = String.Format(My.Resources.DatabaseResources.StepValueColonText, step_index)
                                step_index += 1
                            End If
                            Params.StationExportsTask.CaptionPrefix = String.Format(My.Resources.DatabaseResources.StepValueColonText, step_index)
                            step_index += 1
                            Params.StationExportsTask.ShowCheckBox = True
                        Else
                            ' Numbering here starts at step 4 and each later task takes the next
                            ' free number. For example, with the scheduled-log option shown,
                            ' adverts get step 4, warnings step 5, the scheduled log step 6 and
                            ' exports step 7; with the option hidden, exports move up to step 6.
                            Dim step_index As Integer = 4
                            .CreateScheduleTask.Caption = My.Resources.DatabaseResources.CreateImportScheduleTemplateText
                            Params.ScheduleAdvertsTask.CaptionPrefix = String.Format(My.Resources.DatabaseResources.StepValueColonText, step_index)
                            step_index += 1
                            Params.ShowWarningsTask.CaptionPrefix = String.Format(My.Resources.DatabaseResources.StepValueColonText, step_index)
                            step_index += 1
                            ' The scheduled-log step takes a number only when the option is
                            ' displayed, so the exports step never leaves a gap in the sequence.
                            If DisplayShowScheduledLogOption Then
                                Params.ShowScheduledLogTask.CaptionPrefix = String.Format(My.Resources.DatabaseResources.StepValueColonText, step_index)
                                step_index += 1
                            End If
                            Params.StationExportsTask.CaptionPrefix = String.Format(My.Resources.DatabaseResources.StepValueColonText, step_index)
                            step_index += 1
                            Params.StationExportsTask.ShowCheckBox = True
                        End If

                        .ScheduleSongsTask.Caption = My.Resources.DatabaseResources.ScheduleSongsFromTheseCategoriesInThisOrderColonText

                        .ScheduleLinksTask.Caption = My.Resources.DatabaseResources.ScheduleLinksFromTheseCategoriesInThisOrderColonText

                        ' The station's ScheduleAdverts setting decides whether the adverts step
                        ' schedules adverts into the breaks or only merges breaks taken from
                        ' advert log files.
                        If Log.StationSettings.Scheduling.ScheduleAdverts Then
                            .ScheduleAdvertsTask.Caption = My.Resources.SchedulingResources.ScheduleAdvertsIntoAdvertBreaksText
                        Else
                            .ScheduleAdvertsTask.Caption = My.Resources.SchedulingResources.MergeTheAdvertBreaksFromAdvertLogFilesText
                        End If
                        .ScheduleAdvertsTask.ShowCheckBox = True
                    ' Unscheduling reuses the song, link and advert tasks and changes only their
                    ' wording. The advert step becomes a removal of every advert from the breaks.
                    Case ScheduleLogViewModeEnum.UnSchedule
                        .ScheduleSongsTask.Caption = My.Resources.DatabaseResources.UnscheduleSongsFromTheseCategoriesColonText
                        .ScheduleLinksTask.Caption = My.Resources.DatabaseResources.UnscheduleLinksFromTheseCategoriesColonText
                        .ScheduleAdvertsTask.CaptionPrefix = My.Resources.DatabaseResources.Step4Text
                        .ScheduleAdvertsTask.Caption = My.Resources.SchedulingResources.RemoveAllAdvertsFromTheAdvertBreaksText
                        .ScheduleAdvertsTask.ShowCheckBox = True
                    Case ScheduleLogViewModeEnum.Refresh
                        .ShowWarningsTask.CaptionPrefix = My.Resources.DatabaseResources.Step2ColonText
                        .ShowScheduledLogTask.CaptionPrefix = My.Resources.DatabaseResources.Step3ColonText
                        .StationExportsTask.CaptionPrefix = My.Resources.DatabaseResources.Step4ColonText
                        Params.StationExportsTask.ShowCheckBox = True
                    Case ScheduleLogViewModeEnum.ScheduleAdverts
                        Params.ScheduleAdvertsTask.CaptionPrefix = My.Resources.DatabaseResources.Step1ColonText
                        Params.ScheduleAdvertsTask.ShowCheckBox = False
                        ' This is the only branch that guards Log and its settings with
                        ' null-conditional access, and it falls back to the merge caption when any
                        ' part of that chain is missing.
                        If Log?.StationSettings?.Scheduling IsNot Nothing AndAlso Log.StationSettings.Scheduling.ScheduleAdverts Then
                            Params.ScheduleAdvertsTask.Caption = My.Resources.SchedulingResources.ScheduleAndReMergeExistingHoursText
                        Else
                            Params.ScheduleAdvertsTask.Caption = My.Resources.SchedulingResources.MergeAdvertBreaksText
                        End If
                        .ShowWarningsTask.CaptionPrefix = My.Resources.DatabaseResources.Step2ColonText
                        .ShowScheduledLogTask.CaptionPrefix = My.Resources.DatabaseResources.Step3ColonText
                        .StationExportsTask.CaptionPrefix = My.Resources.DatabaseResources.Step4ColonText
                        Params.StationExportsTask.ShowCheckBox = True
                    Case ScheduleLogViewModeEnum.RemoveAdverts
                        .ScheduleAdvertsTask.CaptionPrefix = My.Resources.DatabaseResources.Step1ColonText
                        .ScheduleAdvertsTask.Caption = My.Resources.SchedulingResources.RemoveAllAdvertsFromTheAdvertBreaksText
                    ' When the only step is sending to playout, the export task loses its checkbox
                    ' and is forced active, so it cannot be switched off.
                    Case ScheduleLogViewModeEnum.SendToPlayout
                        Params.StationExportsTask.CaptionPrefix = My.Resources.DatabaseResources.Step1ColonText
                        Params.StationExportsTask.ShowCheckBox = False
                        Params.StationExportsTask.IsActive = True
                End Select
            End With
        End Sub

        Private Sub FromDateTimeButton_Click(sender As Object, e As RoutedEventArgs) Handles FromDateTimeButton.Click
            ' Params holds the range in UTC, so it is converted to local time for the dialog. The
            ' chosen value is read back from cur_dt and stored as UTC only when the dialog is
            ' confirmed.
            Dim cur_dt As DateTime = Params.StartDateTimeUtc.ToLocalTime

            ' The hour-only option is passed so the start can be picked in whole hours.
            If SelectDateTimeWindow.Show(Me, cur_dt, My.Resources.DatabaseResources.ScheduleFromText, "Select date/time", New SelectDateTimeWindow.SelectDateTimeWindowParams With
                                         {.TimeCanOnlySelectHours = True}) Then
                Params.StartDateTimeUtc = cur_dt.ToUniversalTime
            End If
        End Sub

        Private Sub ToDateTimeButton_Click(sender As Object, e As RoutedEventArgs) Handles ToDateTimeButton.Click
            ' This mirrors the start button for the end of the range, with the same local and UTC
            ' conversion.
            Dim cur_dt As DateTime = Params.EndDateTimeUtc.ToLocalTime

            If SelectDateTimeWindow.Show(Me, cur_dt, My.Resources.DatabaseResources.ScheduleToText, "Select date/time", New SelectDateTimeWindow.SelectDateTimeWindowParams With
                                         {.TimeCanOnlySelectHours = True}) Then
                Params.EndDateTimeUtc = cur_dt.ToUniversalTime
            End If
        End Sub

        ''' <summary>
        ''' Bound command that applies one of the preset date ranges through SelectDateRange.
        ''' </summary>
        Public ReadOnly Property SelectDateRangeCommand As DelegateCommand(Of ScheduleLogViewDateTimeSelectionEnum?)
            Get
                Return _SelectDateRangeCommand
            End Get
        End Property

        ''' <summary>
        ''' Replaces the start and end of the range with a preset period. Every end is one second
        ''' before the next period begins, so ranges are inclusive, for example 00:00:00 to 23:59:59
        ''' local time for Today. A null range leaves Params untouched.
        ''' </summary>
        Public Sub SelectDateRange(range As ScheduleLogViewDateTimeSelectionEnum?)
            If range Is Nothing Then Return
            ' The culture's first weekday decides where This Week and Next Week begin.
            Dim first_day_of_week As DayOfWeek = System.Threading.Thread.CurrentThread.CurrentCulture.DateTimeFormat.FirstDayOfWeek
            Dim first_day_of_this_week As DateTime
            With DateTime.Today
                ' The DayOfWeek enum counts Sunday as 0, so a Sunday under a Monday-first culture
                ' belongs to the week that began six days earlier. For example, Sunday the 14th
                ' maps to Monday the 8th.
                If .DayOfWeek = DayOfWeek.Sunday Then
                    If first_day_of_week = DayOfWeek.Monday Then
                        'The 6 days before this
                        first_day_of_this_week = .Date.AddDays(-6)
                    Else
                        first_day_of_this_week = .Date
                    End If
                Else
                    ' On other days the week start is found by going back by the difference in
                    ' weekday numbers. For example, Wednesday (3) under a Monday-first culture (1)
                    ' goes back 2 days to Monday.
                    first_day_of_this_week = .Date.AddDays(0 - (.DayOfWeek - first_day_of_week))
                End If
            End With

            Select Case range
                Case ScheduleLogViewDateTimeSelectionEnum.Today
                    ' The local midnight is converted to UTC, so the stored UTC values follow the
                    ' machine's time zone offset.
                    _Params.StartDateTimeUtc = DateTime.Now.Date.ToUniversalTime
                    _Params.EndDateTimeUtc = DateTime.Now.Date.AddDays(1).AddSeconds(-1).ToUniversalTime
                Case ScheduleLogViewDateTimeSelectionEnum.Tomorrow
                    _Params.StartDateTimeUtc = DateTime.Now.Date.AddDays(1).ToUniversalTime
                    _Params.EndDateTimeUtc = DateTime.Now.Date.AddDays(2).AddSeconds(-1).ToUniversalTime
                Case ScheduleLogViewDateTimeSelectionEnum.ThisWeek
                    _Params.StartDateTimeUtc = first_day_of_this_week.ToUniversalTime
                    ' The week end is worked out by adding seven days to the UTC start, so it lies
                    ' exactly 7 × 24 hours minus one second after the start.
                    _Params.EndDateTimeUtc = _Params.StartDateTimeUtc.AddDays(7).AddSeconds(-1)
                Case ScheduleLogViewDateTimeSelectionEnum.NextWeek
                    _Params.StartDateTimeUtc = first_day_of_this_week.AddDays(7).ToUniversalTime
                    _Params.EndDateTimeUtc = _Params.StartDateTimeUtc.AddDays(7).AddSeconds(-1)
                Case ScheduleLogViewDateTimeSelectionEnum.Next2Weeks
                    ' Next 2 Weeks begins at the same point as Next Week, the start of the
                    ' following week, and runs 14 days.
                    _Params.StartDateTimeUtc = first_day_of_this_week.AddDays(7).ToUniversalTime
                    _Params.EndDateTimeUtc = _Params.StartDateTimeUtc.AddDays(14).AddSeconds(-1)
            End Select
        End Sub


        ''' <summary>
        ''' Records the restriction value of the pressed cell in an hour column (display indexes 0
        ''' to 23). The release handler uses it to decide the value that every selected cell
        ''' receives. Presses outside these columns, or on rows that are not DayHourRestriction
        ''' items, record nothing.
        ''' </summary>
        Private Sub HourRestrictionsCell_PreviewMouseDown(sender As Object, e As MouseButtonEventArgs)
            If TypeOf sender Is DataGridCell Then
                With CType(sender, DataGridCell)
                    Dim cell_index As Integer? = .Column?.DisplayIndex
                    If cell_index IsNot Nothing AndAlso IsInRange(cell_index.Value, 0, 23) Then
                        Dim days_hours As DayHourRestriction = TryCast(.DataContext, DayHourRestriction)
                        If days_hours IsNot Nothing Then
                            _HourRestrictionsCellDownValue = days_hours.HourRestrictions(cell_index)
                        End If
                    End If
                End With
            End If
        End Sub

        ''' <summary>
        ''' Completes a press-and-release gesture on the hour grid by writing one value into every
        ''' selected hour cell, then clears the selection.
        ''' </summary>
        Private Sub HourRestrictionsGrid_PreviewMouseUp(sender As Object, e As MouseButtonEventArgs) Handles HourRestrictionsGrid.PreviewMouseUp
            'We want to set a block of cells. The user has clicked down on column, and up on another cell or columm
            Dim up_column_header As DataGridColumnHeader = TryCast(e?.OriginalSource, DataGridColumnHeader)
            Dim up_value As Integer?
            ' Releasing on a column header replaces the selection with that hour's cell in every
            ' row, so the whole column is set together.
            If up_column_header IsNot Nothing Then
                'We've mouse up'd a column header
                HourRestrictionsGrid.SelectedCells.Clear()
                For Each row As Object In HourRestrictionsGrid.Items
                    HourRestrictionsGrid.SelectedCells.Add(New DataGridCellInfo(row, up_column_header.Column))
                Next
            End If
            ' When a press was recorded, the new value is the opposite of the pressed cell: 0 if
            ' it was set, 1 otherwise. Dragging from a set cell therefore clears the block, and
            ' dragging from a clear cell sets it.
            If _HourRestrictionsCellDownValue IsNot Nothing Then
                up_value = If(_HourRestrictionsCellDownValue, 0, 1)
            End If
            ' The recorded press is cleared before the loop, so each gesture starts from a fresh
            ' value.
            _HourRestrictionsCellDownValue = Nothing

            For Each ci As DataGridCellInfo In HourRestrictionsGrid.SelectedCells
                Dim cell_index As Integer = ci.Column.DisplayIndex
                If IsInRange(cell_index, 0, 23) Then
                    Dim days_hours As DayHourRestriction = TryCast(ci.Item, DayHourRestriction)
                    If days_hours IsNot Nothing Then
                        ' With no recorded press, for example a press made on a header, the first
                        ' valid selected cell decides. Its opposite value is then used for all
                        ' remaining cells, so the block ends up uniform.
                        If up_value Is Nothing Then
                            up_value = If(days_hours.HourRestrictions(cell_index), 0, 1)
                        End If
                        days_hours.HourRestrictions(cell_index) = up_value
                    End If
                End If
            Next
            HourRestrictionsGrid.SelectedCells.Clear()
        End Sub

#Region "MoveCategoryUpCommand"

        ''' <summary>
        ''' Moves the selected category one place earlier in whichever list, song or link, contains
        ''' it.
        ''' </summary>
        Public ReadOnly Property MoveCategoryUpCommand As DelegateCommand(Of Object)
            Get
                Return _MoveCategoryUpCommand
            End Get
        End Property

        ''' <summary>
        ''' Enabled only when the station's enabler info reports SchedulePlus and the item sits
        ''' below the top of the song or link list. IndexOf returns -1 for an absent item and 0 for
        ''' the first, so neither passes the greater-than-zero test.
        ''' </summary>
        Private Function CanMoveCategoryUp(item As Object) As Boolean
            If item Is Nothing OrElse Params Is Nothing Then
                Return False
            End If
            If StationInfoViewModel?.EnablerCodeInfo Is Nothing Then
                Return False
            End If
            If Not StationInfoViewModel.EnablerCodeInfo.SchedulePlus Then
                Return False
            End If
            With Params
                If .SongCategories.IndexOf(item) > 0 Then
                    Return True
                ElseIf .LinkCategories.IndexOf(item) > 0 Then
                    Return True
                Else
                    Return False
                End If
            End With
        End Function

        ''' <summary>
        ''' The song list is searched first; the link list is tried only when the item is not a
        ''' movable song category. After a move, both commands are re-queried because the item's new
        ''' position may enable or disable either direction.
        ''' </summary>
        Private Sub MoveCategoryUp(item As Object)
            If item Is Nothing OrElse Params Is Nothing Then
                Return
            End If
            With Params
                Dim song_index As Integer = .SongCategories.IndexOf(item)
                If song_index > 0 Then
                    .SongCategories.Move(song_index, song_index - 1)
                    MoveCategoryUpCommand.RaiseCanExecuteChanged()
                    MoveCategoryDownCommand.RaiseCanExecuteChanged()
                Else
                    Dim link_index As Integer = .LinkCategories.IndexOf(item)
                    If link_index > 0 Then
                        .LinkCategories.Move(link_index, link_index - 1)
                        MoveCategoryUpCommand.RaiseCanExecuteChanged()
                        MoveCategoryDownCommand.RaiseCanExecuteChanged()
                    End If
                End If
            End With
        End Sub

#End Region

#Region "MoveCategoryDownCommand"

        ''' <summary>
        ''' Moves the selected category one place later in whichever list contains it.
        ''' </summary>
        Public ReadOnly Property MoveCategoryDownCommand As DelegateCommand(Of ScheduleLogParams.CategoryDisplayTask)
            Get
                Return _MoveCategoryDownCommand
            End Get
        End Property

        ''' <summary>
        ''' Requires the same SchedulePlus flag as moving up. An index from 0 to Count-2 means the
        ''' item is present and not last. For example, in a three-item list only indexes 0 and 1
        ''' pass, and the -1 of an absent item fails.
        ''' </summary>
        Private Function CanMoveCategoryDown(item As ScheduleLogParams.CategoryDisplayTask) As Boolean
            If item Is Nothing OrElse Params Is Nothing Then
                Return False
            End If
            If StationInfoViewModel?.EnablerCodeInfo Is Nothing Then
                Return False
            End If
            If Not StationInfoViewModel.EnablerCodeInfo.SchedulePlus Then
                Return False
            End If
            With Params
                If IsInRange(.SongCategories.IndexOf(item), 0, .SongCategories.Count - 2) Then
                    Return True
                ElseIf IsInRange(.LinkCategories.IndexOf(item), 0, .LinkCategories.Count - 2) Then
                    Return True
                Else
                    Return False
                End If
            End With
        End Function

        ''' <summary>
        ''' Follows the same order as MoveCategoryUp: song list first, then link list, with both
        ''' commands re-queried after a move.
        ''' </summary>
        Private Sub MoveCategoryDown(item As ScheduleLogParams.CategoryDisplayTask)
            If item Is Nothing OrElse Params Is Nothing Then
                Return
            End If
            With Params
                Dim song_index As Integer = .SongCategories.IndexOf(item)
                If IsInRange(song_index, 0, .SongCategories.Count - 2) Then
                    .SongCategories.Move(song_index, song_index + 1)
                    MoveCategoryUpCommand.RaiseCanExecuteChanged()
                    MoveCategoryDownCommand.RaiseCanExecuteChanged()
                Else
                    Dim link_index As Integer = .LinkCategories.IndexOf(item)
                    If IsInRange(link_index, 0, .LinkCategories.Count - 2) Then
                        .LinkCategories.Move(link_index, link_index + 1)
                        MoveCategoryUpCommand.RaiseCanExecuteChanged()
                        MoveCategoryDownCommand.RaiseCanExecuteChanged()
                    End If
                End If
            End With
        End Sub

#End Region

        Private Sub SongCategoriesListBox_SelectionChanged(sender As Object, e As SelectionChangedEventArgs) Handles SongCategoriesListBox.SelectionChanged
            ' Only the first newly selected item is used, and only when it is a category task.
            If e.AddedItems.Count > 0 AndAlso TypeOf e.AddedItems(0) Is ScheduleLogParams.CategoryDisplayTask Then
                SelectedCategory = CType(e.AddedItems(0), ScheduleLogParams.CategoryDisplayTask)
            End If
        End Sub

        ''' <summary>
        ''' Refocusing a list whose selection did not change raises no SelectionChanged event, so
        ''' focus also sets SelectedCategory. This makes the move commands act on the list the user
        ''' returned to.
        ''' </summary>
        Private Sub SongCategoriesListBox_GotFocus(sender As Object, e As RoutedEventArgs) Handles SongCategoriesListBox.GotFocus
            If TypeOf SongCategoriesListBox.SelectedItem Is ScheduleLogParams.CategoryDisplayTask Then
                SelectedCategory = CType(SongCategoriesListBox.SelectedItem, ScheduleLogParams.CategoryDisplayTask)
            End If
        End Sub

        Private Sub LinkCategoriesListBox_GotFocus(sender As Object, e As RoutedEventArgs) Handles LinkCategoriesListBox.GotFocus
            If TypeOf LinkCategoriesListBox.SelectedItem Is ScheduleLogParams.CategoryDisplayTask Then
                SelectedCategory = CType(LinkCategoriesListBox.SelectedItem, ScheduleLogParams.CategoryDisplayTask)
            End If
        End Sub

        Private Sub CategoriesListBox_LostFocus(sender As Object, e As RoutedEventArgs) Handles SongCategoriesListBox.LostFocus, LinkCategoriesListBox.LostFocus
        End Sub

        Private Sub LinkCategoriesListBox_SelectionChanged(sender As Object, e As SelectionChangedEventArgs) Handles LinkCategoriesListBox.SelectionChanged
            If e.AddedItems.Count > 0 AndAlso TypeOf e.AddedItems(0) Is ScheduleLogParams.CategoryDisplayTask Then
                SelectedCategory = CType(e.AddedItems(0), ScheduleLogParams.CategoryDisplayTask)
            End If
        End Sub

        ''' <summary>
        ''' Category order can be edited only with the SchedulePlus flag and only in Schedule mode.
        ''' The ScheduleMode setter raises a change notice for this property.
        ''' </summary>
        Public ReadOnly Property IsPassOrderEditable As Boolean
            Get
                If StationInfoViewModel?.EnablerCodeInfo Is Nothing Then
                    Return False
                End If
                If Not StationInfoViewModel.EnablerCodeInfo.SchedulePlus Then
                    Return False
                End If
                Return _ScheduleMode = ScheduleLogViewModeEnum.Schedule
            End Get
        End Property

        ''' <summary>
        ''' Category currently targeted by the move commands, taken from whichever category list was
        ''' last selected or focused.
        ''' </summary>
        Public Property SelectedCategory As ScheduleLogParams.CategoryDisplayTask
            Get
                Return _SelectedCategory
            End Get
            Set(value As ScheduleLogParams.CategoryDisplayTask)
                ' A value equal to the current one is ignored. When the current value is Nothing
                ' the guard is skipped, so setting Nothing again still raises the notices.
                If _SelectedCategory IsNot Nothing AndAlso _SelectedCategory.Equals(value) Then
                    Return
                End If
                ' Both move commands are re-queried because their enabled state depends on the
                ' selected item's position.
                _SelectedCategory = value
                NotifyPropertyChanged("SelectedCategory")
                MoveCategoryUpCommand.RaiseCanExecuteChanged()
                MoveCategoryDownCommand.RaiseCanExecuteChanged()
            End Set
        End Property

        Private _ScheduleMode As ScheduleLogViewModeEnum

        ''' <summary>
        ''' Switching mode updates the date display, the step captions and the start command before
        ''' raising the property notices, so bindings observe the view already updated for the new
        ''' mode.
        ''' </summary>
        Public Property ScheduleMode As ScheduleLogViewModeEnum
            Get
                Return _ScheduleMode
            End Get
            Set(value As ScheduleLogViewModeEnum)
                If _ScheduleMode.Equals(value) Then Return
                _ScheduleMode = value
                UpdateDateDisplay(True)
                UpdateTaskCaptions()
                StartProcessCommand.RaiseCanExecuteChanged()

                NotifyPropertyChanged("ScheduleMode")
                NotifyPropertyChanged("IsPassOrderEditable")
            End Set
        End Property

#Region "StartProcessCommand"

        Private _StartProcessCommand As New DelegateCommand(AddressOf StartProcessAsync, AddressOf CanStart)

        Public ReadOnly Property StartProcessCommand As DelegateCommand
            Get
                Return _StartProcessCommand
            End Get
        End Property

        ''' <summary>
        ''' A process can start only with a database, a station model and a log loaded, and only
        ''' while the log is not auto-scheduling and neither a removal nor a log refresh is in
        ''' progress.
        ''' </summary>
        Private Function CanStart() As Boolean
            If MyriadDatabase Is Nothing Then
                Return False
            End If
            If StationInfoViewModel?.Model Is Nothing Then
                Return False
            End If
            If _Log Is Nothing Then
                Return False
            End If
            If _Log.AutoScheduleActive Then
                Return False
            End If
            If _RemovingInProgress Then
                Return False
            End If
            If _RefreshLogInProgress Then
                Return False
            End If
            Return True
        End Function

#End Region

#Region "ProcessFinished"

        Public Delegate Sub ProcessFinishedEventHandler(sender As Object, e As EventArgs)

#End Region

#Region "Cancellation"

        ''' <summary>
        ''' True only while a cancellation source exists and has not yet been cancelled.
        ''' </summary>
        Public ReadOnly Property IsCancellable As Boolean
            Get
                If _Cts Is Nothing Then Return False
                Return Not _Cts.IsCancellationRequested
            End Get
        End Property

        Private _CancelProcessCommand As New DelegateCommand(AddressOf CancelProcess, AddressOf CanCancelProcess)

        Public ReadOnly Property CancelProcessCommand As DelegateCommand
            Get
                Return _CancelProcessCommand
            End Get
        End Property

        Private Function CanCancelProcess() As Boolean
            Return IsCancellable
        End Function

        ''' <summary>
        ''' After cancelling, the source is dropped, so IsCancellable turns false and the cancel
        ''' command is disabled until a new run calls InitialiseCancellation.
        ''' </summary>
        Private Sub CancelProcess()
            _Cts?.Cancel()
            _Cts = Nothing
            NotifyPropertyChanged("IsCancellable")
            CancelProcessCommand.RaiseCanExecuteChanged()
        End Sub

        ''' <summary>
        ''' Each call makes a new source, which replaces _Cts, and returns its token. Cancellation
        ''' therefore reaches only work that holds this token, and the cancel command becomes
        ''' available at once.
        ''' </summary>
        Private Function InitialiseCancellation() As CancellationToken
            _Cts = New CancellationTokenSource
            Dim cancel_token As CancellationToken = _Cts.Token
            NotifyPropertyChanged("IsCancellable")
            CancelProcessCommand.RaiseCanExecuteChanged()
            Return cancel_token
        End Function

#End Region

        ''' <summary>
        ''' Drops the references to the station, database, user and callback when the view unloads.
        ''' </summary>
        Private Sub ScheduleLogView_Unloaded(sender As Object, e As RoutedEventArgs) Handles Me.Unloaded
            StationInfoViewModel = Nothing
            MyriadDatabase = Nothing
            CurrentUser = Nothing
            AppCallback = Nothing
        End Sub

        ''' <summary>
        ''' Asks for confirmation, with No as the default button, then saves the current settings as
        ''' the preset named (Default). The confirmation message appears only when the save reports
        ''' success.
        ''' </summary>
        Private Sub SetAsDefaultsButton_Click(sender As Object, e As RoutedEventArgs) Handles SetAsDefaultsButton.Click
            If MessageBox.Show(My.Resources.DatabaseResources.AreYouSureYouWantToSaveTheseSettingsAsDefaultPromptText, GetApplicationTitle(), MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.No) = MessageBoxResult.No Then Return

            If Not SaveSettingsAsPreset("(Default)") Then Return

            MessageBox.Show(My.Resources.DatabaseResources.TheseSettingsHaveBeenSetAsDefaultsText, GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Information)
        End Sub

#End Region

    End Class

End Namespace
