' The editor of the days and hours a user may edit a station that UserManagement opens: one row a
' day and hour range. On OK, AllowedStationHours holds one entry a day with its ranges.
Imports System.Collections.ObjectModel
Imports System.Windows.Controls
Imports GaldeLio.Directory6
Imports GaldeLio.Directory6.MyriadPlayoutSecurity

Public Class EditAllowedStationHoursWindow
    Inherits Window

    Public Property DatabaseName As String
    Public Property StationName As String
    Public Property StationID As Integer
    Public Property AllowedStationHours As List(Of AllowedStationDisplayInfo)

    ''' <summary>
    ''' One range of hours on a day (1 = Monday).
    ''' </summary>
    Public Class DayHoursRow
        Public Property DayNumber As Integer = 1
        Public Property StartHour As Integer
        Public Property EndHour As Integer = 24
    End Class

    Private ReadOnly _Rows As New ObservableCollection(Of DayHoursRow)

    Public Sub New()
        Width = 420
        Height = 420
        WindowStartupLocation = WindowStartupLocation.CenterOwner
    End Sub

    Private Sub EditAllowedStationHoursWindow_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        Title = $"Allowed hours: {StationName}"
        For Each info In If(AllowedStationHours, New List(Of AllowedStationDisplayInfo)).Where(Function(i) i.DayNumber > 0)
            If info.AllowedDayHours.Any Then
                For Each h In info.AllowedDayHours
                    _Rows.Add(New DayHoursRow With {.DayNumber = info.DayNumber, .StartHour = h.StartHour, .EndHour = h.EndHour})
                Next
            Else
                _Rows.Add(New DayHoursRow With {.DayNumber = info.DayNumber})
            End If
        Next

        Dim grid As New DataGrid With {.ItemsSource = _Rows, .CanUserAddRows = True, .CanUserDeleteRows = True, .AutoGenerateColumns = True, .Margin = New Thickness(8)}
        Dim okButton As New Button With {.Content = "OK", .Width = 80, .IsDefault = True, .Margin = New Thickness(0, 0, 8, 0)}
        AddHandler okButton.Click, AddressOf OkButton_Click
        Dim buttons As New StackPanel With {.Orientation = Orientation.Horizontal, .HorizontalAlignment = HorizontalAlignment.Right, .Margin = New Thickness(8)}
        buttons.Children.Add(okButton)
        buttons.Children.Add(New Button With {.Content = "Cancel", .Width = 80, .IsCancel = True})

        Dim layout As New DockPanel
        DockPanel.SetDock(buttons, Dock.Bottom)
        layout.Children.Add(buttons)
        layout.Children.Add(grid)
        Content = layout
    End Sub

    Private Sub OkButton_Click(sender As Object, e As RoutedEventArgs)
        AllowedStationHours = _Rows.Where(Function(r) r.DayNumber >= 1 AndAlso r.DayNumber <= 7).
            GroupBy(Function(r) r.DayNumber).
            Select(Function(g) New AllowedStationDisplayInfo With {
                .DatabaseName = DatabaseName, .StationId = StationID, .StationName = StationName, .DayNumber = g.Key,
                .AllowedDayHours = g.Select(Function(r) New AllowedStationHoursInfo With {.StartHour = r.StartHour, .EndHour = r.EndHour}).ToList}).ToList
        DialogResult = True
    End Sub

End Class
