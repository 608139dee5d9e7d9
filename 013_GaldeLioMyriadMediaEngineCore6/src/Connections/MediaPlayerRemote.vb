' Mirrors a media player that runs in a remote media engine, so the local object stays in step
' with the engine's player. Incoming notifications on cueing, item changes, actions, positions and
' volume update the shared State and fields and then raise the base class events. The overridden
' setters for preview mode, default volume, current volume and ducking change the local value
' first and then push it to the engine over either a SignalR hub proxy or a gRPC client, whichever
' constructor was used. The Set... helpers change only the local value and raise notifications, so
' applying incoming changes never echoes them back to the engine. Between position updates, a
' self-restarting 50 ms timer extrapolates played and remaining time from the last update and the
' play rate.
Imports System.Threading
Imports Grpc.Core
Imports GaldeLio.Common6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadCore6.MediaEngineCommands
Imports GaldeLio.MyriadCoreGrpc6
Imports GaldeLio.MyriadCoreGrpc6.MediaEngine
Imports GaldeLio.MyriadMediaEngineCore6.Connections.SignalR
Imports GaldeLio.Multimedia6
Imports GaldeLio.SmoothStream6
Imports Microsoft.AspNet.SignalR.Client

Namespace Connections


Partial Public Class MediaPlayerRemote : Inherits MediaPlayerBase

    ''' <summary>
    ''' Set only by the SignalR constructor; when it is Nothing the setters fall through to the gRPC
    ''' client, and if that is also Nothing only the local value changes.
    ''' </summary>
    Private ReadOnly _HubProxy As IHubProxy
    Private ReadOnly _GrpcClient As MediaEngineClient
    ''' <summary>
    ''' Runs before either public constructor stores its transport, so State is never Nothing on a
    ''' new instance and exactly one of the two transports is set.
    ''' </summary>
    Private Sub New
        State = New MediaPlayerState 
    End Sub
    Public Sub New(HubProxy As IHubProxy)
        MyClass.New
        _HubProxy = HubProxy
    End Sub
    Public Sub New(client As MediaEngineClient)
        MyClass.New
        _GrpcClient = client
    End Sub


