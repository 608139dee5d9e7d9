' Forecast period choices, each with a Description label.
Imports System.ComponentModel
Public Enum UKMetOfficePeriodEnum
    <Description("Hourly")> Hourly = 0
    <Description("3-Hourly")> ThreeHourly = 1
    <Description("Daily")> Daily = 2
End Enum
