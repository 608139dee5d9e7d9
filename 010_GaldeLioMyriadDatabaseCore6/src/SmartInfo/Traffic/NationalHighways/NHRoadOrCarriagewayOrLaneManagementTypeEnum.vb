' Lists management measures for roads, carriageways and lanes, each with a camel-case JsonProperty
' name and display text in a Description attribute. Values are positional, from
' CarPoolLaneInOperation 0 to ExtendedG 30, so an unset field reads as CarPoolLaneInOperation.
' Several members are opposites or near-duplicates placed close together, so each one must be
' matched exactly.
Imports System.ComponentModel
Imports Newtonsoft.Json
Namespace SmartInfo.Traffic.NationalHighways
    Public Enum NHRoadOrCarriagewayOrLaneManagementTypeEnum
        ''' <summary>
        ''' Each JsonProperty text is the member name with its first letter lowered, so
        ''' KeepToTheLeft becomes keepToTheLeft. Keep that pattern when adding members.
        ''' </summary>
        <JsonProperty("carPoolLaneInOperation")>
        <Description("Car pool lane in operation")>
        CarPoolLaneInOperation

        <JsonProperty("carriagewayClosures")>
        <Description("Carriageway closures")>
        CarriagewayClosures

        <JsonProperty("clearALaneForEmergencyVehicles")>
        <Description("Clear a lane for emergency vehicles")>
        ClearALaneForEmergencyVehicles

        <JsonProperty("clearALaneForSnowploughsAndGrittingVehicles")>
        <Description("Clear a lane for snowploughs and gritting vehicles")>
        ClearALaneForSnowploughsAndGrittingVehicles

        <JsonProperty("closedPermanentlyForTheWinter")>
        <Description("Closed permanently for the winter")>
        ClosedPermanentlyForTheWinter

        <JsonProperty("contraflow")>
        <Description("Contraflow")>
        Contraflow

        ''' <summary>
        ''' DoNotUseSpecifiedLanesOrCarriageways (6), UseOfSpecifiedLanesOrCarriagewaysAllowed (25)
        ''' and UseSpecifiedLanesOrCarriageways (26) differ by only a few words, yet they are three
        ''' separate values.
        ''' </summary>
        <JsonProperty("doNotUseSpecifiedLanesOrCarriageways")>
        <Description("Do not use specified lanes or carriageways")>
        DoNotUseSpecifiedLanesOrCarriageways

        ''' <summary>
        ''' HardShoulderRunningInOperation (7) and HardShoulderRunningNotInOperation (8) are
        ''' adjacent opposites, so an Integer that is off by one flips the meaning.
        ''' </summary>
        <JsonProperty("hardShoulderRunningInOperation")>
        <Description("Hard shoulder running in operation")>
        HardShoulderRunningInOperation

        <JsonProperty("hardShoulderRunningNotInOperation")>
        <Description("Hard shoulder running not in operation")>
        HardShoulderRunningNotInOperation

        <JsonProperty("heightRestrictionInOperation")>
        <Description("Height restriction in operation")>
        HeightRestrictionInOperation

        ''' <summary>
        ''' The Description writes "short-term" with a hyphen, while the member name and the
        ''' JsonProperty have none. Description text cannot be derived from the name mechanically
        ''' here.
        ''' </summary>
        <JsonProperty("intermittentShortTermClosures")>
        <Description("Intermittent short-term closures")>
        IntermittentShortTermClosures

        <JsonProperty("keepToTheLeft")>
        <Description("Keep to the left")>
        KeepToTheLeft

        <JsonProperty("keepToTheRight")>
        <Description("Keep to the right")>
        KeepToTheRight

        <JsonProperty("laneClosures")>
        <Description("Lane closures")>
        LaneClosures

        <JsonProperty("lanesDeviated")>
        <Description("Lanes deviated")>
        LanesDeviated

        <JsonProperty("narrowLanes")>
        <Description("Narrow lanes")>
        NarrowLanes

        <JsonProperty("newRoadworksLayout")>
        <Description("New roadworks layout")>
        NewRoadworksLayout

        <JsonProperty("overnightClosures")>
        <Description("Overnight closures")>
        OvernightClosures

        ''' <summary>
        ''' RoadCleared (18) sits next to RoadClosed (19) and has the opposite meaning. Both names
        ''' start with "Road", so matching on that prefix would hit both.
        ''' </summary>
        <JsonProperty("roadCleared")>
        <Description("Road cleared")>
        RoadCleared

        <JsonProperty("roadClosed")>
        <Description("Road closed")>
        RoadClosed

        <JsonProperty("rollingRoadBlock")>
        <Description("Rolling road block")>
        RollingRoadBlock

        <JsonProperty("rushHourLaneInOperation")>
        <Description("Rush hour lane in operation")>
        RushHourLaneInOperation

        <JsonProperty("singleAlternateLineTraffic")>
        <Description("Single alternate line traffic")>
        SingleAlternateLineTraffic

        <JsonProperty("tidalFlowLaneInOperation")>
        <Description("Tidal flow lane in operation")>
        TidalFlowLaneInOperation

        <JsonProperty("turnAroundInOperation")>
        <Description("Turn around in operation")>
        TurnAroundInOperation

        <JsonProperty("useOfSpecifiedLanesOrCarriagewaysAllowed")>
        <Description("Use of specified lanes or carriageways allowed")>
        UseOfSpecifiedLanesOrCarriagewaysAllowed

        <JsonProperty("useSpecifiedLanesOrCarriageways")>
        <Description("Use specified lanes or carriageways")>
        UseSpecifiedLanesOrCarriageways

        <JsonProperty("vehicleStorageInOperation")>
        <Description("Vehicle storage in operation")>
        VehicleStorageInOperation

        <JsonProperty("weightRestrictionInOperation")>
        <Description("Weight restriction in operation")>
        WeightRestrictionInOperation

        <JsonProperty("other")>
        <Description("Other")>
        Other

        ''' <summary>
        ''' The Description "Extended G" contains a space that the member name and the JsonProperty
        ''' "extendedG" lack. Other (29) is the last ordinary member.
        ''' </summary>
        <JsonProperty("extendedG")>
        <Description("Extended G")>
        ExtendedG

    End Enum
End Namespace