#Region "Sevices that keep the player in sync with Smooth player model i.e. the leader"

    Public Sub MediaItemChanged(newMediaItem As MediaItem)
        ___BRDebug.EnterMethod2(DebugMode.DeviceOnly, $"Player Reference {_Reference}")
        ' Clears the position baseline so the interpolation timer stops extrapolating the previous
        ' item's times until the next PositionLevelsChanged supplies a new one.
        _LastPositionUpdateRecievedUtc = Date.MinValue
        _State.MediaItem = newMediaItem
        ___BRDebug.ExitMethod2(DebugMode.DeviceOnly, "")
    End Sub

    Public Sub ItemCued(item As ItemCuedEventArgs)
        ___BRDebug.EnterMethod2(DebugMode.DeviceOnly, $"Player Reference {_Reference}")
        If item Is Nothing Then
            ___BRDebug.ExitMethod2(DebugMode.DeviceOnly, "No item param")
            Exit Sub
        End If
        With item
            If .MediaItem IsNot Nothing Then
                ' The MediaItem object is replaced only when IsSameMediaId returns False for the
                ' cued id and log reference; otherwise the existing object is kept.
                If Not IsSameMediaId(.MediaItem.MediaId, .LogReference) Then _State.MediaItem = .MediaItem
                ' A reported play rate of 0 is stored as 1 (normal speed), so State never holds a
                ' zero rate after a cue.
                _State.PlayRate = If(.PlayRate = 0, 1, .PlayRate)
                _State.PreservePitch = .PreservePitch
                _State.MediaSegmentToPlay = .MediaSegmentToPlay
                _State.PlayMode = .PlayMode
                _State.MediaEndReached = False
            End If
            ' Reset even when no MediaItem came with the cue, so stale positions are never
            ' extrapolated after any cue.
            _LastPositionUpdateRecievedUtc = Date.MinValue
            ' Uses SetCurrentVolume rather than the CurrentVolume property so the engine's own
            ' value is not sent back to it.
            SetCurrentVolume(item.CurrentVolume)
            ListMode = .ListMode
            _ListHookMode = .ListHookMode
            SetReferences(.PlayMediaSource, .LogReference, .ExtSchedulerReference, .PositionIndex)
            MediaSegmentType = .MediaSegmentType

            ' Goes through SetPreviewMode so only the base value changes and no
            ' SetPreviewModeAsync call is made.
            SetPreviewMode(.PreviewMode)
        End With
        ' Raised only after all state above is applied, so handlers read the cued item, volume,
        ' references and modes.
        TriggerItemCuedEvent(New ItemCuedEventArgs(Me))
        ___BRDebug.ExitMethod2(DebugMode.DeviceOnly, "")
    End Sub

    ''' <summary>
    ''' Lets handlers of the preview event veto or take over an action: they may set Handled, which
    ''' is returned to the caller. A Nothing argument returns False without raising the event.
    ''' </summary>
    Public Function PreviewAction(playerEventArgs As MediaPlayerState.PlayerEventArgs) As Boolean
        ___BRDebug.EnterMethod2(DebugMode.DeviceOnly, $"Player Reference {_Reference}")
        If playerEventArgs Is Nothing Then
            ___BRDebug.ExitMethod2(DebugMode.DeviceOnly, "No PlayerEventArgs")
            Return False
        End If
        ___BRDebug.Append("PlayerEventArgs:" & playerEventArgs.ToString, DebugMode.DeviceOnly, DebugIndent.None)
        TriggerPreviewActionEvent(Me, playerEventArgs)
        Dim result As Boolean = playerEventArgs.Handled
        ___BRDebug.ExitMethod2(DebugMode.DeviceOnly, "result:" & result.ToString)
        Return result
    End Function

    ''' <summary>
    ''' Applies the state change for each action kind and then raises the action event, so handlers
    ''' always see the updated State. Only a Nothing argument skips the event.
    ''' </summary>
    Public Sub Action(playerEventArgs As MediaPlayerState.PlayerEventArgs)
        ___BRDebug.EnterMethod2(DebugMode.DeviceOnly, $"Player Reference {_Reference}")
        If playerEventArgs Is Nothing Then
            ___BRDebug.ExitMethod2(DebugMode.DeviceOnly, "No PlayerEventArgs")
            Exit Sub
        End If
        ___BRDebug.Append("PlayerEventArgs:" & playerEventArgs.ToString, DebugMode.DeviceOnly, DebugIndent.None)
        With playerEventArgs
            Select Case .Action
                Case MediaPlayerState.PlayerEventArgs.ActionEnum.Closed
                    ' Closed returns the player to its idle defaults: timer stopped, positions
                    ' cleared, fade, list and segment flags reset and all references zeroed.
                    _InterpolationTimer.Stop()
                    _State.Status = MediaPlayerState.StatusEnum.Closed
                    _State.MediaEndReached = False
                    _LastPositionUpdateRecievedUtc = Date.MinValue
                    FadingOutNotifyLevel = -1
                    IsFadeOutClosing = False
                    IsFadeOutClosingNotified = False
                    MediaSegmentType = MediaPlayerState.SegmentTypeEnum.None
                    ForceOverlayCaption = Nothing
                    ListMode = False
                    ' Assigns the PreviewMode property, not SetPreviewMode, so if closing changes
                    ' the value the engine is also told through the setter below.
                    If RequestPreviewMode Then PreviewMode = True Else PreviewMode = False
                    SetReferences(MediaEngCoreShared.PlayMediaSourceEnum.Unknown, 0, 0, 0)
                    FirstPlayStartDate = Date.MinValue
                    HasEverBeenOnAir = False
                    OnFirstPlay = Nothing
                Case MediaPlayerState.PlayerEventArgs.ActionEnum.Closing
                    _InterpolationTimer.Stop()
                Case MediaPlayerState.PlayerEventArgs.ActionEnum.Cued
                    _InterpolationTimer.Stop()
                    _State.Status = MediaPlayerState.StatusEnum.Cued
                    _State.MediaEndReached = False
                Case MediaPlayerState.PlayerEventArgs.ActionEnum.Open
                    _State.Status = MediaPlayerState.StatusEnum.Open
                    _State.MediaEndReached = False
                    Try
                        ' A NewValue of 0 leaves the current rate and pitch setting untouched;
                        ' otherwise NewValue is the rate and a non-zero NewValue2 means preserve
                        ' pitch.
                        If .NewValue <> 0 Then
                            _State.PlayRate = .NewValue
                            _State.PreservePitch = .NewValue2 <> 0
                        End If
                    Catch ex As Exception
                    End Try
                    ' The position index is reset to 0 on open.
                    SetReferences(playerEventArgs.PlayMediaSource, playerEventArgs.LogReference, playerEventArgs.ExtSchedulerReference, 0)
                Case MediaPlayerState.PlayerEventArgs.ActionEnum.Paused
                    _InterpolationTimer.Stop()
                    _State.Status = MediaPlayerState.StatusEnum.Paused
                Case MediaPlayerState.PlayerEventArgs.ActionEnum.Playing
                    _State.Status = MediaPlayerState.StatusEnum.Playing
                    ' Playing is the only action that starts the interpolation timer; Closed,
                    ' Closing, Cued and Paused stop it.
                    _InterpolationTimer.Start()

                Case MediaPlayerState.PlayerEventArgs.ActionEnum.PlayingListItemChange
                    If .MediaItem IsNot Nothing AndAlso _State.MediaItem IsNot Nothing Then
                        With _State
                            .MediaItem.ItemTitle = If(playerEventArgs?.MediaItem?.ItemTitle, "")
                            ' NewValue is a zero-based item index and NewValue2 the item count, so
                            ' NewValue 2 with NewValue2 5 formats the summary with 3 and 5.
                            .ListPlaySummary = String.Format(My.Resources.MediaResources.ListItem0Of1Text, playerEventArgs.NewValue + 1, playerEventArgs.NewValue2)
                        End With
                    End If

                Case MediaPlayerState.PlayerEventArgs.ActionEnum.PreviewModeChange
                    SetPreviewMode(.NewValue <> 0)
                Case MediaPlayerState.PlayerEventArgs.ActionEnum.DuckingChanged
                    ' Writes the ducked field directly instead of the PlayerIsDucked property, so
                    ' the change reported by the engine is not sent back; the notification is
                    ' raised by hand.
                    DuckedVolumeScaleFactor = .NewValue2
                    _PlayerIsDucked = .NewValue <> 0
                    NotifyPropertyChanged("PlayerIsDucked")
                Case MediaPlayerState.PlayerEventArgs.ActionEnum.MutingChanged
                    SetPlayerIsMuted(.NewValue <> 0)
                Case MediaPlayerState.PlayerEventArgs.ActionEnum.LoopActivated
                    ' NewValue is a one-based loop number: 1 selects Loops(0), and 0 or below
                    ' leaves the active loop as it was. NewValue2 is the loop's done count.
                    If .NewValue > 0 Then
                        _State.ActiveLoop = _State.MediaItem.Loops(.NewValue - 1)
                        _State.ActiveLoopDoneCount = .NewValue2
                    End If
                Case MediaPlayerState.PlayerEventArgs.ActionEnum.LoopRestarted
                    If .NewValue > 0 Then
                        _State.ActiveLoop = _State.MediaItem.Loops(.NewValue - 1)
                        _State.ActiveLoopDoneCount = .NewValue2
                    End If
                Case MediaPlayerState.PlayerEventArgs.ActionEnum.LoopCompleted, MediaPlayerState.PlayerEventArgs.ActionEnum.LoopDiscarded
                    _State.ActiveLoop = Nothing
                    ' A done count of -1 goes with ActiveLoop being Nothing to mean no loop is
                    ' active.
                    _State.ActiveLoopDoneCount = -1
                Case MediaPlayerState.PlayerEventArgs.ActionEnum.MediaEndReached
                    _State.MediaEndReached = True
                ' Locked and PlayingListItemFinished change no state here but still reach
                ' TriggerActionEvent below.
                Case MediaPlayerState.PlayerEventArgs.ActionEnum.Locked

                Case MediaPlayerState.PlayerEventArgs.ActionEnum.PlayingListItemFinished

            End Select
        End With
        TriggerActionEvent(Me, playerEventArgs)
        ___BRDebug.ExitMethod2(DebugMode.DeviceOnly, "")
    End Sub

    Public Sub CurrentVolumeChanged(newVolume As Single)
        SetCurrentVolume(newVolume)
    End Sub

    Public Sub DefaultVolumeChanged(newVolume As Single)
        SetDefaultVolume(newVolume)
    End Sub

