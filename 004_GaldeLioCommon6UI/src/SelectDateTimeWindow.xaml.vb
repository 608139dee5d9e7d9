Imports System.Windows

''' <summary>
''' Asks the user for a date and a time of day.
''' </summary>
Public Class SelectDateTimeWindow

    ''' <summary>
    ''' How the time is asked for: whole hours only, and with or without seconds.
    ''' </summary>
    Public Class SelectDateTimeWindowParams
        Public Property TimeCanOnlySelectHours As Boolean
        Public Property ShowSeconds As Boolean = True
    End Class

    Private _Params As New SelectDateTimeWindowParams

    Public Sub New()
        InitializeComponent()
        SelectedDateTime = Now
    End Sub

    Public Property Params As SelectDateTimeWindowParams
        Get
            Return _Params
        End Get
        Set(value As SelectDateTimeWindowParams)
            _Params = If(value, New SelectDateTimeWindowParams)
            SelectedDateTime = SelectedDateTime
        End Set
    End Property

    Public Property DialogTitle As String
        Get
            Return Title
        End Get
        Set(value As String)
            Title = value
        End Set
    End Property

    Public Property Question As String
        Get
            Return QuestionTextBlock.Text
        End Get
        Set(value As String)
            QuestionTextBlock.Text = value
        End Set
    End Property

    Private _SelectedDateTime As Date

    ''' <summary>
    ''' The date and time shown, and once OK is pressed the one chosen.
    ''' </summary>
    Public Property SelectedDateTime As Date
        Get
            Return _SelectedDateTime
        End Get
        Set(value As Date)
            _SelectedDateTime = value
            DatePart.SelectedDate = value.Date
            TimePart.Text = TimeEntry.Format(value.TimeOfDay, _Params.TimeCanOnlySelectHours, _Params.ShowSeconds)
        End Set
    End Property

    ''' <summary>
    ''' Asks for a date and time; on OK dateTime holds the choice and True is returned.
    ''' </summary>
    Public Overloads Shared Function Show(ByVal owner As Object, ByRef dateTime As Date, ByVal question As String, ByVal title As String, ByVal params As SelectDateTimeWindowParams) As Boolean
        Dim win As New SelectDateTimeWindow With {.Params = params, .SelectedDateTime = dateTime, .Question = question, .DialogTitle = title}
        DialogOwner.SetOwner(win, owner)
        If win.ShowDialog() = True Then
            dateTime = win.SelectedDateTime
            Return True
        End If
        Return False
    End Function

    Public Overloads Shared Function Show(ByRef dateTime As Date, ByVal question As String, ByVal title As String, ByVal params As SelectDateTimeWindowParams) As Boolean
        Return Show(Nothing, dateTime, question, title, params)
    End Function

    Private Sub OkButton_Click(sender As Object, e As RoutedEventArgs) Handles OkButton.Click
        Dim time As TimeSpan
        If Not DatePart.SelectedDate.HasValue OrElse Not TimeEntry.TryParse(TimePart.Text, _Params.TimeCanOnlySelectHours, time) Then
            MessageBox.Show(Me, "Please enter a valid date and time.", Title, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            Return
        End If
        _SelectedDateTime = DatePart.SelectedDate.Value.Date.Add(time)
        DialogResult = True
    End Sub

End Class
