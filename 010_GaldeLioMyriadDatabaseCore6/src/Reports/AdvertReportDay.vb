' Plain data for one report row: caption, date, separator flag and cells.
Namespace Reports
    Public Class AdvertReportDay
        Public Property RowCaption As String
        Public Property DateLocal As DateTime
        Public Property IsSeparator As Boolean
        ''' <summary>
        ''' Starts as an empty list, so callers can add cells without creating one first.
        ''' </summary>
        Public Property Cells As New List(Of AdvertReportCell)

        Public Property MediaId As Integer
    End Class
End Namespace
