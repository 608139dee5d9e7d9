' Lists causes of obstruction on the road, from crashes to spillages, each with display text in a
' Description attribute. Values are positional, from AirCrash 0 to ExtendedG 24.
Imports System.ComponentModel

Namespace SmartInfo.Traffic.NationalHighways
    Public Enum NHObstructionTypeEnum
        <Description("Air crash")>
        AirCrash

        <Description("Children on roadway")>
        ChildrenOnRoadway

        ''' <summary>
        ''' ClearanceWork is 2 here but 1 in NHRoadMaintenanceTypeEnum, so any mapping between the
        ''' two enums must go by name, not by Integer.
        ''' </summary>
        <Description("Clearance work")>
        ClearanceWork

        <Description("Crane operating")>
        CraneOperating

        <Description("Cyclists on roadway")>
        CyclistsOnRoadway

        ''' <summary>
        ''' Debris (5) and SnowAndIceDebris (19) are distinct members. The name Debris also differs
        ''' from its Description text, so lookups by name and lookups by description need different
        ''' strings.
        ''' </summary>
        <Description("Debris on the road")>
        Debris

        <Description("Explosion")>
        Explosion

        <Description("Explosion hazard")>
        ExplosionHazard

        <Description("Hazards on the road")>
        HazardsOnTheRoad

        <Description("Incident")>
        Incident

        <Description("Industrial accident")>
        IndustrialAccident

        <Description("Object on the road")>
        ObjectOnTheRoad

        <Description("Objects falling from moving vehicle")>
        ObjectsFallingFromMovingVehicle

        <Description("Obstruction on the road")>
        ObstructionOnTheRoad

        <Description("People on roadway")>
        PeopleOnRoadway

        <Description("Rail crash")>
        RailCrash

        <Description("Rescue and recovery work")>
        RescueAndRecoveryWork

        <Description("Severe frost damaged roadway")>
        SevereFrostDamagedRoadway

        <Description("Shed load")>
        ShedLoad

        <Description("Snow and ice debris")>
        SnowAndIceDebris

        <Description("Spillage occurring from moving vehicle")>
        SpillageOccurringFromMovingVehicle

        <Description("Spillage on the road")>
        SpillageOnTheRoad

        <Description("Unprotected accident area")>
        UnprotectedAccidentArea

        ''' <summary>
        ''' Other (23) and ExtendedG (24) close the list, and any member inserted before them would
        ''' renumber both.
        ''' </summary>
        <Description("Other")>
        Other

        <Description("ExtendedG")>
        ExtendedG

    End Enum
End Namespace
