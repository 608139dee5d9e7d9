' Running status codes, where zero is Stopped and Started is 1.
Namespace OCP
    Public Enum OcpStationRunningStatusEnum
        Stopped = 0
        Started = 1
        SourceIsInvalid = 2
        SourceIsUnavailable = 3
    End Enum
End Namespace
