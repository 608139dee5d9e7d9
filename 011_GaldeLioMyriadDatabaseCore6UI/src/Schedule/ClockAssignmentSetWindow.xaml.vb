Imports System.ComponentModel
Imports System.Globalization
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Data
Imports GaldeLio.Directory6
Imports GaldeLio.MyriadDatabaseCore6.Schedule

Namespace Schedule
''' <summary>
''' Edits a clock assignment set: which clock plays in each hour of the week. The grid has a row
''' per hour and a column per day; the clock chosen on the left is assigned to the selected cells.
''' </summary>
Public Class ClockAssignmentSetWindow
    Implements INotifyPropertyChanged

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
    Protected Friend Sub NotifyPropertyChanged(propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

    Private ReadOnly _AppCallback As IAppCallback
    Private WithEvents _AssignmentViewModel As AssignmentViewModel
    Private ReadOnly _Hours As New List(Of HourAssignmentViewModel)

    Public Sub New(database As MyriadDatabase, station As StationInfo, currentUser As MyriadUser, directoryDatabase As DirectoryDatabase,
                   appCallback As IAppCallback, setReference As Integer)
        _AppCallback = appCallback
        _AssignmentViewModel = New AssignmentViewModel(database, station, currentUser, directoryDatabase, setReference)
        InitializeComponent()

        ' Columns are the days in DayOfWeek order (0 is Sunday), as HourAssignmentViewModel keeps them.
        For day As Integer = 0 To 6
            HoursGrid.Columns.Add(New DataGridTextColumn With {
                .Header = CultureInfo.CurrentCulture.DateTimeFormat.DayNames(day),
                .Binding = New Binding($"DayHourAssignment{day}.ClockName"),
                .Width = New DataGridLength(1, DataGridLengthUnitType.Star)})
        Next
        HoursGrid.Columns.Insert(0, New DataGridTextColumn With {.Header = "", .Binding = New Binding("HourCaption")})
        For hour As Integer = 0 To 23
            _Hours.Add(New HourAssignmentViewModel(hour))
        Next
        HoursGrid.ItemsSource = _Hours
        If station IsNot Nothing Then Title = $"{Title} - {station.StationName}"
    End Sub

    Public ReadOnly Property AssignmentViewModel As AssignmentViewModel
        Get
            Return _AssignmentViewModel
        End Get
    End Property

    Private _ShowClockAssignmentGrid As Boolean = True
    Public Property ShowClockAssignmentGrid As Boolean
        Get
            Return _ShowClockAssignmentGrid
        End Get
        Set(value As Boolean)
            If Not _ShowClockAssignmentGrid.Equals(value) Then
                _ShowClockAssignmentGrid = value
                NotifyPropertyChanged(NameOf(ShowClockAssignmentGrid))
            End If
        End Set
    End Property

    Private Async Sub Me_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        Using New WaitCursor(Me)
            Await _AssignmentViewModel.ReadFromDatabaseAsync(False)
        End Using
        ' The loaded set may be a new object, so the set name is bound again.
        NotifyPropertyChanged(NameOf(AssignmentViewModel))
        For Each row In _Hours
            For day As Integer = 0 To 6
                row.SetHourAssignment(day, Nothing)
            Next
        Next
        For Each item In _AssignmentViewModel.ClockAssignmentSet.ClockAssignmentItems
            ShowAssignment(item.HourDateTimeUtc, item.ClockInfo)
        Next
    End Sub

    ''' <summary>
    ''' The base week starts on a Monday, so an assignment's date gives its day of week directly.
    ''' </summary>
    Private Sub ShowAssignment(hourDateTime As Date, info As ClockInfo)
        _Hours(hourDateTime.Hour).SetHourAssignment(hourDateTime.DayOfWeek, info)
    End Sub

    Private Sub _AssignmentViewModel_HourAssignmentAdded(viewModel As AssignmentViewModel, item As ClockAssignmentItem) Handles _AssignmentViewModel.HourAssignmentAdded
        ShowAssignment(item.HourDateTimeUtc, item.ClockInfo)
    End Sub

    Private Sub _AssignmentViewModel_HourAssignmentChanged(viewModel As AssignmentViewModel, item As ClockAssignmentItem) Handles _AssignmentViewModel.HourAssignmentChanged
        ShowAssignment(item.HourDateTimeUtc, item.ClockInfo)
    End Sub

    Private Sub _AssignmentViewModel_HourAssignmentRemoved(viewModel As AssignmentViewModel, hourDateTime As Date) Handles _AssignmentViewModel.HourAssignmentRemoved
        ShowAssignment(hourDateTime, Nothing)
    End Sub

    ''' <summary>
    ''' The base-week hours of the selected cells (the hour column is left out).
    ''' </summary>
    Private Function SelectedHourDateTimes() As List(Of Date)
        Dim result As New List(Of Date)
        For Each cell In HoursGrid.SelectedCells
            Dim day As Integer = cell.Column.DisplayIndex - 1
            If day < 0 Then Continue For
            ' Day 0 is Sunday here and the last day of the base week there.
            result.Add(Storage.GetHourDateTimeFromDayAndHour((day + 6) Mod 7, CType(cell.Item, HourAssignmentViewModel).HourNumber))
        Next
        Return result
    End Function

    Private Sub AssignButton_Click(sender As Object, e As RoutedEventArgs) Handles AssignButton.Click
        Dim info = TryCast(ClocksListBox.SelectedItem, ClockInfo)
        If info Is Nothing Then Return
        For Each hourDateTime In SelectedHourDateTimes()
            _AssignmentViewModel.SetDefaultHourAssignment(hourDateTime, info)
        Next
    End Sub

    Private Sub RemoveButton_Click(sender As Object, e As RoutedEventArgs) Handles RemoveButton.Click
        For Each hourDateTime In SelectedHourDateTimes()
            _AssignmentViewModel.RemoveDefaultHourAssignment(hourDateTime)
        Next
    End Sub

    Private Sub FillEmptyButton_Click(sender As Object, e As RoutedEventArgs) Handles FillEmptyButton.Click
        Dim info = TryCast(ClocksListBox.SelectedItem, ClockInfo)
        If info Is Nothing Then Return
        If MessageBox.Show(MyriadDatabaseCore6.My.Resources.DatabaseResources.AreYouSureYouWantToFillAnyEmptyAssignmentsWithItemQuestionText, GetApplicationTitle(),
                           MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.No) = MessageBoxResult.Yes Then
            _AssignmentViewModel.FillEmptyAssigmentsWithAssignment(info)
        End If
    End Sub

    Private Async Sub SaveButton_Click(sender As Object, e As RoutedEventArgs) Handles SaveButton.Click
        Using New WaitCursor(Me)
            If Not Await _AssignmentViewModel.SaveAssignmentSetAsync(False) Then Return
        End Using
        _AssignmentViewModel.ClockAssignmentSet.IsEdited = False
        Close()
    End Sub

    Private Sub CancelButton_Click(sender As Object, e As RoutedEventArgs) Handles CancelButton.Click
        Close()
    End Sub

    ''' <summary>
    ''' Asks whether to save unsaved changes. True means the user cancelled, so the window stays
    ''' open; otherwise the changes are saved (Yes) or left (No) and the caller may close it.
    ''' </summary>
    Public Async Function PromptCancelCloseAsync() As Task(Of Boolean)
        If _AssignmentViewModel.ClockAssignmentSet Is Nothing OrElse Not _AssignmentViewModel.ClockAssignmentSet.IsEdited Then Return False
        Select Case MessageBox.Show(MyriadDatabaseCore6.My.Resources.DatabaseResources.DoYouWantToSaveChangesYouHaveMadeToTheseClockAssignmentsQuestionText, GetApplicationTitle(),
                                    MessageBoxButton.YesNoCancel, MessageBoxImage.Question, MessageBoxResult.Cancel)
            Case MessageBoxResult.Cancel
                Return True
            Case MessageBoxResult.Yes
                Await _AssignmentViewModel.SaveAssignmentSetAsync(False)
                _AssignmentViewModel.ClockAssignmentSet.IsEdited = False
        End Select
        Return False
    End Function

    ''' <summary>
    ''' Unsaved changes hold the close until the prompt is answered; an answer other than Cancel
    ''' closes the window.
    ''' </summary>
    Private Async Sub ClockAssignmentSetWindow_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        If _AssignmentViewModel.ClockAssignmentSet Is Nothing OrElse Not _AssignmentViewModel.ClockAssignmentSet.IsEdited Then Return
        e.Cancel = True
        If Await PromptCancelCloseAsync() Then Return
        _AssignmentViewModel.ClockAssignmentSet.IsEdited = False
        Close()
    End Sub

End Class
End Namespace
