' Traffic flow directions along an affected network element, each value carrying a Description
' with display text. Values run contiguously from Aligned at 0 to ExtendedG at 20.
Imports System.ComponentModel

Namespace SmartInfo.Traffic.NationalHighways
    ''' <summary>
    ''' Intended traffic flow direction along the affected network element
    ''' </summary>
    Public Enum NHDirectionEnum
        ''' <summary>
        ''' Members from 0 to 6 are non-compass directions such as rings and rotation senses, listed
        ''' alphabetically.
        ''' </summary>
        <Description("Aligned with the direction of the linear element")>
        Aligned = 0

        <Description("All directions")>
        AllDirections = 1

        <Description("Anticlockwise")>
        Anticlockwise = 2

        <Description("Both ways")>
        BothWays = 3

        <Description("Clockwise")>
        Clockwise = 4

        <Description("Inner ring")>
        InnerRing = 5

        <Description("Outer ring")>
        OuterRing = 6

        ''' <summary>
        ''' Compass bearings occupy values 7 to 14, in alphabetical order.
        ''' </summary>
        <Description("Eastbound")>
        EastBound = 7

        <Description("Northbound")>
        NorthBound = 8

        <Description("Northeast bound")>
        NorthEastBound = 9

        <Description("Northwest bound")>
        NorthWestBound = 10

        <Description("Southbound")>
        SouthBound = 11

        <Description("Southeast bound")>
        SouthEastBound = 12

        <Description("Southwest bound")>
        SouthWestBound = 13

        <Description("Westbound")>
        WestBound = 14

        ''' <summary>
        ''' Town-relative directions take values 15 and 16.
        ''' </summary>
        <Description("Inbound towards town")>
        InboundTowardsTown = 15

        <Description("Outbound from town")>
        OutboundFromTown = 16

        <Description("Opposite direction")>
        Opposite = 17

        ''' <summary>
        ''' Unknown is 18, not zero, so a default-initialised value reads as Aligned rather than
        ''' Unknown.
        ''' </summary>
        <Description("Unknown direction")>
        Unknown = 18

        <Description("Other direction")>
        Other = 19

        <Description("Extended value")>
        ExtendedG = 20
    End Enum
End Namespace
