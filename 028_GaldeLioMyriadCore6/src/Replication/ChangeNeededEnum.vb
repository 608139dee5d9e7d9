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
        NoChange = 7
        UploadRequired = 10
        ' The same three outcomes under the names the artist group pass uses.
        LocalNewerChange = UploadRequired
        NoChangeNeeded = NoChange
        RemoteNewerChange = DownloadRequired

    End Enum

End Namespace
