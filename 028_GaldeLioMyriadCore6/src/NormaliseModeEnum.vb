Imports System.ComponentModel
Imports GaldeLio.Common6.EnumFunctions


Public Enum NormaliseModeEnum
    ''' <summary>
    ''' Values start at -1, so EnumOrder gives the 0-based order. Peak, not Disabled, is the
    ''' default 0.
    ''' </summary>
    <Description("No normalisation")> <EnumOrder(Order:=0)> Disabled = -1
    <Description("Peak normalise")> <EnumOrder(Order:=1)> Peak = 0
    <Description("RMS normalise")> <EnumOrder(Order:=2)> RMS = 1

    ' Members the callers use, numbered on from the ones above.
    DatabaseLevels = 2
    ''' <summary>The level is applied as a fixed gain, with no normalisation to a measured level.</summary>
    <Description("Gain")> Gain = 4
    <Description("Auto track")> AutoTrack = 5

    ' Names callers give the members above.
    <Description("No normalisation")> <EnumOrder(Order:=0)> None = Disabled
    <Description("Peak normalise")> <EnumOrder(Order:=1)> PeakLevelNormalisation = Peak
    <Description("RMS normalise")> <EnumOrder(Order:=2)> RMSNormalisation = RMS
    <Description("No normalisation")> <EnumOrder(Order:=0)> NoNormalisation = Disabled
    <Description("No normalisation")> <EnumOrder(Order:=0)> Off = Disabled
    <Description("Gain")> Fixed = Gain

End Enum
