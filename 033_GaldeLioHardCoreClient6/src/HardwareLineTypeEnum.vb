''' <summary>
''' Unused is 0, so an unset line type reads as Unused.
''' </summary>
Public Enum HardwareLineTypeEnum

    Unused
    Input
    Output
    InputOutput

    ' Members the callers use, numbered on from the ones above.
    Analogue = 4
    DualSocket = 5
    MediaOutput = 6
    SingleTransition = 7

End Enum
