' Relays one media player's events to SignalR clients of hub T, sending each to the group that
' SharedFn.GetMediaEngineGroupName builds from the station ID and a Boolean flag. Assigning
' MediaPlayer moves the event subscriptions from the old player to the new one, and each handler
' reads the sender's Reference and calls the matching client callback on that group. Volume and
' position updates are throttled: a one-shot 250 ms timer repeats the volume after a burst of
' changes, and position updates pick the flag from a five-second played-time schedule. Item
' changes, opens, closes, seeks and other actions reset that throttling state so the next update
' goes out fresh. Every send sits in a Try that swallows exceptions, so a failed send does not
' throw back into the player.
Imports System.Threading
Imports System.Timers
Imports GaldeLio.Multimedia6
Imports GaldeLio.MyriadCore6.Connections
Imports GaldeLio.MyriadMediaEngineCore6.Connections.SignalR.DataContract
Imports GaldeLio.SmoothStream6
Imports Microsoft.AspNet.SignalR
Imports Microsoft.AspNet.SignalR.Hubs

Namespace Connections.SignalR

    ''' <summary>
    ''' T only selects which hub's context the sends use; one instance serves one station and at
    ''' most one player at a time.
    ''' </summary>
    Public Class MediaPlayerHost(Of T As IHub)

        ''' <summary>
        ''' Set once by the public constructor and used in every group name this class builds.
        ''' </summary>
        Public ReadOnly StationID As Integer

        Private _MediaPlayer As MediaPlayerBase
        Public Property MediaPlayer As MediaPlayerBase
            Get
                Return _MediaPlayer
            End Get
            Set
                ' Comparing with Equals first means assigning the same player again does nothing,
                ' so its handlers are never attached twice and no duplicate messages are sent.
                If _MediaPlayer Is Nothing OrElse Not _MediaPlayer.Equals(Value) Then
                    ' Detaching from the old player first stops its events from reaching clients
                    ' once it has been replaced.
                    If _MediaPlayer IsNot Nothing Then
                        RemoveHandler _MediaPlayer.ItemCuedEvent, AddressOf _MediaPlayer_ItemCuedEvent
                        RemoveHandler _MediaPlayer.MediaItemChangedEvent, AddressOf _MediaPlayer_MediaItemChangedEvent
                        RemoveHandler _MediaPlayer.ExtroOffsetChanged, AddressOf _MediaPlayer_ExtroOffsetChanged
                        RemoveHandler _MediaPlayer.PreviewActionEvent, AddressOf _MediaPlayer_PreviewActionEvent
                        RemoveHandler _MediaPlayer.ActionEvent, AddressOf _MediaPlayer_ActionEvent
                        RemoveHandler _MediaPlayer.CurrentVolumeChangedEvent, AddressOf _MediaPlayer_CurrentVolumeChangedEvent
                        RemoveHandler _MediaPlayer.DefaultVolumeChangedEvent, AddressOf _MediaPlayer_DefaultVolumeChangedEvent
                        RemoveHandler _MediaPlayer.PositionChangedEvent, AddressOf _MediaPlayer_PositionChangedEvent
                        RemoveHandler _MediaPlayer.PositionNotificationEvent, AddressOf _MediaPlayer_PositionNotificationEvent
                    End If
                    _MediaPlayer = Value
                    ' Assigning Nothing leaves the host with no subscriptions, so nothing is
                    ' relayed until a player is set again.
                    If _MediaPlayer IsNot Nothing Then
                        AddHandler _MediaPlayer.ItemCuedEvent, AddressOf _MediaPlayer_ItemCuedEvent
                        AddHandler _MediaPlayer.MediaItemChangedEvent, AddressOf _MediaPlayer_MediaItemChangedEvent
                        AddHandler _MediaPlayer.ExtroOffsetChanged, AddressOf _MediaPlayer_ExtroOffsetChanged
                        AddHandler _MediaPlayer.PreviewActionEvent, AddressOf _MediaPlayer_PreviewActionEvent
                        AddHandler _MediaPlayer.ActionEvent, AddressOf _MediaPlayer_ActionEvent
                        AddHandler _MediaPlayer.CurrentVolumeChangedEvent, AddressOf _MediaPlayer_CurrentVolumeChangedEvent
                        AddHandler _MediaPlayer.DefaultVolumeChangedEvent, AddressOf _MediaPlayer_DefaultVolumeChangedEvent
                        AddHandler _MediaPlayer.PositionChangedEvent, AddressOf _MediaPlayer_PositionChangedEvent
                        AddHandler _MediaPlayer.PositionNotificationEvent, AddressOf _MediaPlayer_PositionNotificationEvent
                    End If
                End If
            End Set
        End Property

        Private Sub _MediaPlayer_VolumeScaleFactorChangedEvent(sender As MediaPlayerBase, newScaleFactor As Double)
            Try
                Dim reference As Integer = sender.Reference
                ' The typed context checks MediaPlayerVolumeScaleFactorChanged against
                ' IRemoteMediaPlayerCallback at compile time; if no context is returned, the send
                ' is skipped.
                Dim smxHubContext As IHubContext(Of IRemoteMediaPlayerCallback) = GlobalHost.ConnectionManager.GetHubContext(Of T, IRemoteMediaPlayerCallback)()
                If smxHubContext IsNot Nothing Then
                    smxHubContext.Clients.Group(MyriadCore6.Connections.SharedFn.GetMediaEngineGroupName(Me.StationID, False)).MediaPlayerVolumeScaleFactorChanged(reference, newScaleFactor)
                End If
            Catch ex As Exception
            End Try
        End Sub

        Private Sub _MediaPlayer_ItemCuedEvent(sender As MediaPlayerBase, item As ItemCuedEventArgs)

            Dim refNumber As Integer = sender.Reference

            Try
                Dim smxHubContext As IHubContext(Of IRemoteMediaPlayerCallback) = GlobalHost.ConnectionManager.GetHubContext(Of T, IRemoteMediaPlayerCallback)()
                If smxHubContext IsNot Nothing Then
                    smxHubContext.Clients.Group(MyriadCore6.Connections.SharedFn.GetMediaEngineGroupName(Me.StationID, False)).MediaPlayerItemCued(refNumber, item)
                End If
            Catch ex As Exception
            End Try
        End Sub

        Private Sub _MediaPlayer_MediaItemChangedEvent(sender As MediaPlayerBase, newMediaItem As MediaItem)

            ' Clearing both throttles makes the first position and volume updates for the new item
            ' go out as fresh sends rather than being held back.
            ClearLastPositionSent()
            ClearLastCurrentVolumeSent()

            Dim refNumber As Integer = sender.Reference

            Try
                Dim smxHubContext As IHubContext(Of IRemoteMediaPlayerCallback) = GlobalHost.ConnectionManager.GetHubContext(Of T, IRemoteMediaPlayerCallback)()
                If smxHubContext IsNot Nothing Then
                    smxHubContext.Clients.Group(MyriadCore6.Connections.SharedFn.GetMediaEngineGroupName(Me.StationID, False)).MediaPlayerMediaItemChanged(refNumber, newMediaItem)
                End If
            Catch ex As Exception
            End Try
        End Sub

        Private Sub _MediaPlayer_ExtroOffsetChanged(sender As MediaPlayerBase, newExtroOffset As TimeSpan)
            ' An extro offset change is relayed by re-sending the whole current item, which also
            ' resets throttling; if State is Nothing, Nothing is sent as the item.
            _MediaPlayer_MediaItemChangedEvent(sender, sender.State?.MediaItem)
        End Sub

        Private Sub _MediaPlayer_PreviewActionEvent(sender As MediaPlayerBase, e As MediaPlayerState.PlayerEventArgs)

            ' After a seek the played time jumps, so the next position update is forced to be
            ' fresh.
            If e.Action = MediaPlayerState.PlayerEventArgs.ActionEnum.Seeking Then
                ClearLastPositionSent()
            End If

            Dim refNumber As Integer = sender.Reference

            Try
                ' The untyped context returns a late-bound client proxy, so
                ' MediaPlayerPreviewAction is resolved by name at run time.
                Dim smxHubContext As IHubContext = GlobalHost.ConnectionManager.GetHubContext(Of T)()
                If smxHubContext IsNot Nothing Then
                    smxHubContext.Clients.Group(MyriadCore6.Connections.SharedFn.GetMediaEngineGroupName(Me.StationID, False)).MediaPlayerPreviewAction(refNumber, e)
                End If
            Catch ex As Exception
            End Try
        End Sub

        Private Sub _MediaPlayer_ActionEvent(sender As MediaPlayerBase, e As MediaPlayerState.PlayerEventArgs)

            ' Every action resets the position schedule, including PositionNotification actions
            ' that are not forwarded below.
            ClearLastPositionSent()

            Select Case e.Action
                ' Opening or closing a file also drops any pending volume repeat, so the next
                ' volume change is sent immediately.
                Case MediaPlayerState.PlayerEventArgs.ActionEnum.Closed, MediaPlayerState.PlayerEventArgs.ActionEnum.Open
                    ClearLastCurrentVolumeSent()
                Case MediaPlayerState.PlayerEventArgs.ActionEnum.PositionNotification
                    ' PositionNotification actions are forwarded only in list mode; otherwise the
                    ' handler returns without sending anything.
                    If sender.ListMode Then Exit Select
                    Exit Sub
            End Select

            Dim refNumber As Integer = sender.Reference

            Try
                Dim smxHubContext As IHubContext(Of IRemoteMediaPlayerCallback) = GlobalHost.ConnectionManager.GetHubContext(Of T, IRemoteMediaPlayerCallback)()
                If smxHubContext IsNot Nothing Then
                    smxHubContext.Clients.Group(MyriadCore6.Connections.SharedFn.GetMediaEngineGroupName(Me.StationID, False)).MediaPlayerAction(refNumber, e)
                End If
            Catch ex As Exception
            End Try
        End Sub

        Private Const CURRENTVOLUME_SEND_INTERVAL_MS As Integer = 250
        ''' <summary>
        ''' UTC time of the last volume send; Nothing means none has been sent since the last reset,
        ''' so the next change counts as fresh.
        ''' </summary>
        Private _LastSentCurrentVolume As DateTime? = Nothing
        ' Guards _LastSentCurrentVolume and the volume timer, which are used from the player's thread and the timer's thread.
        Private ReadOnly _CurrentVolumeLock As New Object

        ''' <summary>
        ''' Stopping the timer cancels a repeat that would otherwise send a stale volume after a
        ''' reset.
        ''' </summary>
        Private Sub ClearLastCurrentVolumeSent()
            SyncLock _CurrentVolumeLock
                _LastSentCurrentVolume = Nothing
                _SendCurrentVolumeTimer.Stop()
            End SyncLock
        End Sub

        Private Sub _MediaPlayer_CurrentVolumeChangedEvent(sender As MediaPlayerBase, newVolume As Single)

            Dim keepFresh As Boolean = True

            Try

                ' Example: a change at 0 ms with nothing sent yet goes out with flag False; one at
                ' 100 ms is inside the 250 ms window, so it starts the timer and goes out with
                ' True; one at 200 ms sees the timer running and also uses True; at 350 ms the
                ' timer sends the latest volume with False.
                SyncLock _CurrentVolumeLock
                    If _SendCurrentVolumeTimer.Enabled Then
                        keepFresh = True
                    ElseIf Not _LastSentCurrentVolume.HasValue Then
                        keepFresh = False
                    ElseIf DateTime.UtcNow > _LastSentCurrentVolume.Value.AddMilliseconds(CURRENTVOLUME_SEND_INTERVAL_MS) Then
                        keepFresh = False
                    Else
                        _SendCurrentVolumeTimer.Start()
                    End If
                End SyncLock

                Dim refNumber As Integer = sender.Reference
                Dim smxHubContext As IHubContext(Of IRemoteMediaPlayerCallback) = GlobalHost.ConnectionManager.GetHubContext(Of T, IRemoteMediaPlayerCallback)()
                If smxHubContext IsNot Nothing Then
                    ' Each change is sent at once; the flag only selects the group, so rapid
                    ' changes go to the True group while the timer later sends one catch-up value
                    ' to the False group.
                    smxHubContext.Clients.Group(MyriadCore6.Connections.SharedFn.GetMediaEngineGroupName(Me.StationID, keepFresh)).MediaPlayerCurrentVolumeChanged(refNumber, newVolume)
                End If

                SyncLock _CurrentVolumeLock
                    ' Stamped after the send, so the 250 ms window is measured from when the
                    ' message actually went out.
                    _LastSentCurrentVolume = DateTime.UtcNow
                End SyncLock
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Called from the timer thread after a burst of volume changes.
        ''' </summary>
        Private Sub SendCurrentPlayerVolume()

            If _MediaPlayer IsNot Nothing Then
                Try
                    With _MediaPlayer
                        Dim mpRef As Integer = .Reference
                        Dim smxHubContext As IHubContext = GlobalHost.ConnectionManager.GetHubContext(Of T)()
                        If smxHubContext IsNot Nothing Then
                            ' Reads CurrentVolume at send time rather than a value captured
                            ' earlier, so the repeat carries the latest volume reached during the
                            ' burst.
                            smxHubContext.Clients.Group(MyriadCore6.Connections.SharedFn.GetMediaEngineGroupName(Me.StationID, False)).MediaPlayerCurrentVolumeChanged(mpRef, .CurrentVolume)
                        End If
                    End With

                Catch ex As Exception
                Finally
                    ' The time is stamped even when the send fails, so a failing send still opens
                    ' a new 250 ms window instead of letting the next change bypass it.
                    SyncLock _CurrentVolumeLock
                        _LastSentCurrentVolume = DateTime.UtcNow
                    End SyncLock
                End Try
            End If
        End Sub

        ''' <summary>
        ''' AutoReset False makes this a one-shot delay, restarted by the volume handler each time a
        ''' change arrives inside the window.
        ''' </summary>
        Private WithEvents _SendCurrentVolumeTimer As New System.Timers.Timer() With {.Interval = CURRENTVOLUME_SEND_INTERVAL_MS, .AutoReset = False}
        Private Sub _SendCurrentVolumeTimer_Elapsed(sender As Object, e As ElapsedEventArgs) Handles _SendCurrentVolumeTimer.Elapsed
            ' Send a repeat of the current volume...
            SendCurrentPlayerVolume()
        End Sub

        Private Sub _MediaPlayer_DefaultVolumeChangedEvent(sender As MediaPlayerBase, newVolume As Single)
            Dim refNumber As Integer = sender.Reference
            Try
                Dim smxHubContext As IHubContext = GlobalHost.ConnectionManager.GetHubContext(Of T)()
                If smxHubContext IsNot Nothing Then
                    smxHubContext.Clients.Group(MyriadCore6.Connections.SharedFn.GetMediaEngineGroupName(Me.StationID, False)).MediaPlayerDefaultVolumeChanged(refNumber, newVolume)
                End If
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Played time at which the next fresh position update becomes due; both values are cleared
        ''' by ClearLastPositionSent to force a fresh update.
        ''' </summary>
        Private _NextPositionUpdateDue As TimeSpan?
        Private _LastSendPlayedTime As TimeSpan?

        Private Sub ClearLastPositionSent()
            _NextPositionUpdateDue = Nothing
            _LastSendPlayedTime = Nothing
        End Sub

        ''' <summary>
        ''' A single-slot semaphore that lets only one position update be built and sent at a time.
        ''' </summary>
        Private ReadOnly _SendingPositionChanged As New SemaphoreSlim(1)
        Private Sub _MediaPlayer_PositionChangedEvent(sender As MediaPlayerBase, senderState As MediaPlayerState)

            ' Wait(0) does not block: if another thread is still sending, this update is dropped
            ' rather than queued behind it.
            If _SendingPositionChanged.Wait(0) Then

                Try
                With senderState
                    Dim played = .PlayedTimeActual
                    Dim remain = .RemainingTimeActual
                    Dim percent = .OverallPercentPlayedActual

                    Dim keepFresh As Boolean = False
                    Try
                        ' Example: the first update at 0 s is fresh and due becomes 5 s; 3 s is
                        ' not fresh; 5 s is fresh and due becomes 10 s; a jump back to 2 s is
                        ' below the last sent 5 s, so it is fresh again.
                        If (Not _LastSendPlayedTime.HasValue) OrElse (played < _LastSendPlayedTime.Value) OrElse (Not _NextPositionUpdateDue.HasValue) OrElse (played >= _NextPositionUpdateDue.Value) Then
                            keepFresh = True
                        End If
                    Catch ex As Exception
                    End Try

                    If keepFresh Then
                        _LastSendPlayedTime = played
                        _NextPositionUpdateDue = played.Add(TimeSpan.FromSeconds(5))
                    End If

                    ' Levels are read from the current MediaPlayer property, not from sender, so
                    ' the two can differ if the player has just been replaced.
                    Dim cls As New PositionLevelChangedEventArgs(played, remain, percent, MediaPlayer.CurrentLevels)
                    Dim reference As Integer = sender.Reference
                    Try
                        Dim smxHubContext As IHubContext(Of IRemoteMediaPlayerCallback) = GlobalHost.ConnectionManager.GetHubContext(Of T, IRemoteMediaPlayerCallback)()
                        If smxHubContext IsNot Nothing Then
                            ' The flag is inverted here: fresh updates, about one per five seconds
                            ' of playback, go to the False group, and all other updates go to the
                            ' True group.
                            smxHubContext.Clients.Group(MyriadCore6.Connections.SharedFn.GetMediaEngineGroupName(Me.StationID, Not keepFresh)).MediaPlayerPositionLevelsChanged(reference, cls)
                        End If
                    Catch ex As Exception
                    End Try

                End With
                Finally
                    ' Released in Finally so a failed send cannot leave the semaphore held, which
                    ' would block every later position update.
                    _SendingPositionChanged.Release()
                End Try

            End If
        End Sub

        Private Sub _MediaPlayer_PositionNotificationEvent(sender As MediaPlayerBase, e As AudioPlayer.PositionNotifyEventArgs)
            Dim reference As Integer
            Dim notifyReference As Integer = e.Notification.Reference
            If notifyReference >= 10001 Then

            End If
            ' The notification is forwarded unchanged, tagged with the sender's Reference.
            reference = sender.Reference
            Try
                Dim smxHubContext As IHubContext(Of IRemoteMediaPlayerCallback) = GlobalHost.ConnectionManager.GetHubContext(Of T, IRemoteMediaPlayerCallback)()
                If smxHubContext IsNot Nothing Then
                    smxHubContext.Clients.Group(MyriadCore6.Connections.SharedFn.GetMediaEngineGroupName(Me.StationID, False)).MediaPlayerPositionNotification(reference, e)
                End If
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Used only through the public constructor, which sets StationID.
        ''' </summary>
        Private Sub New()
        End Sub

        Public Sub New(stationId As Integer, player As MediaPlayerBase)
            Me.New()
            Me.StationID = stationId
            ' A player whose Reference is 0 is not attached, leaving MediaPlayer Nothing until it
            ' is assigned directly.
            If player IsNot Nothing AndAlso player.Reference <> 0 Then
                Me.MediaPlayer = player
            End If
        End Sub

    End Class

End Namespace
