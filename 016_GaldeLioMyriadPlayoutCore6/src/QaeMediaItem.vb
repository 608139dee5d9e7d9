Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadMediaEngineCore6

''' <summary>
''' A log item with audio: cued in a free player of the engine's media engine, played there, and
''' followed through the player's position and action events.
''' </summary>
Public Class QaeMediaItem
    Inherits QaeBaseItem

    Public Sub New(logItem As LogItem, qae As QnxtAudioEngine)
        MyBase.New(QaeItemTypeEnum.MediaItem, logItem, qae)
    End Sub

    Private WithEvents _MediaPlayer As MediaPlayerBase
    Public ReadOnly Property MediaPlayer As MediaPlayerBase
        Get
            Return _MediaPlayer
        End Get
    End Property

    Public Overrides ReadOnly Property IsPausable As Boolean
        Get
            Return True
        End Get
    End Property

    Private Function GetItemParams() As MediaPlayerBase.ItemParams
        Dim params As New MediaPlayerBase.ItemParams With {.LogReference = If(LogItem Is Nothing, 0, LogItem.Reference)}
        If LogItem IsNot Nothing AndAlso LogItem.HasAutoTrimPlayRate Then params.PlayRate = CSng(LogItem.AutoTrimPlayRate)
        Return params
    End Function

    ''' <summary>
    ''' Takes over a player that already holds this item (after the engine reconnects, or on a
    ''' restart that keeps what plays).
    ''' </summary>
    Public Async Function AdoptPlayerAsync(player As MediaPlayerBase) As Task
        _MediaPlayer = player
        If player IsNot Nothing AndAlso player.State IsNot Nothing Then
            If player.State.IsPlaying Then
                CueLevel = CueLevelEnum.FullyCued
                If StartDateTimeUtc = Date.MinValue Then StartDateTimeUtc = Date.UtcNow
                HasStarted = QaeItemHasStartedEnum.FullyStarted
            ElseIf player.State.HasContent Then
                CueLevel = CueLevelEnum.FullyCued
            End If
        End If
        Await Task.CompletedTask
    End Function

    Protected Overrides Async Function DoCueWorkAsync(level As CueLevelEnum) As Task(Of CueResultEnum)
        If LogItem Is Nothing OrElse LogItem.MediaItem Is Nothing Then Return CueResultEnum.FatallyFailed
        If SecondaryQaeItem IsNot Nothing Then Await SecondaryQaeItem.CueAsync(level)
        If level < CueLevelEnum.FullyCued Then
            If CueLevel < level Then CueLevel = level
            Return CueResultEnum.Success
        End If
        If CueLevel = CueLevelEnum.FullyCued AndAlso _MediaPlayer IsNot Nothing Then Return CueResultEnum.Success

        Dim engine As MediaEngine = _ParentQae?.MediaEngine
        If engine Is Nothing Then Return CueResultEnum.TemporaryFailure
        Dim order = engine.GetPlayerOrderByItemType(LogItem.ItemType)
        Dim player As MediaPlayerBase = engine.GetAvailablePlayerByItemType(LogItem.MediaItem.ContentType, order)
        If player Is Nothing Then Return CueResultEnum.TemporaryFailure
        _MediaPlayer = player
        If Not Await player.CueItemAsync(LogItem.MediaItem, GetItemParams()) Then
            _MediaPlayer = Nothing
            Return CueResultEnum.TemporaryFailure
        End If
        CueLevel = CueLevelEnum.FullyCued
        UpdateTimingOverrides()
        Await UpdateVolumeChangesAsync()
        Return CueResultEnum.Success
    End Function

    ''' <summary>
    ''' The log item's extro, moved by its offset or its auto trim, becomes the extro offset of the
    ''' item in the player.
    ''' </summary>
    Public Overrides Sub UpdateTimingOverrides()
        If _MediaPlayer?.State Is Nothing OrElse LogItem?.MediaItem?.Extro Is Nothing Then Return
        _MediaPlayer.State.SetExtroOffset(LogItem.EffectiveAbsoluteExtro - LogItem.MediaItem.Extro.Start)
    End Sub

    ''' <summary>
    ''' Volume changes this item gives its player are numbered from here, clear of the player's own
    ''' fade references.
    ''' </summary>
    Private Const VolumePointsChangeReference As Integer = 1000

    ''' <summary>
    ''' The log item's volume points replace those the player had: from each point to the next, the
    ''' level moves from the one point's volume to the other's.
    ''' </summary>
    Public Overrides Async Function UpdateVolumeChangesAsync() As Task
        Dim player = _MediaPlayer
        If player Is Nothing Then Return
        For Each reference In If(Await player.GetVolumeChangeReferencesAsync(), New List(Of Integer)).Where(Function(r) r > VolumePointsChangeReference)
            Await player.RemoveVolumeChangeAsync(CType(reference, MediaPlayerState.VolumeChangeReasonEnum))
        Next
        Dim points = If(LogItem?.VolumePoints, New List(Of MediaVolumePoint)).OrderBy(Function(p) p.Position).ToList
        For index = 1 To points.Count - 1
            Await player.AddOrUpdateVolumeChangeAsync(New SmoothStream6.VolumeChange(VolumePointsChangeReference + index, points(index - 1).Position,
                                                      points(index).Position - points(index - 1).Position, points(index - 1).Volume, points(index).Volume))
        Next
    End Function

    Protected Overrides Async Function DoPlaySelfWorkAsync() As Task(Of CueResultEnum)
        If LogItem Is Nothing Then Return CueResultEnum.FatallyFailed
        If CueLevel <> CueLevelEnum.FullyCued OrElse _MediaPlayer Is Nothing Then
            Dim cued As CueResultEnum = Await DoCueWorkAsync(CueLevelEnum.FullyCued)
            If cued <> CueResultEnum.Success Then Return cued
        End If
        If Not Await _MediaPlayer.PlayAsync() Then Return CueResultEnum.TemporaryFailure
        StartDateTimeUtc = Date.UtcNow
        HasStarted = QaeItemHasStartedEnum.FullyStarted
        Return CueResultEnum.Success
    End Function

    ''' <summary>
    ''' Cues the item again in its player, to take a changed play rate.
    ''' </summary>
    Public Async Function ReCueInPlayerAsync() As Task(Of Boolean)
        If _MediaPlayer Is Nothing OrElse LogItem?.MediaItem Is Nothing OrElse HasStarted <> QaeItemHasStartedEnum.NotStarted Then Return False
        Await _MediaPlayer.CloseAsync()
        Return Await _MediaPlayer.CueItemAsync(LogItem.MediaItem, GetItemParams())
    End Function

    Protected Overrides Async Function HandleSecondaryDoneAsync() As Task(Of Boolean)
        If Not SecondaryPlayFirst Then Return True
        Return (Await DoPlaySelfWorkAsync()) = CueResultEnum.Success
    End Function

    Public Overrides Async Function FadeOutAsync(position As TimeSpan, duration As TimeSpan, notifyVolume As Single, reason As MediaPlayerState.VolumeChangeReasonEnum) As Task
        If _MediaPlayer Is Nothing Then
            SetItemCompleted()
            Return
        End If
        Await _MediaPlayer.FadeAsync(position, duration, notifyVolume, reason)
    End Function

    Protected Overrides Async Sub DoCloseWorkAsync(closeLevel As MediaListPlayer.CloseItemLevelEnum)
        Dim player = _MediaPlayer
        If player Is Nothing Then Return
        If closeLevel = MediaListPlayer.CloseItemLevelEnum.CloseIfCued AndAlso player.State IsNot Nothing AndAlso player.State.IsPlaying Then Return
        _MediaPlayer = Nothing
        Try
            Await player.CloseAsync()
        Catch ex As Exception
            ___BRDebug.ReportError("closing the player of an engine item", ex, True, False)
        End Try
    End Sub

#Region "Player events"

    Private Sub _MediaPlayer_PositionChangedEvent(sender As MediaPlayerBase, senderState As MediaPlayerState) Handles _MediaPlayer.PositionChangedEvent
        If senderState Is Nothing OrElse HasStarted = QaeItemHasStartedEnum.NotStarted Then Return
        SetPlayedPositions(senderState.PlayedTimeActual, senderState.RemainingTimeToExtro, -1)
        Dim toExtro As TimeSpan = senderState.RemainingTimeToExtro
        If toExtro <= PreCueTime Then PreCueNextItemNeeded(CueNextItemNeededReasonEnum.TimeRemainToNextReachedCueTime)
        If toExtro <= PreCueTime Then CueNextItemNeeded(CueNextItemNeededReasonEnum.TimeRemainToNextReachedCueTime, False)
        If toExtro <= TimeSpan.Zero Then StartNextItemNeeded(StartNextItemNeededReasonEnum.AbTimeTimeReached)
    End Sub

    Private Sub _MediaPlayer_ActionEvent(sender As MediaPlayerBase, e As MediaPlayerState.PlayerEventArgs) Handles _MediaPlayer.ActionEvent
        If e Is Nothing Then Return
        Select Case e.Action
            Case MediaPlayerState.PlayerEventArgs.ActionEnum.MediaEndReached, MediaPlayerState.PlayerEventArgs.ActionEnum.Closed
                If HasStarted <> QaeItemHasStartedEnum.NotStarted Then
                    StartNextItemNeeded(StartNextItemNeededReasonEnum.AbTimeTimeReached)
                    SetItemCompleted()
                End If
        End Select
    End Sub

#End Region

End Class

''' <summary>
''' The item at the top of the engine while it waits for Go: it plays nothing and completes when
''' the next item starts.
''' </summary>
Public Class QaeWaitingForGoItem
    Inherits QaeBaseItem

    Public Sub New(logItem As LogItem, qae As QnxtAudioEngine)
        MyBase.New(QaeItemTypeEnum.WaitingForGoItem, logItem, qae)
        _IsPausable = False
    End Sub

    ''' <summary>
    ''' Why the engine waits (a transfer of playback shows its own title).
    ''' </summary>
    Public Property Reason As IQae.ChangeModeReasonEnum

    Public Overrides ReadOnly Property IsPausable As Boolean
        Get
            Return _IsPausable
        End Get
    End Property

    Public Overrides ReadOnly Property HasChainType As Boolean
        Get
            Return False
        End Get
    End Property

    Protected Overrides Async Function DoCueWorkAsync(level As CueLevelEnum) As Task(Of CueResultEnum)
        Await Task.CompletedTask
        CueLevel = level
        Return CueResultEnum.Success
    End Function

    Protected Overrides Async Function DoPlaySelfWorkAsync() As Task(Of CueResultEnum)
        Await Task.CompletedTask
        SetPlayedPositions(TimeSpan.Zero, TimeSpan.Zero, -1)
        Return CueResultEnum.Success
    End Function

    Protected Overrides Async Function HandleSecondaryDoneAsync() As Task(Of Boolean)
        Await Task.CompletedTask
        Return True
    End Function

    Protected Overrides Sub DoCloseWorkAsync(closeLevel As MediaListPlayer.CloseItemLevelEnum)
    End Sub

End Class

''' <summary>
''' The start of an hour in the log: it takes no time and hands on to the next item at once.
''' </summary>
Public Class QaeHourStartItem
    Inherits QaeBaseItem

    Public Sub New(logItem As LogItem, qae As QnxtAudioEngine)
        MyBase.New(QaeItemTypeEnum.HourStartItem, logItem, qae)
        _IsPausable = False
        HasDuration = False
    End Sub

    Public Overrides ReadOnly Property IsPausable As Boolean
        Get
            Return _IsPausable
        End Get
    End Property

    Protected Overrides Async Function DoCueWorkAsync(level As CueLevelEnum) As Task(Of CueResultEnum)
        Await Task.CompletedTask
        CueLevel = level
        Return CueResultEnum.Success
    End Function

    Protected Overrides Async Function DoPlaySelfWorkAsync() As Task(Of CueResultEnum)
        Await Task.CompletedTask
        SetPlayedPositions(TimeSpan.Zero, TimeSpan.Zero, -1)
        CueNextItemNeeded(CueNextItemNeededReasonEnum.ImmediateCueOnItemPlay, True)
        StartNextItemNeeded(StartNextItemNeededReasonEnum.AbTimeTimeReached)
        SetItemCompletedDelay()
        Return CueResultEnum.Success
    End Function

    Protected Overrides Async Function HandleSecondaryDoneAsync() As Task(Of Boolean)
        Await Task.CompletedTask
        Return True
    End Function

    Protected Overrides Sub DoCloseWorkAsync(closeLevel As MediaListPlayer.CloseItemLevelEnum)
    End Sub

End Class