#End Region

#Region "Interpolate played and remaining times from PositionEvent updates"
    ''' <summary>
    ''' AutoReset False makes each Start fire once; the handler restarts it only while playing,
    ''' giving a roughly 50 ms loop that ends by itself when playback stops.
    ''' </summary>
    Private WithEvents _InterpolationTimer As New Timers.Timer(50) With {.AutoReset = False}
    ''' <summary>
    ''' Date.MinValue means no baseline yet; interpolation is skipped until PositionLevelsChanged or
    ''' SetFromSummaryState sets a real time.
    ''' </summary>
    Private _LastPositionUpdateRecievedUtc As Date
    Private _LastPositionPlayed As TimeSpan
    Private _LastPositionRemaining As TimeSpan


    Private Sub _InterpolationTimer_Elapsed(sender As Object, e As Timers.ElapsedEventArgs) _
        Handles _InterpolationTimer.Elapsed
        ' Leaving here does not restart the timer, so the loop ends until Action sees Playing or a
        ' summary state shows playing.
        If _State Is Nothing OrElse
           Not _State.IsPlaying OrElse
           _State.MediaItem Is Nothing Then _
            Exit Sub
        If _LastPositionUpdateRecievedUtc > Date.MinValue Then
            Dim delay = Date.UtcNow - _LastPositionUpdateRecievedUtc
            ' Elapsed wall time is scaled to media time: 0.2 s since the last update at rate 1.5
            ' becomes 0.3 s added to played and taken from remaining.
            If _State.HasPlayRate Then delay = TimeSpan.FromSeconds(delay.TotalSeconds * _State.PlayRate)
            With _State
                Dim newPlayedTime As TimeSpan = _LastPositionPlayed.Add(delay)
                Dim newRemainingTime = _LastPositionRemaining.Subtract(delay)
                Dim newpercentage As Double

                ' In segment mode the percentage is relative to the segment length, otherwise to
                ' the whole item; for example 30 s played of a 120 s item gives 25, passed to
                ' ModGeneral.ToRange with bounds 0 and 100.
                If .PlayMode = MediaPlayerState.PlayModeEnum.PlaySegment Then
                    newpercentage = ModGeneral.ToRange(100 * (newPlayedTime.TotalSeconds / .MediaSegmentToPlay.Length.TotalSeconds), 0, 100)
                Else
                    newpercentage = ModGeneral.ToRange(100 * (newPlayedTime.TotalSeconds / .MediaItem.TotalLength.TotalSeconds), 0, 100)
                End If

                _State.SetPlayedPositions(newPlayedTime, newRemainingTime, newpercentage)
            End With
        End If
        ' State is checked again before restarting so the loop stops once the player is no longer
        ' playing.
        If _State IsNot Nothing AndAlso _State.IsPlaying Then Try : _InterpolationTimer.Start() : Catch : End Try
    End Sub
