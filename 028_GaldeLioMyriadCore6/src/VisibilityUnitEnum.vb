Imports System.ComponentModel

''' <summary>
''' Metres is 0, so an unset value reads as metres.
''' </summary>
Public Enum VisibilityUnitEnum
    <Description("metres")>
    Metres = 0

    <Description("feet")>
    Feet = 1

    ' Members the callers use, numbered on from the ones above.
    Meters = 2

End Enum
