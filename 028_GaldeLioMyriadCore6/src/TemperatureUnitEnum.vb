Imports System.ComponentModel
Public Enum TemperatureUnitEnum
    ''' <summary>
    ''' Description supplies the display symbol. Celsius is the default 0.
    ''' </summary>
    <Description("°C")> Celsius = 0
    <Description("°F")> Fahrenheit = 1

    ' Members the callers use, numbered on from the ones above.
    C = 2
    F = 3

End Enum
