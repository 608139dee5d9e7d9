Imports System.ComponentModel

Namespace SmartInfo.Traffic.NationalHighways
    ''' <summary>
    ''' The nature of construction work done.
    ''' </summary>
    Public Enum NHConstructionWorkTypeEnum
        ''' <summary>
        ''' Blasting work is being carried out.
        ''' </summary>
        <Description("Blasting work")> BlastingWork = 0

        ''' <summary>
        ''' General construction work is being carried out.
        ''' </summary>
        <Description("Construction work")> ConstructionWork = 1
        ''' <summary>
        ''' Demolition work is being carried out.
        ''' </summary>
        <Description("Demolition work")> DemolitionWork = 2

        ''' <summary>
        ''' A road is being improved or upgraded.
        ''' </summary>
        <Description("Road improvement or upgrading")> RoadImprovementOrUpgrading = 3

        ''' <summary>
        ''' A road is being widened and this could result in extra lanes or narrower lane widths.
        ''' </summary>
        <Description("Road widening work")> RoadWideningWork = 4

        ''' <summary>
        ''' This is used to say that further information is available in a comment.
        ''' </summary>
        <Description("ExtendedG")> ExtendedG = 5

        ''' <summary>
        ''' This is used to say that none of the preceeding types apply.
        ''' </summary>
        <Description("Other")> Other = 6
    End Enum

End Namespace
