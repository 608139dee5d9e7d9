Imports System.Windows

''' <summary>
''' Asks the user for a start and an end date and time; the end may not be before the start.
''' </summary>
Public Class SelectDateTimeRangeWindow

    Private _Params As New SelectDateTimeWindow.SelectDateTimeWindowParams
    Private _StartDateTime As Date
    Private _EndDateTime As Date

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Asks for a range; on OK startDateTime and endDateTime hold the choice and True is returned.
    ''' </summary>
    Public Overloads Shared Function Show(ByVal owner As Object, ByRef startDateTime As Date, ByRef endDateTime As Date, ByVal question As String, ByVal title As String, ByVal params As SelectDateTimeWindow.SelectDateTimeWindowParams) As Boolean
        Dim win As New SelectDateTimeRangeWindow With {.Title = title}
        win._Params = If(params, New SelectDateTimeWindow.SelectDateTimeWindowParams)
        win.QuestionTextBlock.Text = question
        win.StartDatePart.SelectedDate = startDateTime.Date
        win.StartTimePart.Text = TimeEntry.Format(startDateTime.TimeOfDay, win._Params.TimeCanOnlySelectHours, win._Params.ShowSeconds)
        win.EndDatePart.SelectedDate = endDateTime.Date
        win.EndTimePart.Text = TimeEntry.Format(endDateTime.TimeOfDay, win._Params.TimeCanOnlySelectHours, win._Params.ShowSeconds)
        DialogOwner.SetOwner(win, owner)
        If win.ShowDialog() = True Then
            startDateTime = win._StartDateTime
            endDateTime = win._EndDateTime
            Return True
        End If
        Return False
    End Function

    Private Sub OkButton_Click(sender As Object, e As RoutedEventArgs) Handles OkButton.Click
        Dim startTime, endTime As TimeSpan
        If Not StartDatePart.SelectedDate.HasValue OrElse Not EndDatePart.SelectedDate.HasValue OrElse
           Not TimeEntry.TryParse(StartTimePart.Text, _Params.TimeCanOnlySelectHours, startTime) OrElse
           Not TimeEntry.TryParse(EndTimePart.Text, _Params.TimeCanOnlySelectHours, endTime) Then
            MessageBox.Show(Me, "Please enter a valid date and time.", Title, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            Return
        End If
        Dim startValue As Date = StartDatePart.SelectedDate.Value.Date.Add(startTime)
        Dim endValue As Date = EndDatePart.SelectedDate.Value.Date.Add(endTime)
        If endValue < startValue Then
            MessageBox.Show(Me, "The end may not be before the start.", Title, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            Return
        End If
        _StartDateTime = startValue
        _EndDateTime = endValue
        DialogResult = True
    End Sub

End Class
