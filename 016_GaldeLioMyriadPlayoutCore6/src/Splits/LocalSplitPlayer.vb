Imports GaldeLio.Common6
Imports GaldeLio.MyriadCore6.Splits
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.AdvertBreaks
Imports GaldeLio.MyriadDatabaseCore6.StationSettings
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadPlayoutCore6.Connections.MyriadNetwork

Namespace Splits

    ''' <summary>
    ''' A split played on this computer's own split device: each cued split group or advert break
    ''' gets a SplitMediaPlayerEmulator, which follows its length in time while the device plays it,
    ''' and reports when it plays, reaches its extro, completes or is dumped.
    ''' </summary>
    Public Class LocalSplitPlayer
        Inherits SplitPlayerBase

        Private ReadOnly _MediaPlayers As New Dictionary(Of SplitPlayerState, SplitMediaPlayerEmulator)

        Public Sub New(database As MyriadDatabase, stationId As Integer, attributesStationId As Integer, settings As SplitSettingsClass)
            MyBase.New(database, stationId, attributesStationId, settings, True, True)
        End Sub

        ''' <summary>
        ''' Loads the station's split group ranges and groups, and its stored advert breaks from now
        ''' for the hours the split settings query.
        ''' </summary>
        Public Async Function LoadSplitInformationAsync(silentMode As Boolean) As Task(Of Boolean)
            If MyriadDatabase Is Nothing Then Return False
            SetSplitGroups(MyriadDatabase.ReadSplitGroupRanges(), MyriadDatabase.ReadSplitGroups(StationId, silentMode))
            Dim firstDateUtc As Date = Date.UtcNow.Date.AddHours(Date.UtcNow.Hour)
            Dim lastDateUtc As Date = firstDateUtc.AddHours(If(Settings Is Nothing, 3, Settings.NumberHoursToQuery))
            Dim result = Await MyriadDatabase.AdvertBreaksStorage.ReadBreaksAsync(StationId, firstDateUtc, lastDateUtc, silentMode)
            If result?.Result Is Nothing Then Return False
            SetSplitBreaks(result.Result)
            LoadedAdvertBreaksStartDateUtc = firstDateUtc
            LoadedAdvertBreaksEndDateUtc = lastDateUtc
            TriggerSplitBreakInformationUpdated(result.Result)
            Return True
        End Function

#Region "Split groups"

        Public Overrides Async Function CueSplitGroupAsync(params As SplitGroupActionEventArgs) As Task(Of Boolean)
            If params Is Nothing OrElse Not IsSplitGroupsEnabled Then Return False
            Dim group As SplitGroup = Nothing
            SyncLock SplitGroupsLockObject
                If Not SplitGroups.TryGetValue(params.GroupId, group) Then Return False
            End SyncLock
            Dim state As SplitPlayerState
            SyncLock SplitGroupPlayersLock
                state = GetExistingPlayerByGroupIdAndReference(params.GroupId, params.Reference)
                If state Is Nothing Then
                    state = New SplitPlayerState With {.SplitGroupId = params.GroupId, .Reference = params.Reference}
                    SplitGroupPlayers.Add(state)
                End If
            End SyncLock
            Dim mediaId As Integer = If(params.ForceMediaId, group.MediaId)
            If Not Await CueStateAsync(state, New MyriadMediaEngineCore6.MediaItem(mediaId, group.GroupTitle, group.EffectiveLength)) Then Return False
            TriggerSplitGroupNotification(Me, New SplitGroupNotificationEventArgs(ISplitManager.NotificationTypeEnum.Opened, params.GroupId, params.Reference))
            Return True
        End Function

        Public Overrides Async Function PlaySplitGroupAsync(params As SplitGroupActionEventArgs) As Task(Of Boolean)
            If params Is Nothing Then Return False
            If GetExistingCuedPlayerByGroupIdAndReference(params.GroupId, params.Reference) Is Nothing Then
                If Not Await CueSplitGroupAsync(params) Then Return False
            End If
            Dim state = GetExistingCuedPlayerByGroupIdAndReference(params.GroupId, params.Reference)
            If state Is Nothing OrElse Not Await PlayStateAsync(state) Then Return False
            TriggerSplitGroupNotification(Me, New SplitGroupNotificationEventArgs(ISplitManager.NotificationTypeEnum.Playing, params.GroupId, params.Reference))
            Return True
        End Function

        Public Overrides Async Function DumpSplitGroupAsync(params As SplitGroupActionEventArgs) As Task(Of Boolean)
            If params Is Nothing Then Return False
            Dim state = GetExistingPlayerByGroupIdAndReference(params.GroupId, params.Reference)
            If state Is Nothing Then Return False
            Await CloseStateAsync(state)
            TriggerSplitGroupNotification(Me, New SplitGroupNotificationEventArgs(ISplitManager.NotificationTypeEnum.Dumped, params.GroupId, params.Reference))
            Return True
        End Function

        Public Overrides Async Function DumpAllSplitGroupsAsync() As Task(Of Boolean)
            Dim states As List(Of SplitPlayerState)
            SyncLock SplitGroupPlayersLock
                states = SplitGroupPlayers.ToList
            End SyncLock
            For Each state In states
                Await DumpSplitGroupAsync(New SplitGroupActionEventArgs(StationId, SplitActionEventArgsBase.ActionTypeEnum.Dump, state.SplitGroupId, state.Reference, Date.UtcNow))
            Next
            Return True
        End Function

#End Region

#Region "Split breaks"

        Public Overrides Async Function CueSplitBreakAsync(breakDateUtc As Date, reference As Integer) As Task(Of Boolean)
            If Not IsSplitBreaksEnabled Then Return False
            Dim advertBreak = GetAdvertBreaks().FirstOrDefault(Function(b) b.ReferenceDateTimeUtc = breakDateUtc)
            If advertBreak Is Nothing Then Return False
            Dim state As SplitPlayerState
            SyncLock SplitAdvertBreakPlayersLock
                state = GetExistingPlayerByBreakDate(breakDateUtc)
                If state Is Nothing Then
                    state = New SplitPlayerState With {.BreakDateUtc = breakDateUtc, .Reference = reference}
                    SplitAdvertBreakPlayers.Add(state)
                End If
            End SyncLock
            If Not Await CueStateAsync(state, New MyriadMediaEngineCore6.MediaItem(0, "", advertBreak.GetBreakDuration)) Then Return False
            TriggerSplitBreakNotification(Me, New SplitBreakNotificationEventArgs(ISplitManager.NotificationTypeEnum.Opened, breakDateUtc))
            Return True
        End Function

        Public Overrides Async Function PlaySplitBreakAsync(breakDateUtc As Date, reference As Integer) As Task(Of Boolean)
            Dim state = GetExistingPlayerByBreakDate(breakDateUtc)
            If state Is Nothing OrElse state.Status <> SplitPlayerState.StatusEnum.Cued Then
                If Not Await CueSplitBreakAsync(breakDateUtc, reference) Then Return False
                state = GetExistingPlayerByBreakDate(breakDateUtc)
            End If
            If state Is Nothing OrElse Not Await PlayStateAsync(state) Then Return False
            TriggerSplitBreakNotification(Me, New SplitBreakNotificationEventArgs(ISplitManager.NotificationTypeEnum.Playing, breakDateUtc))
            Return True
        End Function

        Public Overrides Async Function DumpSplitBreakAsync(breakDateUtc As Date, reference As Integer) As Task(Of Boolean)
            Dim state = GetExistingPlayerByBreakDate(breakDateUtc)
            If state Is Nothing Then Return False
            Await CloseStateAsync(state)
            TriggerSplitBreakNotification(Me, New SplitBreakNotificationEventArgs(ISplitManager.NotificationTypeEnum.Dumped, breakDateUtc))
            Return True
        End Function

        Public Overrides Async Function DumpAllSplitBreaksAsync() As Task(Of Boolean)
            Dim states As List(Of SplitPlayerState)
            SyncLock SplitAdvertBreakPlayersLock
                states = SplitAdvertBreakPlayers.ToList
            End SyncLock
            For Each state In states
                Await DumpSplitBreakAsync(state.BreakDateUtc, state.Reference)
            Next
            Return True
        End Function

#End Region

#Region "Players"

        ''' <summary>
        ''' The media player of a split group or break, made the first time it is cued.
        ''' </summary>
        Private Function GetMediaPlayer(state As SplitPlayerState) As SplitMediaPlayerEmulator
            SyncLock _MediaPlayers
                Dim player As SplitMediaPlayerEmulator = Nothing
                If Not _MediaPlayers.TryGetValue(state, player) Then
                    player = New SplitMediaPlayerEmulator
                    _MediaPlayers.Add(state, player)
                    Dim playerState = player.State
                    AddHandler playerState.PositionChangedEvent, Sub(s) MediaPlayer_PositionChanged(state, s)
                End If
                Return player
            End SyncLock
        End Function

        Private Async Function CueStateAsync(state As SplitPlayerState, item As MyriadMediaEngineCore6.MediaItem) As Task(Of Boolean)
            If Not Await GetMediaPlayer(state).CueItemAsync(item, New MediaPlayerBase.ItemParams With {.LogReference = state.Reference}) Then Return False
            state.Status = SplitPlayerState.StatusEnum.Cued
            state.HasReachedExtro = False
            Return True
        End Function

        Private Async Function PlayStateAsync(state As SplitPlayerState) As Task(Of Boolean)
            If Not Await GetMediaPlayer(state).PlayAsync() Then Return False
            state.Status = SplitPlayerState.StatusEnum.Playing
            Return True
        End Function

        ''' <summary>
        ''' Closes the player of a split group or break and forgets both.
        ''' </summary>
        Private Async Function CloseStateAsync(state As SplitPlayerState) As Task
            Dim player As SplitMediaPlayerEmulator = Nothing
            SyncLock _MediaPlayers
                If _MediaPlayers.TryGetValue(state, player) Then _MediaPlayers.Remove(state)
            End SyncLock
            state.Status = SplitPlayerState.StatusEnum.Closed
            SyncLock SplitGroupPlayersLock
                SplitGroupPlayers.Remove(state)
            End SyncLock
            SyncLock SplitAdvertBreakPlayersLock
                SplitAdvertBreakPlayers.Remove(state)
            End SyncLock
            If player IsNot Nothing Then Await player.CloseAsync()
        End Function

        ''' <summary>
        ''' A playing item reports PlayEnding once in its last ten seconds, and Completed when its
        ''' length has played.
        ''' </summary>
        Private Async Sub MediaPlayer_PositionChanged(state As SplitPlayerState, playerState As MediaPlayerState)
            If state.Status <> SplitPlayerState.StatusEnum.Playing Then Exit Sub
            Dim remaining As TimeSpan = playerState.RemainingTimeActual
            If remaining <= TimeSpan.Zero Then
                Await CloseStateAsync(state)
                NotifyState(state, ISplitManager.NotificationTypeEnum.Completed)
            ElseIf Not state.HasReachedExtro AndAlso remaining <= TimeSpan.FromSeconds(10) Then
                state.HasReachedExtro = True
                NotifyState(state, ISplitManager.NotificationTypeEnum.PlayEnding)
            End If
        End Sub

        Private Sub NotifyState(state As SplitPlayerState, notificationType As ISplitManager.NotificationTypeEnum)
            If state.SplitGroupId <> 0 Then
                TriggerSplitGroupNotification(Me, New SplitGroupNotificationEventArgs(notificationType, state.SplitGroupId, state.Reference))
            Else
                TriggerSplitBreakNotification(Me, New SplitBreakNotificationEventArgs(notificationType, state.BreakDateUtc))
            End If
        End Sub

#End Region

        Public Overrides ReadOnly Property Summary As String
            Get
                Return $"{My.Resources.PlayoutStringResources.SplitStationText} {StationId}"
            End Get
        End Property

        Public Overrides Async Function SendCurrentAndNextLogItemsAsync() As Task
            For Each connection In ExternalConnections.ToList
                Await connection.SendCurrentAndNextLogItemsAsync()
            Next
        End Function

        Public Overrides Async Function SendCurrentShowInfoAsync() As Task
            For Each connection In ExternalConnections.ToList
                Await connection.SendCurrentShowInfoAsync()
            Next
        End Function

    End Class

End Namespace
