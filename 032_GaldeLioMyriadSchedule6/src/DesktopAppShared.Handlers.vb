Imports GaldeLio.MyriadDatabaseCore6

Partial Class DesktopAppShared

    ''' <summary>
    ''' A tile's files dropped or chosen for import: the import wizard when the tile asks for it,
    ''' else straight into the slots from the start id, keeping items already there.
    ''' </summary>
    Friend Shared Async Sub ImportFilesEventHandlerAsync(sender As IViewTileEditable, e As IViewTileEditable.ImportFilesEventArgs)
        If e Is Nothing Then Return
        If e.UseImportWizard Then
            My.Application.MainPlayoutWindow?.OpenImportWizard()
        Else
            Await ImportFilesAsync(e, False)
        End If
    End Sub

    ''' <summary>
    ''' What a replication reports as it goes is written to the debug log.
    ''' </summary>
    Private Shared Sub ReplicationOnReplicationEvent(eventText As String, level As MyriadPlayoutCore6.Replication.ReplicationClient.LogEventLevelEnum)
        ___BRDebug.Append($"Replication ({level}): {eventText}")
    End Sub

End Class
