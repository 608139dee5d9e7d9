' Declares three advert enums: lettered ranges, the date windows for an advert log selection, and
' the reasons an advert will or will not be scheduled. Each member's Description attribute holds
' its display text.
Option Explicit On
Option Strict On
Option Infer On

Namespace Adverts
''' <summary>
''' None and its alias Individual are both 0, so code comparing values cannot tell them apart. The
''' lettered ranges run from A = 1 to F = 6.
''' </summary>
Public Enum RangeEnum
    None = 0
    <ComponentModel.Description("A")> A = 1
    <ComponentModel.Description("B")> B = 2
    <ComponentModel.Description("C")> C = 3
    <ComponentModel.Description("D")> D = 4
    <ComponentModel.Description("E")> E = 5
    <ComponentModel.Description("F")> F = 6
    ''' <summary>
    ''' A fixed count for the hour rather than a lettered range.
    ''' </summary>
    Individual = None
End Enum

''' <summary>
''' The values run without gaps from Today = 0 to All = 11.
''' </summary>
Public Enum AdvertLogDateTimeSelectionEnum
    <ComponentModel.Description("Today")> Today = 0
    <ComponentModel.Description("Tomorrow")> Tomorrow = 1
    <ComponentModel.Description("This Week")> ThisWeek = 2
    <ComponentModel.Description("Last Week")> LastWeek = 3
    <ComponentModel.Description("Next Week")> NextWeek = 4
    <ComponentModel.Description("Last 7 days")> Last7Days = 5
    <ComponentModel.Description("Next 7 days")> Next7Days = 6
    <ComponentModel.Description("Old Adverts")> Old = 7
    <ComponentModel.Description("Future Adverts")> Future = 8
    <ComponentModel.Description("Custom date range")> Custom = 9
    <ComponentModel.Description("Inactive Adverts")> Inactive = 10
    <ComponentModel.Description("All Adverts")> All = 11
End Enum

''' <summary>
''' WillSchedule is 0, so a default-initialised value reads as WillSchedule rather than NotSet (5),
''' whose Description is empty.
''' </summary>
Public Enum SchedulableStatusEnum
    <ComponentModel.Description("Will Schedule")> WillSchedule = 0
    <ComponentModel.Description("Will not Schedule (not set as schedulable)")> SchedulingNoAdvertLines = 1
    <ComponentModel.Description("Will not Schedule (No plays requested)")> NoRequestedPlays = 2
    <ComponentModel.Description("Will not Schedule (Held)")> InHeldCategory = 3
    <ComponentModel.Description("Will not Schedule (Not valid for today)")> NotValidForToday = 4
    <ComponentModel.Description("")> NotSet = 5

End Enum

End Namespace
