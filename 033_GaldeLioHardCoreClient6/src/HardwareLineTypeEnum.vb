''' <summary>
''' Unused is 0, so an unset line type reads as Unused.
''' </summary>
Public Enum HardwareLineTypeEnum

    Unused
    Input
    Output
    InputOutput

End Enum
