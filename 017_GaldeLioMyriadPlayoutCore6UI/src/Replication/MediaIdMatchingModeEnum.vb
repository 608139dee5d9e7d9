Namespace Replication
    ''' <summary>
    ''' How a downloaded item finds its local media id: the next free id in range, the same media
    ''' id, the same external reference or the same unique id.
    ''' </summary>
    Public Enum MediaIdMatchingModeEnum
        None = 0
        ByMediaId = 1
        ByExtReference = 2
        ByGuid = 3
    End Enum
End Namespace
