''' <summary>
''' Invalid is -1, which makes Clear 0, so an unset field reads as Clear, not Invalid.
''' </summary>
Public Enum HardwareLineStateEnum

    [Invalid] = -1
    Clear
    [Set]
    Flash
    Pulse

End Enum
