Imports System.ComponentModel

''' <summary>
''' How far either side of the searched duration the media library looks. Each value is the range
''' in seconds.
''' </summary>
Public Enum SearchDurationRangesEnum
    <Description("1 second")>
    OneSecond = 1
    <Description("5 seconds")>
    FiveSeconds = 5
    <Description("10 seconds")>
    TenSeconds = 10
    <Description("30 seconds")>
    ThirtySeconds = 30
    <Description("1 minute")>
    OneMinute = 60
End Enum
