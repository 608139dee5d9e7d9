''' <summary>
''' Invalid is -1, which makes Clear 0, so an unset field reads as Clear, not Invalid.
''' </summary>
Public Enum HardwareLineStateEnum

    [Invalid] = -1
    Clear
    [Set]
    Flash
    Pulse

    ' Members the callers use: other names for a member above share its value; new ones are numbered on.
    Activated = [Set]
    Active = [Set]
    Available = 4
    Deactivated = Clear
    FaderStart = 5
    High = [Set]
    Inactive = Clear
    Low = Clear
    Off = Clear
    Offline = 6
    [On] = [Set]
    Pending = 7
    Play = 8
    Standby = 9

End Enum
