' Plain data holder for one forecast period: UTC start and end times, a title and a text.
Imports GaldeLio.MyriadCore6


Public Class YRNoLandForecast

    Public Property StartTimeUtc As Date
    Public Property EndTimeUtc As Date
    Public Property Text As String

    Public Property Title As String

End Class
