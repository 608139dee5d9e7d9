Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadCore6.Connections
Imports GaldeLio.MyriadMediaEngineCore6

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
    ''' A tile's media item or log hour copied to (Upload, Export) or from (Download, Import) the
    ''' remote database the user picks, behind a docked progress bar.
    ''' </summary>
    Friend Shared Async Sub ReplicateItemEventHandlerAsync(sender As IViewTileReplication, e As IViewTileReplication.ReplicateItemEventArgs)
        If sender?.MyriadDatabase Is Nothing OrElse e?.Item Is Nothing Then Return
        Dim connection = Await DbCoreUIShared.SelectRemoteDatabaseReplicationConnection(TryCast(sender, FrameworkElement), sender.MyriadDatabase, UI.Replication.SelectRemoteDatabaseWindow.SelectRemoteDatabaseParams.RemoteDatabaseDisplayModeEnum.Replication)
        If connection Is Nothing Then Return
        Dim direction = If(e.Direction = ReplicationDirectionEnum.Download OrElse e.Direction = ReplicationDirectionEnum.Import, ReplicationDirectionEnum.ReplicateRemoteToPlayout, ReplicationDirectionEnum.ReplicatePlayoutToRemote)
        Dim mediaItem = TryCast(e.Item, MediaItemViewModel)?.MediaItem
        Dim logItem = TryCast(e.Item, IEnumerable(Of LogItem))?.FirstOrDefault
        Dim logHour = If(logItem Is Nothing, Nothing, sender.MyriadDatabase.GetSharedPlayoutLog(sender.StationId, False)?.ReadHourStartItem(logItem.SequenceBase, False))
        If mediaItem Is Nothing AndAlso logHour Is Nothing Then Return
        Dim summary = If(mediaItem IsNot Nothing, mediaItem.Summary, $"{logHour.HourStartDateTimeUtc.ToLocalTime} '{logHour.ShowName}'")
        Dim progressBar = My.Application.RequestDockedProgressBar(sender, IAppCallback.RequestProgressBarStyleEnum.ShowCancelButton)
        progressBar.MultiLineCaption = EnumDescription(direction) & " " & summary
        My.Application.DisplayDockedProgressBar(sender, progressBar)
        Await ReplicateWithRemoteAsync(connection, sender.MyriadDatabase, sender, sender.StationId, progressBar, mediaItem, direction, summary, logItem, logHour, ProductEnum.MyriadPlayout, EventsEnum.ReplicateItem)
    End Sub

    ''' <summary>
    ''' What a replication reports as it goes is written to the debug log.
    ''' </summary>
    Private Shared Sub ReplicationOnReplicationEvent(eventText As String, level As MyriadPlayoutCore6.Replication.ReplicationClient.LogEventLevelEnum)
        ___BRDebug.Append($"Replication ({level}): {eventText}")
    End Sub

End Class
