' Defines two independent lane vocabularies, both with display text in Description attributes.
' NHLaneEnum names lanes and roadside areas by their role, while NHLaneEnumExtensionTypeEnum uses
' short codes whose descriptions give side, kind and number. Neither enum sets explicit values, so
' each member's Integer is its position from 0, and an unset field of either type reads as its
' first member.
Imports System.ComponentModel

Namespace SmartInfo.Traffic.NationalHighways
    ''' <summary>
    ''' Has 28 members, numbered 0 to 27. Because AllLanesCompleteCarriageway is the zero value, an
    ''' unset field reads as all lanes affected rather than as no lane.
    ''' </summary>
    Public Enum NHLaneEnum
        <Description("All lanes on the carriageway are affected")>
        AllLanesCompleteCarriageway

        <Description("Bus lane")>
        BusLane

        <Description("Bus stop")>
        BusStop

        <Description("Car pool lane")>
        CarPoolLane

        <Description("Central reservation")>
        CentralReservation

        <Description("Crawler lane")>
        CrawlerLane

        <Description("Cycle lane")>
        CycleLane

        <Description("Emergency lane")>
        EmergencyLane

        <Description("Escape lane")>
        EscapeLane

        <Description("Express lane")>
        ExpressLane

        <Description("Hard shoulder")>
        HardShoulder

        <Description("Heavy vehicle lane")>
        HeavyVehicleLane

        <Description("Lay by")>
        LayBy

        <Description("Left hand turning lane")>
        LeftHandTurningLane

        <Description("Left lane")>
        LeftLane

        <Description("Local traffic lane")>
        LocalTrafficLane

        <Description("Middle lane")>
        MiddleLane

        <Description("Overtaking lane")>
        OvertakingLane

        <Description("Right hand turning lane")>
        RightHandTurningLane

        <Description("Right lane")>
        RightLane

        <Description("Rush hour lane")>
        RushHourLane

        <Description("Set down area")>
        SetDownArea

        <Description("Slow vehicle lane")>
        SlowVehicleLane

        <Description("Through traffic lane")>
        ThroughTrafficLane

        <Description("Tidal flow lane")>
        TidalFlowLane

        <Description("Turning lane")>
        TurningLane

        <Description("Verge")>
        Verge

        ''' <summary>
        ''' Here the Description of ExtendedG is "Extended" rather than "ExtendedG" as in several
        ''' sibling enums, so looking up members by description text gives different strings from
        ''' enum to enum.
        ''' </summary>
        <Description("Extended")>
        ExtendedG
    End Enum

    ''' <summary>
    ''' Has 32 codes numbered 0 to 31, in blocks: left additional lanes 0–5, left hard shoulder 6,
    ''' right additional lanes 7–12, right hard shoulder 13, left permanent lanes 14–22 and right
    ''' permanent lanes 23–31.
    ''' </summary>
    Public Enum NHLaneEnumExtensionTypeEnum
        <Description("Left Additional Nearside Lane 1")>
        NL1

        <Description("Left Additional Nearside Lane 2")>
        NL2

        <Description("Left Additional Nearside Lane 3")>
        NL3

        <Description("Left Additional Offside Lane 1")>
        OL1

        <Description("Left Additional Offside Lane 2")>
        OL2

        <Description("Left Additional Offside Lane 3")>
        OL3

        <Description("Left Hard Shoulder")>
        LH

        <Description("Right Additional Nearside Lane 1")>
        NR1

        <Description("Right Additional Nearside Lane 2")>
        NR2

        <Description("Right Additional Nearside Lane 3")>
        NR3

        <Description("Right Additional Offside Lane 1")>
        OR1

        <Description("Right Additional Offside Lane 2")>
        OR2

        <Description("Right Additional Offside Lane 3")>
        OR3

        <Description("Right Hard Shoulder")>
        RH

        ''' <summary>
        ''' Permanent lanes map to Integers by a fixed offset. CLn is 13 + n, so CL4 is 17, and CRn
        ''' is 22 + n, so CR9 is 31. Any Integer-to-enum conversion depends on this exact ordering.
        ''' </summary>
        <Description("Left Permanent Lane 1")>
        CL1

        <Description("Left Permanent Lane 2")>
        CL2

        <Description("Left Permanent Lane 3")>
        CL3

        <Description("Left Permanent Lane 4")>
        CL4

        <Description("Left Permanent Lane 5")>
        CL5

        <Description("Left Permanent Lane 6")>
        CL6

        <Description("Left Permanent Lane 7")>
        CL7

        <Description("Left Permanent Lane 8")>
        CL8

        <Description("Left Permanent Lane 9")>
        CL9

        <Description("Right Permanent Lane 1")>
        CR1

        <Description("Right Permanent Lane 2")>
        CR2

        <Description("Right Permanent Lane 3")>
        CR3

        <Description("Right Permanent Lane 4")>
        CR4

        <Description("Right Permanent Lane 5")>
        CR5

        <Description("Right Permanent Lane 6")>
        CR6

        <Description("Right Permanent Lane 7")>
        CR7

        <Description("Right Permanent Lane 8")>
        CR8

        <Description("Right Permanent Lane 9")>
        CR9
    End Enum
End Namespace
