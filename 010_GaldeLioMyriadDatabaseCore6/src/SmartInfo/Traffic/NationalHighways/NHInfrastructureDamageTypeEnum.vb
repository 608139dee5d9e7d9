' Lists categories of infrastructure damage, with display text in each Description attribute.
' Values are implicit and positional, from BurstPipe 0 to ExtendedG 15, so inserting a member
' anywhere but the end shifts the number of every member after it.
Imports System.ComponentModel

Namespace SmartInfo.Traffic.NationalHighways
    Public Enum NHInfrastructureDamageTypeEnum

        <Description("Burst pipe")>
        BurstPipe

        <Description("Burst water main")>
        BurstWaterMain

        <Description("Collapsed sewer")>
        CollapsedSewer

        <Description("Damaged bridge")>
        DamagedBridge

        <Description("Damaged crash barrier")>
        DamagedCrashBarrier

        <Description("Damaged flyover")>
        DamagedFlyover

        <Description("Damaged gallery")>
        DamagedGallery

        <Description("Damaged gantry")>
        DamagedGantry

        <Description("Damaged road surface")>
        DamagedRoadSurface

        <Description("Damaged tunnel")>
        DamagedTunnel

        <Description("Damaged viaduct")>
        DamagedViaduct

        <Description("Fallen power cables")>
        FallenPowerCables

        <Description("Gas leak")>
        GasLeak

        ''' <summary>
        ''' WeakBridge (13) and DamagedBridge (3) are separate members, so a check for any bridge
        ''' problem has to test both values.
        ''' </summary>
        <Description("Weak bridge")>
        WeakBridge

        <Description("Other")>
        Other

        <Description("ExtendedG")>
        ExtendedG

    End Enum
End Namespace
