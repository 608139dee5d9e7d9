Imports GaldeLio.Common6

Namespace Connections

    ''' <summary>
    ''' Direction of data replication
    ''' </summary>
    Public Enum ReplicationDirectionEnum
        ''' <summary>
        ''' The sign gives the direction: negative downloads, positive uploads, zero goes both ways.
        ''' </summary>
        Download = -1
        Bidirectional = 0
        Upload = 1
    End Enum

End Namespace
