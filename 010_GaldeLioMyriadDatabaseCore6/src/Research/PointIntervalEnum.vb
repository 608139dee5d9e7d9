' Time interval codes from Hourly at zero up to Monthly at 3.
Namespace Research
    Public Enum PointIntervalEnum
        Hourly = 0
        Daily = 1
        Weekly = 2
        Monthly = 3
    End Enum

End Namespace
