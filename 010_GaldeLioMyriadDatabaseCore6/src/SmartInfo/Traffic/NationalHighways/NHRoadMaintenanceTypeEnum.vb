' Lists types of maintenance activity, with display text in Description attributes, numbered by
' position from AccidentRepairWork 0 to ExtendedG 21.
Imports System.ComponentModel

Namespace SmartInfo.Traffic.NationalHighways
    Public Enum NHRoadMaintenanceTypeEnum
        <Description("Accident repair work")>
        AccidentRepairWork

        ''' <summary>
        ''' ClearanceWork is 1 here but 2 in NHObstructionTypeEnum, so convert between the two enums
        ''' by name.
        ''' </summary>
        <Description("Clearance work")>
        ClearanceWork

        <Description("Controlled avalanche")>
        ControlledAvalanche

        ''' <summary>
        ''' InstallationWork (3) comes before GrassCuttingWork (4), and RoadworksClearance (13)
        ''' comes before Roadworks (14). The order is therefore not alphabetical, and re-sorting
        ''' would renumber these members.
        ''' </summary>
        <Description("Installation work")>
        InstallationWork

        <Description("Grass cutting work")>
        GrassCuttingWork

        <Description("Litter clearance")>
        LitterClearance

        ''' <summary>
        ''' MaintenanceWork (6) and MaintenancePeopleOnRoad (7) are separate values, as are
        ''' RepairWork (9) and AccidentRepairWork (0).
        ''' </summary>
        <Description("Maintenance work")>
        MaintenanceWork

        <Description("Maintenance people on road")>
        MaintenancePeopleOnRoad

        <Description("Overhead works")>
        OverheadWorks

        <Description("Repair work")>
        RepairWork

        <Description("Resurfacing work")>
        ResurfacingWork

        <Description("Road marking work")>
        RoadMarkingWork

        <Description("Roadside work")>
        RoadsideWork

        <Description("Roadworks clearance")>
        RoadworksClearance

        <Description("Roadworks")>
        Roadworks

        <Description("Rock fall preventative maintenance")>
        RockFallPreventativeMaintenance

        <Description("Salting in progress")>
        SaltingInProgress

        <Description("Snowploughs in use")>
        SnowploughsInUse

        <Description("Sweeping of road")>
        SweepingOfRoad

        <Description("Tree and vegetation cutting work")>
        TreeAndVegetationCuttingWork

        <Description("Other")>
        Other

        <Description("ExtendedG")>
        ExtendedG

    End Enum
End Namespace
