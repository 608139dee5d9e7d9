Imports System.ComponentModel
Imports GaldeLio.Common6

''' <summary>
''' Kph is 0, so an unset wind speed unit defaults to Kph.
''' </summary>
Public Enum WindSpeedUnitEnum
    <Description("kph")>
    Kph = 0

    <Description("mph")>
    Mph = 1

    <Description("m/s")>
    MetresPerSecond = 2
End Enum
