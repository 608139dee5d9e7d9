' Ranks what replication will do with an item, from Same (0) through skips to add, update and
' delete, with Description text for display.
Imports System.ComponentModel
Imports GaldeLio.Common6

Namespace Replication
    ''' <summary>
    ''' Indication of replication ready to be performed
    ''' </summary>
    Public Enum ReplicationModeEnum
        Same

        <Description("Skip (local is newer)")>
        SkipLocalIsNewer

        <Description("Skip (remote is newer)")>
        SkipRemoteIsNewer = 5

        <Description("Skip (remote is not compatible)")>
        SkipRemoteNotCompatible = 9

        ''' <summary>
        ''' AddNew takes the implicit value 10, one more than SkipRemoteNotCompatible's 9.
        ''' </summary>
        <Description("Add as a new item")>
        AddNew

        <Description("Update existing item")>
        UpdateExisting = 20

        <Description("Delete existing item")>
        DeleteExisting = 100
    End Enum

End Namespace
