' Lists the actions a media replication step can choose for an item, each with a Description
' label, including skips when already up to date or when the local copy is newer.
Option Strict On

Imports System.ComponentModel

Namespace Replication


    Public Enum ReplicateMediaActionEnum
        <Description("Add as new item")>
        AddNew

        <Description("Replace existing item")>
        ReplaceExisting

        <Description("Update existing item")>
        UpdateExisting

        <Description("Skip (up to date)")>
        AlreadyUpToDate

        <Description("Skip (local is newer)")>
        LocalIsNewer

        <Description("Do nothing")>
        DoNothing

        <Description("Delete")>
        Delete

        <Description("Add as new link")>
        AddAsNewLink

    End Enum

End Namespace
