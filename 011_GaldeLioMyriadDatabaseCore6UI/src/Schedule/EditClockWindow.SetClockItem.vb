' Replaces a clock item at a given index, keeping the clock's item list and its view list in step,
' then recalculates start times. It also fills the show-title combo box from the database the
' first time its drop-down opens.
Imports System.Threading.Tasks
Imports System.Windows

Imports GongSolutions.Wpf.DragDrop

Imports GaldeLio.Common6
Imports GaldeLio.HardCoreClient6
Imports GaldeLio.MyriadDatabaseCore6.ScheduleStorageExtensions
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadMediaEngineCore6.UI

Namespace Schedule
Partial Public Class EditClockWindow
    Inherits Window

#Region "Schedule"
    Private Async Function SetClockItemAsync(itemIndex As Integer, newLogItem As LogItem) As Task
        ' An out-of-range index is silently ignored, so with three views only indexes 0 to 2 take
        ' effect.
        If GaldeLio.Common6.ModGeneral.IsInRange(itemIndex, 0, ClockItemViews.Count - 1) = False Then Exit Function
        ' The item is configured before it is stored, so both lists hold the configured object.
        Clock.ConfigureExistingLogItem(newLogItem, _MyriadDatabase)
        Clock.ClockItems(itemIndex) = newLogItem
        ClockItemViews(itemIndex).LogItem = newLogItem

        Await UpdateClockItemsStartTimesAsync()
    End Function

    Private Async Sub ShowTitleComboBox_DropDownOpened(sender As Object, e As EventArgs) Handles ShowTitleComboBox.DropDownOpened
        ' A non-null source means the titles are already loaded, so the read runs only once.
        If ShowTitleComboBox.ItemsSource IsNot Nothing Then Exit Sub

        Dim result = Await _MyriadDatabase.ScheduleStorage.ReadClockShowTitlesAsync(Station.StationId)
        If result?.FailOrExceptionMessage() > "" Then
            ' On failure the source stays unset, so the next opening retries the read.
            MessageBox.Show($"{result.FailOrExceptionMessage()}", ___BRGeneral.GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
            Exit Sub
        End If
        ShowTitleComboBox.ItemsSource = result?.Result
    End Sub
#End Region


End Class
End Namespace
