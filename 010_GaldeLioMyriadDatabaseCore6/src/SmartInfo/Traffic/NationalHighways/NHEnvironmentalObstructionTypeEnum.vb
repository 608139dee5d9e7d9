' Names the kinds of environmental obstruction an event can carry, pairing each member with a
' Description attribute that holds its display text. No member sets a value, so each underlying
' Integer is its position counting from 0: Avalanches is 0 and ExtendedG is 18. An unset field of
' this type reads as Avalanches.
Imports System.ComponentModel

Namespace SmartInfo.Traffic.NationalHighways
    Public Enum NHEnvironmentalObstructionTypeEnum
        <Description("Avalanches")>
        Avalanches

        <Description("Earthquake damage")>
        EarthquakeDamage

        <Description("Fallen trees")>
        FallenTrees

        <Description("Falling ice")>
        FallingIce

        <Description("Falling light ice or snow")>
        FallingLightIceOrSnow

        <Description("Flash floods")>
        FlashFloods

        <Description("Flooding")>
        Flooding

        <Description("Forest fire")>
        ForestFire

        <Description("Grass fire")>
        GrassFire

        <Description("Landslips")>
        Landslips

        <Description("Mud slide")>
        MudSlide

        <Description("Sewer overflow")>
        SewerOverflow

        ''' <summary>
        ''' Rockfalls (12) comes after SewerOverflow (11), so the list is not alphabetical.
        ''' Re-sorting it would renumber every member after the first one that moves.
        ''' </summary>
        <Description("Rockfalls")>
        Rockfalls

        <Description("Serious fire")>
        SeriousFire

        <Description("Smoke or fumes")>
        SmokeOrFumes

        <Description("Storm damage")>
        StormDamage

        <Description("Subsidence")>
        Subsidence

        <Description("Other")>
        Other

        <Description("ExtendedG")>
        ExtendedG

    End Enum
End Namespace
