' One day of an item's (or an attribute's) play history: the plays in each of its 24 hours. A row
' with no date is a separator between weeks and has no hours.
Public Class ItemDayHourCount

    Public Class HourCountClass
        Public Property ItemPlayCount As Integer
        Public Property ArtistPlayCount As Integer
        Public Property IsHighlit As Boolean

        Public Sub New()
        End Sub

        Public Sub New(itemPlayCount As Integer, artistPlayCount As Integer)
            Me.ItemPlayCount = itemPlayCount
            Me.ArtistPlayCount = artistPlayCount
        End Sub
    End Class

    Private _ScheduledDate As Date
    ''' <summary>
    ''' Setting the date makes the day's 24 hours, each Nothing until a play is counted.
    ''' </summary>
    Public Property ScheduledDate As Date
        Get
            Return _ScheduledDate
        End Get
        Set(value As Date)
            _ScheduledDate = value
            If HourCount Is Nothing Then HourCount = New HourCountClass(23) {}
        End Set
    End Property

    Public Property HourCount As HourCountClass()

    ''' <summary>
    ''' The item plays of the whole day.
    ''' </summary>
    Public Function GetTotalItemPlayCount() As Integer
        If HourCount Is Nothing Then Return 0
        Return HourCount.Where(Function(h) h IsNot Nothing).Sum(Function(h) h.ItemPlayCount)
    End Function

    ''' <summary>
    ''' The week number shown on the first day of each week.
    ''' </summary>
    Public Property WeekCaption As String

End Class
