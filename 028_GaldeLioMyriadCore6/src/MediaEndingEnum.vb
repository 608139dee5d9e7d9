Imports System.ComponentModel

''' <summary>
''' Values are powers of two but not marked Flags, so ToString of a combination prints a number.
''' </summary>
Public Enum MediaEndingEnum
    <Description("Non-specific")> NonSpecific = 0
    <Description("Ends")> Ends = 1
    <Description("Fades")> Fades = 2
    <Description("Sustain")> Sustain = 4
    <Description("Slow fade")> SlowFade = 8

End Enum
