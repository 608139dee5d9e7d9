Imports System.Windows
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadPlayoutCore6.UI

''' <summary>
''' The handlers SetupViewTile joins to the tiles and CreateSharedMediaEngineAsync to the engine:
''' smart information, the segue editor, notifications between tiles, and the engine's play logs
''' and recordings.
''' </summary>
Partial Public Class Application

    Private Sub DisplaySmartInfoEventHandler(sender As IViewTileSmartInfoSource, e As IViewTileSmartInfoSource.DisplaySmartInfoItemEventArgs)
        DesktopAppShared.DisplaySmartInfoWindow(Window.GetWindow(TryCast(sender, DependencyObject)), e)
    End Sub

    ''' <summary>
    ''' Opens the segue editor on the item (and the items around it), reusing an open editor.
    ''' </summary>
    Private Sub SegEditItemEventHandler(sender As IViewTileScheduledLog, e As IViewTileScheduledLog.SegEditLogItemEventArgs)
        If e?.Item Is Nothing Then Return
        Dim w = Windows.OfType(Of SegueEditorWindow).FirstOrDefault
        If w Is Nothing Then
            w = New SegueEditorWindow With {.Owner = MainWindow}
            SetupViewTile(w.SegEditView, e.Database, e.StationId)
            AddHandler w.Closed, Sub() TeardownViewTile(w.SegEditView)
            HelperWpf.CenterOverElement(w, If(TryCast(sender, FrameworkElement), MainWindow))
            w.Show()
        ElseIf w.WindowState = WindowState.Minimized Then
            w.WindowState = WindowState.Normal
        End If
        w.Activate()
        w.DisplaySegue(e.Item, e.RelatedItems)
    End Sub

    ''' <summary>
    ''' A tile's notification goes to every tile subscribed to the program's notifier.
    ''' </summary>
    Private Sub SendEventNotificationHandler(sender As IViewTileNotification, notification As EventNotificationStructure)
        EventNotifier.SendNotification(notification)
    End Sub

    ''' <summary>
    ''' The engine's new play logs are written to the database's play history.
    ''' </summary>
    Private Async Sub NewPlayLogsAvailableEvent(sender As MediaEngine, e As MediaEngine.NewPlayLogsAvailableEventArgs)
        If MyriadDatabase?.PlayLog Is Nothing Then Return
        For Each item In sender.GetPlayLogs(True)
            Await MyriadDatabase.PlayLog.AddPlayLogAsync(item, True)
        Next
    End Sub

    ''' <summary>
    ''' A recording was saved: the tiles are told, so those showing the item read it again.
    ''' </summary>
    Private Sub MediaItemRecorded(item As MediaItem)
        If item Is Nothing Then Return
        EventNotifier.SendNotification(New EventNotificationStructure(EventNotificationStructure.SourceEnum.Media, New RecordingSavedNotificationMessage(item.MediaId)))
    End Sub

End Class
