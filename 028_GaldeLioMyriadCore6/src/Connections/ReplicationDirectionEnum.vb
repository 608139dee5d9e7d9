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

        ' Members the callers use, numbered on from the ones above.
        BothDirections = Bidirectional
        DownloadOnly = 3
        Export = 4
        Import = 5
        None = 6
        ReplicatePlayoutToRemote = 7
        ReplicateRemoteToPlayout = 8
        UploadOnly = 9

    End Enum

End Namespace
