Imports System.Threading
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadPlayoutCore6

''' <summary>
''' Shows a media item's scheduled play history around a test date and its scheduling rule
''' results, read through a MediaItemInfoViewModel; a double-clicked hour is raised to the host.
''' </summary>
Public Class MediaItemWarningsView

    ''' <summary>
    ''' The local date of the double-clicked row and the hour (0-23) of its column.
    ''' </summary>
    Public Event ScheduleHourDoubleClicked(sender As MediaItemWarningsView, itemDate As Date, hourNumber As Integer)

    ''' <summary>
    ''' The days either side of the test date whose history is read.
    ''' </summary>
    Private Const HISTORY_DAYS As Integer = 7

    Public Property MyriadDatabaseBasic As MyriadDatabaseBase
    Public Property StationId As Integer
    Public Property ScheduledHistoryTestDateLocal As Date = Date.Now

    Public ReadOnly Property ViewModel As New MediaItemInfoViewModel

    Private _Cancel As CancellationTokenSource

    Public Sub New()
        InitializeComponent()
        For hour As Integer = 0 To 23
            HistoryGrid.Columns.Add(New DataGridTextColumn With {.Header = hour.ToString("00"), .Binding = New Binding($"HourCount[{hour}].ItemPlayCount")})
        Next
    End Sub

    ''' <summary>
    ''' Reads and shows the item's history and rule results; a newer call cancels the read of an
    ''' earlier one. The log item ignoreLogReference (the item itself) is left out of the checks.
    ''' </summary>
    Public Async Function DisplayItemAsync(item As MediaItemViewModel, ignoreLogReference As Integer, silentMode As Boolean) As Task
        _Cancel?.Cancel()
        _Cancel = New CancellationTokenSource
        Dim ct = _Cancel.Token
        ViewModel.RulesResults.Clear()
        ViewModel.MediaItemViewModel = item
        ViewModel.IgnoreLogReference = ignoreLogReference
        Dim database = TryCast(MyriadDatabaseBasic, MyriadDatabase)
        If database Is Nothing OrElse item Is Nothing Then Return
        Await ViewModel.ReadScheduledLogHistoryAndWarningsAsync(database, StationId, True, True, ScheduledHistoryTestDateLocal, HISTORY_DAYS, ct, silentMode)
    End Function

    Public Sub ClearDisplay()
        _Cancel?.Cancel()
        ViewModel.MediaItemViewModel = Nothing
        ViewModel.ScheduledLogHistory = Nothing
        ViewModel.RulesResults.Clear()
    End Sub

    Private Sub HistoryGrid_MouseDoubleClick(sender As Object, e As MouseButtonEventArgs) Handles HistoryGrid.MouseDoubleClick
        Dim cell = HistoryGrid.CurrentCell
        Dim row = TryCast(cell.Item, ItemDayHourCount)
        If row Is Nothing OrElse cell.Column Is Nothing OrElse row.ScheduledDate = Nothing Then Return
        ' The first column is the date; the hours follow it.
        Dim hour = HistoryGrid.Columns.IndexOf(cell.Column) - 1
        If hour < 0 OrElse hour > 23 Then Return
        RaiseEvent ScheduleHourDoubleClicked(Me, row.ScheduledDate.Date, hour)
    End Sub

End Class
