' Wraps a list of per-item day and hour counts so they can be passed as one parameter object.
Imports GaldeLio.MyriadDatabaseCore6

Public Class PopulateCategoryAnalysisParams

    Public Sub New(predictions As List(Of ItemDayHourCount))
        Me.Predictions = predictions
    End Sub

    Public Property Predictions As List(Of ItemDayHourCount)

End Class
