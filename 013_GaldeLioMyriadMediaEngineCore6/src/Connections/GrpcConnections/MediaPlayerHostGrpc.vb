Imports GaldeLio.Common6.DateTimeTools
Imports GaldeLio.MyriadCoreGrpc6
Imports GaldeLio.MyriadMediaEngineCore6.Connections.SignalR
Imports GaldeLio.SmoothStream6
Imports GaldeLio.SmoothStream6.DataModel
Imports Grpc.Core
Imports Newtonsoft.Json

Namespace Connections.GrpcConnections
    ''' <summary>
    ''' This manages the Media Player at the core level and distribution of information about it to all connected clients
    ''' </summary>
    Public Class MediaPlayerHostGrpc
        Implements IDisposable

#Region "Public Properties"

        ''' <summary>
        ''' The ID (Reference) of the station hosting this player
        ''' </summary>
        Public ReadOnly StationID As Integer

        ''' <summary>
        ''' The media player being hosted
        ''' </summary>
        ''' <returns></returns>
        Public Property MediaPlayer As MediaPlayerBase
            Get
                Return _MediaPlayer
            End Get
            Private Set(value As MediaPlayerBase)
                ' Handlers are only rewired when a different player is assigned. The old player is
                ' unhooked before the new one is hooked, so no player ever calls this host twice.
                ' Assigning Nothing just detaches everything.
                If _MediaPlayer Is Nothing OrElse Not _MediaPlayer.Equals(value) Then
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
                    _MediaPlayer = value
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

#End Region

