' Lists weather and environment conditions that make driving worse, each labelled through a
' Description attribute. Values are positional, from BadWeather 0 to ExtendedG 51, and they encode
' no order of severity, so comparing members numerically says nothing about how bad a condition
' is.
Imports System.ComponentModel

Namespace SmartInfo.Traffic.NationalHighways
    Public Enum NHPoorEnvironmentTypeEnum
        <Description("Bad weather")>
        BadWeather

        <Description("Blizzard")>
        Blizzard

        <Description("Blowing dust")>
        BlowingDust

        <Description("Blowing snow")>
        BlowingSnow

        <Description("Crosswinds")>
        Crosswinds

        <Description("Damaging hail")>
        DamagingHail

        ''' <summary>
        ''' Fog is spread over separate members that are not adjacent: DenseFog 6, Fog 10,
        ''' FreezingFog 11, ModerateFog 21 and PatchyFog 26. A test for any fog has to list them
        ''' all.
        ''' </summary>
        <Description("Dense fog")>
        DenseFog

        <Description("Eclipse")>
        Eclipse

        <Description("Extreme cold")>
        ExtremeCold

        <Description("Extreme heat")>
        ExtremeHeat

        <Description("Fog")>
        Fog

        <Description("Freezing fog")>
        FreezingFog

        <Description("Frost")>
        Frost

        ''' <summary>
        ''' Wind members are scattered in the same way: Crosswinds 4, Gales 13, GustyWinds 14,
        ''' HurricaneForceWinds 19, StormForceWinds 40, StrongGustsOfWind 41, StrongWinds 42 and
        ''' VeryStrongGustsOfWind 47.
        ''' </summary>
        <Description("Gales")>
        Gales

        <Description("Gusty winds")>
        GustyWinds

        <Description("Hail")>
        Hail

        <Description("Heavy frost")>
        HeavyFrost

        <Description("Heavy rain")>
        HeavyRain

        <Description("Heavy snowfall")>
        HeavySnowfall

        <Description("Hurricane force winds")>
        HurricaneForceWinds

        <Description("Low sun glare")>
        LowSunGlare

        <Description("Moderate fog")>
        ModerateFog

        <Description("Nearby fire")>
        NearbyFire

        <Description("Nearby flooding")>
        NearbyFlooding

        <Description("Ozone pollution")>
        OzonePollution

        ''' <summary>
        ''' Pollution (25) comes before PatchyFog (26), which breaks alphabetical order. Sorting the
        ''' members would swap the Integers of these two.
        ''' </summary>
        <Description("Pollution")>
        Pollution

        <Description("Patchy fog")>
        PatchyFog

        <Description("Precipitation in the area")>
        PrecipitationInTheArea

        ''' <summary>
        ''' Rain (28), HeavyRain (17), Showers (33), RainChangingToSnow (29) and SnowChangingToRain
        ''' (37) are all separate values as well.
        ''' </summary>
        <Description("Rain")>
        Rain

        <Description("Rain changing to snow")>
        RainChangingToSnow

        <Description("Sand storms")>
        SandStorms

        <Description("Severe exhaust pollution")>
        SevereExhaustPollution

        <Description("Severe smog")>
        SevereSmog

        <Description("Showers")>
        Showers

        <Description("Sleet")>
        Sleet

        <Description("Smog alert")>
        SmogAlert

        <Description("Smoke hazard")>
        SmokeHazard

        <Description("Snow changing to rain")>
        SnowChangingToRain

        <Description("Snowfall")>
        Snowfall

        <Description("Spray hazard")>
        SprayHazard

        <Description("Storm force winds")>
        StormForceWinds

        <Description("Strong gusts of wind")>
        StrongGustsOfWind

        <Description("Strong winds")>
        StrongWinds

        <Description("Swarms of insects")>
        SwarmsOfInsects

        <Description("Temperature falling")>
        TemperatureFalling

        <Description("Thunderstorms")>
        Thunderstorms

        <Description("Tornadoes")>
        Tornadoes

        <Description("Very strong gusts of wind")>
        VeryStrongGustsOfWind

        <Description("Visibility reduced")>
        VisibilityReduced

        <Description("White out")>
        WhiteOut

        <Description("Winter storm")>
        WinterStorm

        ''' <summary>
        ''' ExtendedG is last, at 51. Appending new conditions after it leaves every existing number
        ''' unchanged.
        ''' </summary>
        <Description("ExtendedG")>
        ExtendedG

    End Enum
End Namespace