#End Region
#Region "position level updates"
    ''' <summary>
    ''' Sets the baseline the interpolation timer extrapolates from and applies the reported
    ''' positions, percent and levels directly.
    ''' </summary>
    Public Sub PositionLevelsChanged(e As PositionLevelChangedEventArgs)
        If e Is Nothing Then Exit Sub
        With e
            _LastPositionUpdateRecievedUtc = Date.UtcNow
            _LastPositionPlayed = e.PlayedTime
            _LastPositionRemaining = e.RemainingTime
            _State.SetPlayedPositions(e.PlayedTime, e.RemainingTime, e.Percent)
            CurrentLevels = e.Levels
        End With
    End Sub
    ''' <summary>
    ''' Forwarded unchanged to the base class event with this player as sender.
    ''' </summary>
    Public Sub PositionNotification(e As SmoothStream6.AudioPlayer.PositionNotifyEventArgs)
        TriggerPositionNotificationEvent(Me, e)
    End Sub
#End Region

#Region "Player and device properties kept in sync"

    ''' <summary>
    ''' Changes only the base value with no call to the engine; used when the change came from the
    ''' engine itself.
    ''' </summary>
    Private Sub SetPreviewMode(value As Boolean)
        MyBase.PreviewMode = value
    End Sub

    Public Overrides Property PreviewMode As Boolean
        Get
            Return MyBase.PreviewMode
        End Get
        Set(value As Boolean)
            ' An unchanged value returns before any logging or remote call; a new value is applied
            ' locally before the engine is called, so it stays set even if the call fails.
            If value = MyBase.PreviewMode Then Exit Property
            ___BRDebug.EnterMethod2(DebugMode.DeviceOnly, $"Player Reference {_Reference}, value:{value}")
            SetPreviewMode(value)
            Dim msg = String.Format(My.Resources.MediaResources.CallingRemotePlayerEngine0ToSetpreviewmodeColonText, _Reference, value)
            Try
                If _HubProxy IsNot Nothing Then
                    ' The SignalR call is not awaited; its failures reach ReportError only through
                    ' the OnlyOnFaulted continuation, not the Catch blocks below, so the setter
                    ' returns without waiting.
                    _HubProxy.Invoke(Of BooleanResult)("SetPreviewModeAsync",
                                                       {Reference, value}).ContinueWith(
                        Sub(t) ___BRDebug.ReportError(msg, t.Exception, True, False),
                        TaskContinuationOptions.OnlyOnFaulted)
                ElseIf _GrpcClient IsNot Nothing Then
                    Dim request = New SetPreviewModeRequest With {.PlayerReference = Reference, .PreviewMode = value}
                    ' The gRPC call blocks until the engine replies or the 20 second deadline from
                    ' GetDefaultCallOptions passes, which raises an RpcException caught below.
                    Dim reply = _GrpcClient.SetPreviewMode(request, GetDefaultCallOptions)
                    Dim result As Boolean = reply?.Result
                End If
            Catch ex As RpcException
                ' The last ReportError argument is True only when the gRPC failure was a deadline
                ' timeout.
                ___BRDebug.ReportError($"(GRPC {ex.StatusCode.ToString}) " & msg, ex, True, ex.StatusCode = Grpc.Core.StatusCode.DeadlineExceeded _
                                )
            Catch ex As Exception
                ___BRDebug.ReportError(msg, ex, True, False)
            Finally
                ___BRDebug.ExitMethod2(DebugMode.DeviceOnly, "")
            End Try

        End Set
    End Property
    Private Function GetDefaultCallOptions() As CallOptions
        ' Each call gets a fresh deadline 20 seconds from now, with no headers and no cancellation
        ' token.
        Return New CallOptions(Nothing, Date.UtcNow.AddSeconds(20), Nothing)
    End Function
    Public Overrides Property DefaultVolume As Single
        Get
            Return _DefaultVolume
        End Get
        Set(value As Single)
            ' Single.Equals compares exactly, so any change, however small, goes on to the engine.
            If _DefaultVolume.Equals(value) Then Exit Property
            ___BRDebug.EnterMethod2(DebugMode.DeviceOnly, $"Player Reference {_Reference}, value{value}")
            Dim msg = String.Format(My.Resources.MediaResources.CallingRemotePlayerEngine0ToSetdefaultvolume1Text, _Reference, value)
            SetDefaultVolume(value)
            Try
                If _HubProxy IsNot Nothing Then
                    ' Sends _DefaultVolume, already updated by SetDefaultVolume above; this
                    ' SignalR call is neither awaited nor given a failure continuation.
                    _HubProxy.Invoke(Of BooleanResult)("SetDefaultVolumeAsync",
                                                       {Reference, _DefaultVolume})
                ElseIf _GrpcClient IsNot Nothing Then
                    Dim request = New SetVolumeRequest With {.PlayerReference = Reference, .NewVolume = value}
                    _GrpcClient.SetDefaultVolume(request, GetDefaultCallOptions)
                End If
            Catch ex As RpcException
                ___BRDebug.ReportError($"(GRPC {ex.StatusCode.ToString}) " & msg, ex, True, ex.StatusCode = Grpc.Core.StatusCode.DeadlineExceeded _
                                )
            Catch ex As Exception
                ___BRDebug.ReportError(msg, ex, True, False)
            Finally
                ___BRDebug.ExitMethod2(DebugMode.DeviceOnly, "")
            End Try
        End Set
    End Property

    ''' <summary>
    ''' Local-only change used by incoming sync and initialisation; the event and notification fire
    ''' only when the value really changes.
    ''' </summary>
    Public Sub SetDefaultVolume(newVolume As Single)
        If _DefaultVolume.Equals(newVolume) Then _
            Exit Sub
        _DefaultVolume = newVolume
        TriggerDefaultVolumeChangedEvent(Me, newVolume)
        NotifyPropertyChanged("DefaultVolume")
    End Sub

    Private _PlayerIsDucked As Boolean
    ''' <summary>
    ''' Sends the current DuckedVolumeScaleFactor together with the flag, so the scale factor must
    ''' be set before the flag for the engine to receive it.
    ''' </summary>
    Public Overrides Property PlayerIsDucked As Boolean
        Get
            Return _PlayerIsDucked
        End Get
        Set(value As Boolean)
            If _PlayerIsDucked.Equals(value) Then _
                Exit Property
            _PlayerIsDucked = value
            Dim msg = String.Format(My.Resources.MediaResources.CallingRemotePlayerEngine0ToSetvolumescalefactor1Text, _Reference, value)
            Try
                If _HubProxy IsNot Nothing Then
                    _HubProxy.Invoke(Of BooleanResult)("SetPlayerIsDuckedAsync",
                                                       {Reference, _PlayerIsDucked,
                                                        DuckedVolumeScaleFactor})
                ElseIf _GrpcClient IsNot Nothing Then
                    Dim request = New SetDuckedRequest _
                        With {.PlayerReference = Reference, .IsDucked = _PlayerIsDucked, .DuckedScaleFactor = DuckedVolumeScaleFactor}
                    _GrpcClient.SetPlayerIsDucked(request, GetDefaultCallOptions)
                Else
                    ' With no transport this leaves the setter before the PlayerIsDucked
                    ' notification at the end, so the field changes without a PropertyChanged
                    ' event.
                    Exit Property
                End If
            Catch ex As RpcException
                ___BRDebug.ReportError($"(GRPC {ex.StatusCode.ToString}) " & msg, ex, True, ex.StatusCode = Grpc.Core.StatusCode.DeadlineExceeded _
                                )
            Catch ex As Exception
                ___BRDebug.ReportError(msg, ex, True, False)
            Finally
                ___BRDebug.ExitMethod2(DebugMode.DeviceOnly, "")
            End Try
            NotifyPropertyChanged("PlayerIsDucked")
        End Set
    End Property
    ''' <summary>
    ''' Local-only change with notification and no call to the engine; used when applying a summary
    ''' state.
    ''' </summary>
    Public Sub SetPlayerIsDucked(isDucked As Boolean)
        If _PlayerIsDucked.Equals(isDucked) Then _
            Exit Sub
        _PlayerIsDucked = isDucked
        NotifyPropertyChanged("PlayerIsDucked")
    End Sub

    Private _PlayerIsMuted As Boolean
    ''' <summary>
    ''' Unlike the other setters, this one makes no call to the engine and only changes the local
    ''' value.
    ''' </summary>
    Public Overrides Property PlayerIsMuted As Boolean
        Get
            Return _PlayerIsMuted
        End Get
        Set(value As Boolean)
            If _PlayerIsMuted.Equals(value) Then _
                Exit Property
            _PlayerIsMuted = value
            NotifyPropertyChanged("PlayerIsMuted")
        End Set
    End Property
    Public Sub SetPlayerIsMuted(isMuted As Boolean)
        If _PlayerIsMuted.Equals(isMuted) Then _
            Exit Sub
        _PlayerIsMuted = isMuted
        NotifyPropertyChanged("PlayerIsMuted")
    End Sub

    Private _CurrentVolume As Single
    Public Overrides Property CurrentVolume As Single
        Get
            Return _CurrentVolume
        End Get
        Set(value As Single)
            If _CurrentVolume.Equals(value) Then _
                Exit Property
            ___BRDebug.EnterMethod2(DebugMode.DeviceOnly, $"Player Reference {_Reference}, value{value}")
            ' The log message rounds the volume; the exact value is what gets sent.
            Dim msg = String.Format(My.Resources.MediaResources.CallingRemotePlayerEngine0ToSetcurrentvolume1Text, _Reference, Math.Round(value))
            SetCurrentVolume(value)
            Try
                If _HubProxy IsNot Nothing Then
                    _HubProxy.Invoke(Of BooleanResult)("SetCurrentVolumeAsync",
                                                       {Reference, _CurrentVolume})
                ElseIf _GrpcClient IsNot Nothing Then
                    Dim request = New SetVolumeRequest With {.PlayerReference = Reference, .NewVolume = value}
                    _GrpcClient.SetCurrentVolume(request, GetDefaultCallOptions)
                End If
            Catch ex As RpcException
                ___BRDebug.ReportError($"(GRPC {ex.StatusCode.ToString}) " & msg, ex, True, ex.StatusCode = Grpc.Core.StatusCode.DeadlineExceeded _
                                )
            Catch ex As Exception
                ___BRDebug.ReportError(msg, ex, True, False)
            Finally
                ___BRDebug.ExitMethod2(DebugMode.DeviceOnly, "")
            End Try
        End Set
    End Property

    Public Sub SetCurrentVolume(newVolume As Single)
        If _CurrentVolume.Equals(newVolume) Then _
            Exit Sub
        _CurrentVolume = newVolume
        TriggerCurrentVolumeChangedEvent(Me, newVolume)
        NotifyPropertyChanged("CurrentVolume")
    End Sub

    ''' <summary>
    ''' Sets identity, settings and content type locally; the default volume goes through
    ''' SetDefaultVolume, so nothing is sent to the engine during initialisation.
    ''' </summary>
    Public Overrides Sub InitialisePlayer(
            newReference As Integer,
            newSettings As PlayerSettings,
            newPlayerType As MediaContentTypesEnum,
            newDefaultVolume As Single,
            newSmoothStreamSettings As MyriadSmoothStreamSettings
        )
        Reference = newReference
        Settings = newSettings
        DeviceContentType = newPlayerType
        SetDefaultVolume(newDefaultVolume)
        _Initialised = True
    End Sub

    ''' <summary>
    ''' Loads a full snapshot from the engine. All values go through fields or Set helpers so
    ''' nothing is pushed back, and the MediaItemChanged event is raised last so handlers see the
    ''' complete state.
    ''' </summary>
    Public Sub SetFromSummaryState(summary As MediaPlayerSummaryState)
        If summary Is Nothing Then Exit Sub
        With summary
            Reference = .Reference
            DuckedVolumeScaleFactor = .DuckedVolumeScaleFactor
            SetPlayerIsMuted(.PlayerIsMuted)
            SetPlayerIsDucked(.PlayerIsDucked)
            SetCurrentVolume(.CurrentVolume)
            SetDefaultVolume(.DefaultVolume)
            If .State IsNot Nothing Then
                State = .State
                ' The snapshot's actual times become the interpolation baseline, stamped with the
                ' current time, so extrapolation continues from the snapshot.
                _LastPositionPlayed = .State.PlayedTimeActual
                _LastPositionRemaining = .State.RemainingTimeActual
                _LastPositionUpdateRecievedUtc = Date.UtcNow
            End If
            Settings = .Settings
            DeviceContentType = .DeviceContentType
            SetPreviewMode(.PreviewMode)
            IsFadeOutClosing = .IsFadingOut
            IsFadeOutClosingNotified = .IsFadingOutNotified
            FadingOutNotifyLevel = .FadingOutNotifyLevel
            FirstPlayStartDate = .FirstPlayStartDate
            ' A False value in the snapshot never clears HasEverBeenOnAir; it can only be set
            ' here.
            If .HasEverBeenOnAir Then HasEverBeenOnAir = .HasEverBeenOnAir
            ListMode = .ListMode
            _ListHookMode = .ListHookMode
            MediaSegmentType = .MediaSegmentType
            ForceOverlayCaption = .ForceOverlayCaption
            PositionIndex = .PositionIndex
            LogReference = .LogReference
            ExtSchedulerReference = .ExtSchedulerReference
            ' Checks the State now in place, which stays the previous State if the snapshot had
            ' none.
            If State.IsPlaying Then _InterpolationTimer?.Start()
            TriggerMediaItemChangedEvent()
        End With
    End Sub
#End Region

    Private _ListHookMode As Boolean
    ''' <summary>
    ''' Read-only to callers; set only from ItemCued and SetFromSummaryState.
    ''' </summary>
    Public Overrides ReadOnly Property ListHookMode As Boolean
        Get
            Return _ListHookMode
        End Get
    End Property

    Public Overrides Sub SetReportErrors(value As Boolean)
        'Prevent calling base class method
    End Sub

    Private ReadOnly _SendInProgressSlim As New SemaphoreSlim(1)
    Private ReadOnly _SeekInProgress As New SemaphoreSlim(1)
End Class
End Namespace
