' Bundles a local start date, a local end date and a media item type as the parameters for reading
' category analysis.
Imports GaldeLio.MyriadCore6

Public Class ReadCategoryAnalysisParams

    Public Sub New(startDateLocal As Date, endDateLocal As Date, itemType As MediaItemTypes)
        Me.StartDateLocal = startDateLocal
        Me.EndDateLocal = endDateLocal
        Me.ItemType = itemType
    End Sub

    Public Property StartDateLocal As Date

    Public Property EndDateLocal As Date

    Public Property ItemType As MediaItemTypes

End Class
