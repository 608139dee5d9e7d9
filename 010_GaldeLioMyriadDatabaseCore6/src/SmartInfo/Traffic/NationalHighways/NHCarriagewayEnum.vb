Imports System.ComponentModel

Namespace SmartInfo.Traffic.NationalHighways
    ''' <summary>
    ''' This is used to define the location on the carriageway of the incident.
    ''' </summary>
    Public Enum NHCarriagewayEnum
        ''' <summary>
        ''' This is a connecting junction that merges onto the main carriageway.
        ''' NOTE: This may not include any traffic, just the markings on the road.
        ''' </summary>
        <Description("Connecting Carriageway")> ConnectingCarriageway = 0

        ''' <summary>
        ''' This is a way that is reserved for bikes and scooters.
        ''' </summary>
        <Description("Cycle track")> CycleTrack = 1

        ''' <summary>
        ''' This is a road that is used by vehicles that are looking to enter the main carriageway.
        ''' </summary>
        <Description("Entry slip road")> EntrySlipRoad = 2

        ''' <summary>
        ''' This is a road that is used by vehicles that are looking to exit the main carriageway.
        ''' </summary>
        <Description("Exit slip road")> ExitSlipRoad = 3

        ''' <summary>
        ''' This is a section of road that has a part that is higher than the rest.
        ''' </summary>
        <Description("Flyover")> Flyover = 4

        ''' <summary>
        ''' This is a section of road that only pedestrians can use.
        ''' </summary>
        <Description("Footpath")> Footpath = 5

        ''' <summary>
        ''' This is used to say that the road is on the left hand side of the main carriageway and can carry traffic in the same direction.
        ''' </summary>
        <Description("Left hand parallel carriageway")> LeftHandParallelCarriageway = 6

        ''' <summary>
        ''' This is a road that is used by vehicles that are looking to leave the main carriageway.
        ''' </summary>
        <Description("Left hand feeder road")> LeftHandFeederRoad = 7

        ''' <summary>
        ''' This is the main part of a road.
        ''' </summary>
        <Description("Main carriageway")> MainCarriageway = 8

        ''' <summary>
        ''' This is used to say that the road can carry traffic in the opposite direction.
        ''' </summary>
        <Description("Opposite carriageway")> OppositeCarriageway = 9

        ''' <summary>
        ''' This is used to say that two carriageways may run side by side, allowing mainly local interruptions in the other carriageway
        ''' </summary>
        <Description("Parallel carriageway")> ParallelCarriageway = 10

        ''' <summary>
        ''' This is a road that is used by vehicles that are looking to leave the main carriageway.
        ''' </summary>
        <Description("Right hand feeder road")> RightHandFeederRoad = 11

        ''' <summary>
        ''' This is used to say that the road is on the right hand side of the main carriageway and can carry traffic in the same direction.
        ''' </summary>
        <Description("Right hand parallel carriageway")> RightHandParallelCarriageway = 12

        ''' <summary>
        ''' This is a type of junction that is in the shape of a circle where cars go round until they reach their exit.
        ''' </summary>
        <Description("Roundabout")> Roundabout = 13

        ''' <summary>
        ''' This is used to say that there is a minor road alongside the main carriageway.
        ''' </summary>
        <Description("Service road")> ServiceRoad = 14

        ''' <summary>
        ''' This is used to say that both entry and exit slip roads have been named.
        ''' </summary>
        <Description("Slip roads")> SlipRoads = 15

        ''' <summary>
        ''' This is a section of road that is covered by a tunnel.
        ''' </summary>
        <Description("Underpass")> Underpass = 16

        ''' <summary>
        ''' This is used to say that there are multiple carriageways affected.
        ''' </summary>
        <Description("Unspecified carriageway")> UnspecifiedCarriageway = 17

        ''' <summary>
        ''' Extended carriageway.
        ''' </summary>
        <Description("Extended carriageway")> ExtendedG = 18
    End Enum
End Namespace
