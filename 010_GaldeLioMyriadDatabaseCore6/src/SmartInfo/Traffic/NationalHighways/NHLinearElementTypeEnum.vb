' Identifies which carriageway or slip road of a linear element is meant, with positional values
' from ACarriageway 0 to Other 6. Unlike most enums beside it, it has no ExtendedG member, so
' Other is its only catch-all.
Imports System.ComponentModel

Namespace SmartInfo.Traffic.NationalHighways
    Public Enum NHLinearElementTypeEnum
        <Description("A carriageway")>
        ACarriageway

        <Description("B carriageway")>
        BCarriageway

        <Description("A carriageway entry slip")>
        ACarriagewayEntrySlip

        <Description("A carriageway exit slip")>
        ACarriagewayExitSlip

        <Description("B carriageway entry slip")>
        BCarriagewayEntrySlip

        <Description("B carriageway exit slip")>
        BCarriagewayExitSlip

        <Description("Other")>
        Other

    End Enum
End Namespace
