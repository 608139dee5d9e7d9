' Holds the inputs for a category analysis in one object: a local date range, a media item type, a
' category summary and a prediction mode.
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6.Schedule


Public Class PrepareCategoryAnalsisParams

    ''' <summary>
    ''' Stores each argument as given, with no check that the start date comes before the end date.
    ''' </summary>
    Sub New(startDateLocal As Date, endDateLocal As Date, itemType As MediaItemTypes, category As CategoryAnalysisSummary, mode As CategoryAnalysisPredictionModeEnum)
        Me.StartDateLocal = startDateLocal
        Me.EndDateLocal = endDateLocal
        Me.ItemType = itemType
        Me.Category = category
        Me.Mode = mode
    End Sub

    Property StartDateLocal As Date
    Property EndDateLocal As Date
    Property ItemType As MediaItemTypes
    Property Category As CategoryAnalysisSummary
    Property Mode As CategoryAnalysisPredictionModeEnum
End Class
