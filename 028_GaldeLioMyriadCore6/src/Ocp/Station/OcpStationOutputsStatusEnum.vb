' Summarises a station's outputs status; OK is 0, and the rest carry Description text for display.
Imports System.ComponentModel
Imports GaldeLio.Common6

Namespace Ocp.Station

    Public Enum OcpStationOutputsStatusEnum
        OK
        <Description("Some pending")> SomePending
        <Description("Some failed")> SomeFailed
        <Description("All failed")> AllFailed
        <Description("No Outputs")> NoOutputs
    End Enum

End Namespace
