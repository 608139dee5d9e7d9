' Plain data holders for an advert report, where each row keeps a caption, date, media id and its
' own list of cells.
Namespace Adverts.Management
    Public Class AdvertReportDay

        Property RowCaption As String
        Property DateLocal As DateTime
        Property IsSeparator As Boolean
        ''' <summary>
        ''' Starts as a new empty list for each row, so cells can be added without creating it
        ''' first.
        ''' </summary>
        Property Cells As New List(Of AdvertReportCell)
        Property MediaId As Integer

    End Class

    Public Class AdvertReportCell

        Property CellCaption As String
        Property IsSeparator As Boolean
        Property IsUnderOrOver As Boolean

    End Class
End Namespace
