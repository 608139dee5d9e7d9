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

    ' Members the callers use, numbered on from the ones above.
    KilometersPerHour = 3
    KilometresPerHour = 4
    MilesPerHour = 5

End Enum
