' Plain data for one report cell: a caption and two display flags.
Namespace Reports
    Public Class AdvertReportCell
        Public Property CellCaption As String
        Public Property IsSeparator As Boolean
        Public Property IsUnderOrOver As Boolean
    End Class
End Namespace
