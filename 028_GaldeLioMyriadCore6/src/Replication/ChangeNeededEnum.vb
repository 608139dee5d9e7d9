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
    End Enum

End Namespace
