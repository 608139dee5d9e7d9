' Extra carriageway kinds, numbered implicitly from zero, each with a display Description; the
' attribute name is fully qualified because this file imports nothing.
Namespace SmartInfo.Traffic.NationalHighways
    Public Enum NHCarriagewayExtendedValueEnum
        <ComponentModel.Description("Dual carriageway")> DualCarriageway
        <ComponentModel.Description("Single carriageway")> SingleCarriageway
        <ComponentModel.Description("Lay-by")> LayBy
        <ComponentModel.Description("Emergency area")> EmergencyArea
        <ComponentModel.Description("Distributor lane")> DistributorLane
    End Enum
End Namespace
