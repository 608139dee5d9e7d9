Imports GaldeLio.Common6

Namespace Replication
    ''' <summary>
    ''' Indication of replication calculation operation ready to be performed
    ''' </summary>
    Public Enum ChangeNeededEnum
        ''' <summary>
        ''' Values are implicit, in declared order; inserting a member renumbers every later one.
        ''' </summary>
        None
        DeleteLocally
        SendToRemote
        DeleteFromRemote
        ReceiveFromRemote

        ' Members the callers use, numbered on from the ones above.
        DownloadRequired = 5
        LocalNewerChange = 6
        NoChange = 7
        NoChangeNeeded = 8
        RemoteNewerChange = 9
        UploadRequired = 10

    End Enum

End Namespace
