' Kinds of new clock, numbered implicitly from AdvancedPopulated at zero.
Namespace Schedule
    Public Enum NewClockTypeEnum
        AdvancedPopulated
        AdvancedEmpty
        Simple
    End Enum
End Namespace
