Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.AdvertBreaks
Imports GaldeLio.MyriadPlayoutCore6.Connections.MyriadNetwork
Imports GaldeLio.MyriadPlayoutCore6.Splits
Imports Xunit

''' <summary>
''' Which advert break a split player follows as its breaks open, play and end. (Cueing a split
''' group or break makes a MediaItem, whose WPF colour field Mono cannot load, and the split manager
''' holds a metrics watcher with a WPF-typed field: those paths are followed through the code.)
''' </summary>
Public Class SplitPlayerTests

    ''' <summary>
    ''' A local split player holding the breaks the test gives it, as the storage would load them.
    ''' </summary>
    Private Class BreaksLocalSplitPlayer
        Inherits LocalSplitPlayer

        Public Sub New(breakDates As IEnumerable(Of Date))
            MyBase.New(Nothing, 5, 5, New StationSettings.SplitSettingsClass)
            SetSplitBreaks(breakDates.Select(Function(d) New AdvertBreak(d, TimeSpan.FromMinutes(2))).ToList)
        End Sub

        Public Sub Notify(notificationType As ISplitManager.NotificationTypeEnum, breakDateUtc As Date)
            TriggerSplitBreakNotification(Me, New SplitBreakNotificationEventArgs(notificationType, breakDateUtc))
        End Sub

        Public Sub SetRunning(breakDateUtc As Date)
            SyncLock SplitAdvertBreakPlayersLock
                SplitAdvertBreakPlayers.Add(New SplitPlayerState With {.BreakDateUtc = breakDateUtc, .Status = SplitPlayerState.StatusEnum.Playing})
            End SyncLock
        End Sub

    End Class

    <Fact>
    Public Sub CurrentBreak_FollowsOpenedPlayingAndEndedBreaks()
        Dim tenUtc As New Date(2026, 12, 15, 10, 0, 0, DateTimeKind.Utc)
        Dim player As New BreaksLocalSplitPlayer({tenUtc, tenUtc.AddMinutes(30), tenUtc.AddHours(1)})
        Dim relayed As New List(Of SplitBreakNotificationEventArgs)
        AddHandler player.SplitAdvertBreakNotification, Sub(sender, e) relayed.Add(e)

        player.Notify(ISplitManager.NotificationTypeEnum.Opened, tenUtc.AddMinutes(30))
        Assert.Equal(tenUtc.AddMinutes(30), player.CurrentAdvertBreakDateTimeUtc)

        ' An ended break moves the current break on to the next later one, and the last stays.
        player.Notify(ISplitManager.NotificationTypeEnum.Completed, tenUtc.AddMinutes(30))
        Assert.Equal(tenUtc.AddHours(1), player.CurrentAdvertBreakDateTimeUtc)
        player.Notify(ISplitManager.NotificationTypeEnum.Dumped, tenUtc.AddHours(1))
        Assert.Equal(tenUtc.AddHours(1), player.CurrentAdvertBreakDateTimeUtc)

        player.Notify(ISplitManager.NotificationTypeEnum.Playing, tenUtc)
        Assert.Equal(tenUtc, player.CurrentAdvertBreakDateTimeUtc)

        ' While a break is on air, opening or ending another leaves the current break alone.
        player.SetRunning(tenUtc)
        player.Notify(ISplitManager.NotificationTypeEnum.Opened, tenUtc.AddMinutes(30))
        player.Notify(ISplitManager.NotificationTypeEnum.Failed, tenUtc.AddMinutes(30))
        Assert.Equal(tenUtc, player.CurrentAdvertBreakDateTimeUtc)
        Assert.True(player.IsAdvertBreakPreExtro(tenUtc))

        Assert.Equal(6, relayed.Count)
    End Sub

End Class
