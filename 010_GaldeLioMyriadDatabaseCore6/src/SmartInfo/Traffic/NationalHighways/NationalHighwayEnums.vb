' Enumerations for traffic-event data: one for how current a record's validity is, and one for the
' kind of vehicle causing an obstruction. Every member carries a Description caption for display
' text. Only the validity members also carry a camel-case JsonProperty name. Neither enum sets
' explicit values, so each member's number is its position counted from zero. Inserting or
' reordering members therefore changes the numbers of all later members.
Imports System.ComponentModel
Imports Newtonsoft.Json

Namespace SmartInfo.Traffic.NationalHighways

    ''' <summary>
    ''' Values run Active 0, Planned 1, Suspended 2, DefinedByValidityTimeSpec 3, so an unset field
    ''' reads as Active.
    ''' </summary>
    Public Enum NHValidityStatusEnum

        <JsonProperty("active")>
        <Description("Active")>
        Active

        <JsonProperty("planned")>
        <Description("Planned")>
        Planned

        <JsonProperty("suspended")>
        <Description("Suspended")>
        Suspended

        ''' <summary>
        ''' Its caption says the status follows start and end times rather than being fixed.
        ''' </summary>
        <JsonProperty("definedByValidityTimeSpec")>
        <Description("Defined by Start/End time")>
        DefinedByValidityTimeSpec

    End Enum

    ''' <summary>
    ''' Members count up from AbandonedVehicle 0 to ExtendedG 28, with only Description attributes
    ''' and no JSON names.
    ''' </summary>
    Public Enum NHVehicleObstructionTypeEnum

        <Description("Abandoned vehicle")>
        AbandonedVehicle

        <Description("Abnormal load")>
        AbnormalLoad

        <Description("Broken down vehicle")>
        BrokenDownVehicle

        <Description("Convoy")>
        Convoy

        <Description("Damaged vehicle")>
        DamagedVehicle

        <Description("Dangerous slow moving vehicle")>
        DangerousSlowMovingVehicle

        <Description("Emergency vehicle")>
        EmergencyVehicle

        <Description("High speed emergency vehicle")>
        HighSpeedEmergencyVehicle

        <Description("Long load")>
        LongLoad

        <Description("High speed chase")>
        HighSpeedChase

        <Description("Medical emergency")>
        MedicalEmergency

        <Description("Military convoy")>
        MilitaryConvoy

        <Description("Overheight vehicle")>
        OverheightVehicle

        <Description("Prohibited vehicle on the road")>
        ProhibitedVehicleOnTheRoad

        <Description("Reckless driver")>
        RecklessDriver

        <Description("Slow vehicle")>
        SlowVehicle

        <Description("Special permit transport")>
        SpecialPermitTransport

        <Description("Tracked vehicle")>
        TrackedVehicle

        <Description("Unlit vehicle on the road")>
        UnlitVehicleOnTheRoad

        <Description("Vehicle on fire")>
        VehicleOnFire

        <Description("Vehicle carrying hazardous materials")>
        VehicleCarryingHazardousMaterials

        <Description("Vehicle in difficulty")>
        VehicleInDifficulty

        <Description("Vehicle on wrong carriageway")>
        VehicleOnWrongCarriageway

        <Description("Vehicle stuck")>
        VehicleStuck

        <Description("Vehicle with overheight load")>
        VehicleWithOverheightLoad

        <Description("Vehicle with overwide load")>
        VehicleWithOverwideLoad

        <Description("Winter maintenance vehicle in transfer")>
        WinterMaintenanceVehicleInTransfer

        ''' <summary>
        ''' Other is 27, so a default zero reads as AbandonedVehicle, not Other.
        ''' </summary>
        <Description("Other")>
        Other

        ''' <summary>
        ''' ExtendedG is last, at 28; new members added after it keep the earlier numbers unchanged.
        ''' </summary>
        <Description("ExtendedG")>
        ExtendedG

    End Enum

End Namespace