#Region "Private Properties/Variables - Normal"

        ''' <summary>
        ''' Only send position change events if the user is connected or connecting
        ''' </summary>
        Private ReadOnly _RapidPositionUpdates As Boolean

        Private _MediaPlayer As MediaPlayerBase

        ''' <summary>
        ''' Use this function to retrieve the current Client
        ''' The purpose of this is to ensure up to date data can be sent even if an operation is retried
        ''' </summary>
        ''' <returns></returns>
        Public Property GetGrpcCallbackClientHandler As GetGrpcClientDelegate

        ''' <summary>
        ''' When not in rapid mode this allows at most about four volume updates per second.
        ''' </summary>
        Private Const CURRENTVOLUME_SEND_INTERVAL_MS As Integer = 250

        Private Const DEBUGGER_FILE As String = "D:\Developer\Repos\MyriadPlayout6\MyriadMediaEngineCore6\Connections\Grpc\MediaPlayerHostGrpc.vb"

        ''' <summary>
        ''' This holds a UTC time. Nothing means no volume has been sent since the last reset, so
        ''' the next change is sent immediately.
        ''' </summary>
        Private _LastSentCurrentVolume As Date?

        ''' <summary>
        ''' Guards _LastSentCurrentVolume and the volume timer, which are used from the player's thread and the timer's thread.
        ''' </summary>
        Private ReadOnly _CurrentVolumeLock As New Object

        ''' <summary>
        ''' If this has been set then wait for the next SendCurrentPlayerVolume (only if we've already sent something recently)
        ''' </summary>
        ''' <remarks>This limits the number of time we send out a CurrentPlayerVolume update</remarks>
        Private WithEvents _SendCurrentVolumeTimer As New Timers.Timer With {.Interval = CURRENTVOLUME_SEND_INTERVAL_MS, .AutoReset = False}

        ''' <summary>
        ''' The next time we need to send a position update
        ''' </summary>
        Private _NextPositionUpdateDue As TimeSpan?

        ''' <summary>
        ''' This is the played time of the last scheduled position update, used to detect seeks
        ''' backwards.
        ''' </summary>
        Private _LastSendPlayedTime As TimeSpan?

#End Region

#Region "Events"

        ''' <summary>
        ''' Needs to be raised on the multi-media UI thread
        ''' </summary>
        ''' <param name="sender">The sending component</param>
        ''' <param name="item">The item that has been cued</param>
        Private Sub _MediaPlayer_ItemCuedEvent(sender As MediaPlayerBase, item As ItemCuedEventArgs)
            Const DEBUGGER_PATH As String = "_MediaPlayer_ItemCuedEvent"
            ___BRDebug.EnterMethod2(DebugMode.BareEssence, $"{sender.Reference}:{item?.MediaItem?.ToString}", DEBUGGER_PATH, DEBUGGER_FILE, 79)

            Try
                ' The handler is invoked on every send so the current client is always used.
                ' Nothing is sent when there is no handler or it returns Nothing. Errors are
                ' reported and swallowed so the player's event raising is not interrupted.
                GetGrpcCallbackClientHandler?.Invoke?.ItemCued(New ItemCuedRequest With {.PlayerReference = sender.Reference, .InfoJson = JsonConvert.SerializeObject(item)})

            Catch ex As Exception
                ___BRDebug.ReportError("sending the ItemCued notification to the connected client", ex, True)

            Finally
                ___BRDebug.ExitMethod2(DebugMode.BareEssence, "", DEBUGGER_PATH, DEBUGGER_FILE, 95)

            End Try
        End Sub

        ''' <summary>
        ''' Needs to be raised on the multi-media UI thread
        ''' </summary>
        ''' <param name="sender">The sending component</param>
        ''' <param name="newMediaItem">The item that has been cued</param>
        Private Sub _MediaPlayer_MediaItemChangedEvent(sender As MediaPlayerBase, newMediaItem As MediaItem)
            Const DEBUGGER_PATH As String = "_MediaPlayer_MediaItemChangedEvent"
            ___BRDebug.EnterMethod2(DebugMode.BareEssence, $"{sender.Reference}:{newMediaItem?.ToString}", DEBUGGER_PATH, DEBUGGER_FILE, 103)

            ' A new item starts with fresh throttles, so its first position and volume reach the
            ' client without delay.
            ClearLastPositionSent()
            ClearLastCurrentVolumeSent()

            Try
                GetGrpcCallbackClientHandler?.Invoke?.MediaItemChanged(New ItemChangedRequest With {.PlayerReference = sender.Reference, .MediaItemJson = JsonConvert.SerializeObject(newMediaItem)})

            Catch ex As Exception
                ___BRDebug.ReportError("sending the MediaItemChanged notification to the connected client", ex, True)

            Finally
                ___BRDebug.ExitMethod2(DebugMode.BareEssence, "", DEBUGGER_PATH, DEBUGGER_FILE, 124)

            End Try
        End Sub

        Private Sub _MediaPlayer_ExtroOffsetChanged(sender As MediaPlayerBase, newExtroOffset As TimeSpan)
            ' An extro change is sent to the client as a full item change, which also resets both
            ' throttles. If State is Nothing, the item is serialised as JSON null.
            _MediaPlayer_MediaItemChangedEvent(sender, sender.State?.MediaItem)
        End Sub

        Private Sub _MediaPlayer_PreviewActionEvent(sender As MediaPlayerBase, e As MediaPlayerState.PlayerEventArgs)
            Const DEBUGGER_PATH As String = "_MediaPlayer_PreviewActionEvent"
            ___BRDebug.EnterMethod2(DebugMode.BareEssence, $"{sender.Reference}:{e?.ToString}", DEBUGGER_PATH, DEBUGGER_FILE, 138)

            If e.Action = MediaPlayerState.PlayerEventArgs.ActionEnum.Seeking Then ClearLastPositionSent()
            Try
                ' The call is synchronous, so the player waits for the client's answer before
                ' acting. e.Handled is only overwritten when a response comes back. With no
                ' client, or on failure, it keeps the player's own value.
                Dim response = GetGrpcCallbackClientHandler?.Invoke?.PreviewAction(New ActionRequest With {.PlayerReference = sender.Reference, .PlayerEventArgsJson = JsonConvert.SerializeObject(e)})
                If response IsNot Nothing Then e.Handled = response.Handled
                ___BRDebug.Append($"Handled: {e.Handled}", DebugMode.BareEssence, DebugIndent.None)

            Catch ex As Exception
                ___BRDebug.ReportError("sending the PreviewAction notification to the connected client", ex, True)

            Finally
                ___BRDebug.ExitMethod2(DebugMode.BareEssence, "", DEBUGGER_PATH, DEBUGGER_FILE, 163)

            End Try
        End Sub

        Private Sub _MediaPlayer_ActionEvent(sender As MediaPlayerBase, e As MediaPlayerState.PlayerEventArgs)
            Const DEBUGGER_PATH As String = "_MediaPlayer_ActionEvent"
            ___BRDebug.EnterMethod2(DebugMode.BareEssence, $"{sender.Reference}:{e?.ToString}", DEBUGGER_PATH, DEBUGGER_FILE, 170)

            ' Every action resets the position throttle, including position notifications that are
            ' then dropped below.
            ClearLastPositionSent()
            Select Case e.Action
                ' Opening or closing also resets the volume throttle, so the next volume is sent
                ' at once.
                Case MediaPlayerState.PlayerEventArgs.ActionEnum.Closed, MediaPlayerState.PlayerEventArgs.ActionEnum.Open
                    ClearLastCurrentVolumeSent()
                Case MediaPlayerState.PlayerEventArgs.ActionEnum.PositionNotification
                    ' Position notifications are only forwarded for players in list mode.
                    If Not sender.ListMode Then
                        ___BRDebug.ExitMethod2(DebugMode.BareEssence, "Don't send non-list mode position notifications", DEBUGGER_PATH, DEBUGGER_FILE, 186)
                        Return
                    End If
            End Select

            Try
                GetGrpcCallbackClientHandler?.Invoke?.Action(New ActionRequest With {.PlayerReference = sender.Reference, .PlayerEventArgsJson = JsonConvert.SerializeObject(e)})

            Catch ex As Exception
                ___BRDebug.ReportError("sending the Action notification to the connected client", ex, True)

            Finally
                ___BRDebug.ExitMethod2(DebugMode.BareEssence, "", DEBUGGER_PATH, DEBUGGER_FILE, 214)

            End Try
        End Sub

        ''' <summary>
        ''' Cancels any pending deferred send, and makes the next volume change go out immediately.
        ''' </summary>
        Private Sub ClearLastCurrentVolumeSent()
            SyncLock _CurrentVolumeLock
                _LastSentCurrentVolume = Nothing
                _SendCurrentVolumeTimer.Stop()
            End SyncLock
        End Sub

        Private Sub _MediaPlayer_VolumeScaleFactorChangedEvent(sender As MediaPlayerBase, newScaleFactor As Double)
            Try
                Try
                    GetGrpcCallbackClientHandler?.Invoke?.VolumeScaleFactorChanged(New VolumeRequest() With {.PlayerReference = sender.Reference, .NewVolume = newScaleFactor})

                Catch ex As Exception
                    ___BRDebug.ReportError("sending the VolumeScaleFactorChanged (triggered by event) notification to the connected client", ex, True)

                End Try
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Volume updates are throttled to one per CURRENTVOLUME_SEND_INTERVAL_MS. If the last send
        ''' was less than 250 ms ago, the one-shot timer is started, and it later sends the player's
        ''' volume as it is then, not this event's value. For example, a send at t=0 and a change at
        ''' t=100 ms mean the timer sends at about t=350 ms, while a change at t=300 ms is sent at
        ''' once. When _RapidPositionUpdates is set, every change is also sent immediately and the
        ''' timer still runs.
        ''' </summary>
        Private Sub _MediaPlayer_CurrentVolumeChangedEvent(sender As MediaPlayerBase, newVolume As Single)
            Dim DoNotSendImmediate As Boolean = True

            Try
                'Check if we should not send the message immediately
                SyncLock _CurrentVolumeLock
                    '1. If the timer is already set then return (notification will be called by the timer)
                    If _SendCurrentVolumeTimer.Enabled Then
                        DoNotSendImmediate = True

                        '2. If we haven't recently sent anything then send immediately
                    ElseIf Not _LastSentCurrentVolume.HasValue Then
                        DoNotSendImmediate = False

                        '3. If we've not send recently then send immediately
                    ElseIf Date.UtcNow > _LastSentCurrentVolume.Value.AddMilliseconds(CURRENTVOLUME_SEND_INTERVAL_MS) Then
                        DoNotSendImmediate = False

                        '4. We last sent recently - so send it the next time the timer triggers
                    Else
                        _SendCurrentVolumeTimer.Start()

                    End If
                End SyncLock

                'If we are fading - then we will send lots of updates
                If DoNotSendImmediate And Not _RapidPositionUpdates Then Return

                Try
                    GetGrpcCallbackClientHandler?.Invoke?.CurrentVolumeChanged(New VolumeRequest() With {.PlayerReference = sender.Reference, .NewVolume = newVolume})

                Catch ex As Exception
                    ___BRDebug.ReportError("sending the CurrentVolumeChanged (triggered by event) notification to the connected client", ex, True)

                End Try

                ' This is reached even when the inner send failed, because its exception is caught
                ' above.
                SyncLock _CurrentVolumeLock
                    _LastSentCurrentVolume = Date.UtcNow
                End SyncLock

            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' This reads the player's volume at the time of sending, so a deferred send carries the
        ''' latest value.
        ''' </summary>
        Private Sub SendCurrentPlayerVolume()

            'Check the player is set and return silently if not.
            If _MediaPlayer Is Nothing Then Return
            Try
                GetGrpcCallbackClientHandler?.Invoke?.CurrentVolumeChanged(New VolumeRequest() With {.PlayerReference = _MediaPlayer.Reference, .NewVolume = _MediaPlayer.CurrentVolume})

            Catch ex As Exception
                ___BRDebug.ReportError("sending the CurrentVolumeChanged notification to the connected client", ex, True)

            Finally
                ' The time is stamped even when the send failed, so a failing client is still
                ' throttled.
                SyncLock _CurrentVolumeLock
                    _LastSentCurrentVolume = Date.UtcNow
                End SyncLock

            End Try
        End Sub

        ''' <summary>
        ''' A Timers.Timer without a SynchronizingObject raises Elapsed on a thread-pool thread, not
        ''' on the player's event thread.
        ''' </summary>
        Private Sub _SendCurrentVolumeTimer_Elapsed(sender As Object, e As Timers.ElapsedEventArgs) Handles _SendCurrentVolumeTimer.Elapsed
            'Send the current volume
            SendCurrentPlayerVolume()
        End Sub

        Private Sub _MediaPlayer_DefaultVolumeChangedEvent(sender As MediaPlayerBase, newVolume As Single)
            Try
                GetGrpcCallbackClientHandler?.Invoke?.DefaultVolumeChanged(New VolumeRequest() With {.PlayerReference = sender.Reference, .NewVolume = newVolume})

            Catch ex As Exception
                ___BRDebug.ReportError("sending the DefaultVolumeChanged (triggered by event) notification to the connected client", ex, True)

            End Try
        End Sub

        ''' <summary>
        ''' Makes the next position event go out immediately, whatever the played time.
        ''' </summary>
        Private Sub ClearLastPositionSent()
            _NextPositionUpdateDue = Nothing
            _LastSendPlayedTime = Nothing
        End Sub

        Private ReadOnly _SendingPositionChanged As New Threading.SemaphoreSlim(1)

        ''' <summary>
        ''' Position updates are skipped, not queued, while a previous update is still being sent.
        ''' Wait(0) does not block, so the player's event thread is never held up here. Both exit
        ''' paths must release the semaphore, or no further position updates are sent.
        ''' </summary>
        Private Sub _MediaPlayer_PositionChangedEvent(sender As MediaPlayerBase, senderState As MediaPlayerState)
            'Skip an update if we are already sending an update still
            If Not _SendingPositionChanged.Wait(0) Then Return
            Try
            With senderState
                Dim playedTime = .PlayedTimeActual
                Dim remainingTime = .RemainingTimeActual
                Dim overallPercentagePlayed = .OverallPercentPlayedActual

                'Check if we need to send an update
                Dim SendUpdateNow As Boolean = False
                Try
                    ' Send when nothing has been sent since the last reset, when played time went
                    ' backwards, or when the next due time is reached. For example, a send at 12 s
                    ' makes the next one due at 17 s. An event at 14 s is skipped, and an event at
                    ' 10 s is sent because it is before the last sent time.
                    SendUpdateNow = Not _LastSendPlayedTime.HasValue OrElse playedTime < _LastSendPlayedTime.Value OrElse Not _NextPositionUpdateDue.HasValue OrElse playedTime >= _NextPositionUpdateDue.Value
                Catch ex As Exception

                    'SWALLOW THIS ERROR
                End Try

                If SendUpdateNow Then
                    _LastSendPlayedTime = playedTime
                    ' The 5 second schedule only moves when a scheduled update is sent. Extra
                    ' updates sent because of _RapidPositionUpdates do not push it back.
                    _NextPositionUpdateDue = playedTime.Add(TimeSpan.FromSeconds(5))

                End If

                'If we are not sending rapid updates then quit now
                If Not SendUpdateNow And Not _RapidPositionUpdates Then
                    Return
                End If

                'Send the position notification
                Dim notification As New PositionLevelChangedEventArgs(playedTime, remainingTime, overallPercentagePlayed, MediaPlayer.CurrentLevels)
                Try
                    GetGrpcCallbackClientHandler?.Invoke?.PositionLevelsChanged(New PositionLevelsChangedRequest() With {.PlayerReference = sender.Reference, .PositionLevelsJson = JsonConvert.SerializeObject(notification)})

                Catch ex As Exception
                    ___BRDebug.ReportError("sending the PositionLevelsChanged notification to the connected client", ex, True)

                End Try

            End With
            Finally
                _SendingPositionChanged.Release()
            End Try
        End Sub

        Private Sub _MediaPlayer_PositionNotificationEvent(sender As MediaPlayerBase, e As AudioPlayer.PositionNotifyEventArgs)
            With e.Notification
                Select Case .Reference
                    Case AudioPlayer.POSITIONNOTIFICATION_TRANSITION
                    Case AudioPlayer.POSITIONNOTIFICATION_TRANSITIONDONE
                End Select

                Try
                    GetGrpcCallbackClientHandler?.Invoke?.PositionNotification(New PositionNotificationRequest() With {.PlayerReference = sender.Reference, .PositionNotificationJson = JsonConvert.SerializeObject(e)})

                Catch ex As Exception
                    ___BRDebug.ReportError("sending the PositionNotification notification to the connected client", ex, True)

                End Try
            End With
        End Sub

#End Region

#Region "Constructors"

        Private Sub New()
            MyBase.New()
        End Sub

        Public Sub New(stationId As Integer, player As MediaPlayerBase, rapidPositionUpdates As Boolean)
            Me.New
            Me.StationID = stationId
            ' With no player, or a player whose Reference is 0, nothing is subscribed and
            ' _RapidPositionUpdates stays False. The host then forwards nothing.
            If player Is Nothing OrElse player.Reference = 0 Then Exit Sub

            _RapidPositionUpdates = rapidPositionUpdates
            ' This goes through the property setter so that the player's events are hooked.
            MediaPlayer = player
        End Sub

#End Region

#Region "IDisposable Support"
        Private disposedValue As Boolean ' To detect redundant calls

        ' IDisposable
        Protected Overridable Sub Dispose(disposing As Boolean)
            If Not Me.disposedValue Then
                If disposing Then

                    ' Unhooking removes the player's references to this host and stops any further
                    ' notifications from it.
                    MediaPlayer = Nothing
                    ' Any callback already in progress may still complete, but later ones find no
                    ' handler and send nothing.
                    GetGrpcCallbackClientHandler = Nothing

                End If

                Me.disposedValue = True
            End If
        End Sub

#Region " IDisposable Support "
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Public Sub Dispose() Implements IDisposable.Dispose
            ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
#End Region
#End Region

#Region "Delegates, Functions, Methods, etc."

        ''' <summary>
        ''' This this as a function to retrieve the current client
        ''' The purpose of this is to ensure up to date data can be sent even if an operation is retried
        ''' </summary>
        ''' <returns></returns>
        Public Delegate Function GetGrpcClientDelegate() As MediaEngineCallback.MediaEngineCallbackClient

#End Region

    End Class
End Namespace
