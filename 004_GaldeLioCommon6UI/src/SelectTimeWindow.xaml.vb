Imports System.Windows

''' <summary>
''' Asks the user for a time of day.
''' </summary>
Public Class SelectTimeWindow

    ''' <summary>
    ''' How the time is asked for: whole hours only, and which parts are shown.
    ''' </summary>
    Public Class SelectTimeWindowParams
        Public Enum TimePartsEnum
            HoursMinutesSeconds
            HoursMinutes
            ESTHM
        End Enum

        Public Property TimeCanOnlySelectHours As Boolean
        Public Property TimeParts As TimePartsEnum = TimePartsEnum.HoursMinutesSeconds
    End Class

    Private _Params As New SelectTimeWindowParams
    Private _SelectedTime As TimeSpan

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Asks for a time; on OK time holds the choice and True is returned.
    ''' </summary>
    Public Overloads Shared Function Show(ByVal owner As Object, ByRef time As TimeSpan, ByVal question As String, Optional ByVal title As String = "", Optional ByVal params As SelectTimeWindowParams = Nothing) As Boolean
        Dim win As New SelectTimeWindow With {.Title = title}
        win._Params = If(params, New SelectTimeWindowParams)
        win.QuestionTextBlock.Text = question
        win.TimePart.Text = TimeEntry.Format(time, win._Params.TimeCanOnlySelectHours, win._Params.TimeParts = SelectTimeWindowParams.TimePartsEnum.HoursMinutesSeconds)
        DialogOwner.SetOwner(win, owner)
        If win.ShowDialog() = True Then
            time = win._SelectedTime
            Return True
        End If
        Return False
    End Function

    Private Sub OkButton_Click(sender As Object, e As RoutedEventArgs) Handles OkButton.Click
        Dim time As TimeSpan
        If Not TimeEntry.TryParse(TimePart.Text, _Params.TimeCanOnlySelectHours, time) Then
            MessageBox.Show(Me, "Please enter a valid time.", Title, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            Return
        End If
        _SelectedTime = time
        DialogResult = True
    End Sub

End Class
