' Advert report view choices, numbered from 101, each carrying a Description label.
Imports System.ComponentModel

Namespace Reports
    Public Enum AdvertReportViewTypeEnum
        <Description("Number of Breaks in Log")> BreaksInLog = 101
        <Description("Number of Adverts in Log")> AdvertsInLog = 102
        <Description("Scheduling Achievement")> AdvertSchedulingAchieved = 103
    End Enum
End Namespace
