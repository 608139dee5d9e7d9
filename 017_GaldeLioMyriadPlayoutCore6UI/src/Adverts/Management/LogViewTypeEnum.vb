' Log report statistics, each with a display caption. Values start at 101, apart from
' ViewTypeEnum's 0 and 1.
Imports System.ComponentModel

Namespace Adverts.Management
Public Enum LogViewTypeEnum
    <Description("Number of Advert Breaks in Log")>
    BreaksInLog = 101
    <Description("Number of Adverts in Log")>
    AdvertsInLog = 102
    <Description("Advert Scheduling Achievement")>
    AdvertSchedulingAchieved = 103
End Enum
End Namespace
