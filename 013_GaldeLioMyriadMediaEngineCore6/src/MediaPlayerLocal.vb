Imports GaldeLio.Common6
Imports GaldeLio.Common6.DebugCode
Imports GaldeLio.Multimedia6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadMediaEngineCore6.MediaPlayerState
Imports System.Runtime.Serialization
Imports System.Threading
Imports GaldeLio.MyriadMediaEngineCore6.MediaSinglePlayerBase
Imports GaldeLio.SmoothStream6

''' <summary>Local media player which uses SmoothStream6.AudioPlayer3 to play the audio</summary>
<DataContract>
Public Class MediaPlayerLocal : Inherits MediaPlayerBase

    ''' <summary>
    ''' This is the number of internal players created for list playback, numbered 1 to 3.
    ''' </summary>
    Private Const NUMBER_LIST_INTERNAL_PLAYERS As Integer = 3

#Region "Fields"
    Private _MutingChangeActiveCts As CancellationTokenSource
    Private _PlayerIsMuted As Boolean
    Private _MyriadSmoothStreamSettings As MyriadSmoothStreamSettings
    Private _ReportErrors As Boolean = True

#End Region

#Region "Properties"
#Region "General player properties"

    Public Overrides Property DefaultVolume As Single
        Get
            Return _DefaultVolume
        End Get
        Set(value As Single)
            ' Setting the same value raises no events.
            If Not _DefaultVolume.Equals(value) Then
                _DefaultVolume = value
                If _SinglePlayer IsNot Nothing Then _SinglePlayer.DefaultVolume = value
                If _ListPlayer IsNot Nothing Then
                    'Change the default volume for all the subsidiary players
                    For Each player In _ListPlayer.MediaPlayers.Players.Values()
                        player.DefaultVolume = value
                    Next
                End If
                TriggerDefaultVolumeChangedEvent(Me, _DefaultVolume)
                NotifyPropertyChanged("DefaultVolume")
            End If
        End Set
    End Property

    <DataMember>
    Public Overrides Property CurrentVolume As Single
        Get
            ' Without a single player the default volume is reported.
            If _SinglePlayer Is Nothing Then Return _DefaultVolume
            Return _SinglePlayer.CurrentVolume
        End Get
        Set(value As Single)
            ' The setter does nothing without a single player. Sub-players are updated only when
            ' the single player's volume actually changes.
            If _SinglePlayer Is Nothing Then Return
            If Not _SinglePlayer.CurrentVolume.Equals(value) Then
                _SinglePlayer.CurrentVolume = value
                If _ListPlayer IsNot Nothing Then
                    'Set the current volume for all the subplayers
                    For Each player In _ListPlayer.MediaPlayers.Players.Values()
                        player.CurrentVolume = value
                    Next
                End If
                NotifyPropertyChanged("CurrentVolume")
            End If
        End Set
    End Property

    Public Overrides Property PlayerIsMuted As Boolean
        Get
            Return _PlayerIsMuted
        End Get
        Set(value As Boolean)
            If Not _PlayerIsMuted.Equals(value) Then
                _PlayerIsMuted = value
                NotifyPropertyChanged("PlayerIsMuted")
                ' MutingChanged carries the new muted state in NewValue.
                TriggerActionEvent(Me, New MediaPlayerState.PlayerEventArgs With {.Action = MediaPlayerState.PlayerEventArgs.ActionEnum.MutingChanged, .NewValue = CBool(_PlayerIsMuted)})
            End If
        End Set
    End Property

    Public Overrides Property PlayerIsDucked As Boolean
        Get
            'Simple passthrough to the single player
            If _SinglePlayer Is Nothing Then Return False
            Return _SinglePlayer.PlayerIsDucked
        End Get
        Set(value As Boolean)
            If _SinglePlayer Is Nothing Then Return
            If Not _SinglePlayer.PlayerIsDucked.Equals(value) Then
                'VERY IMPORTANT TO SET DuckedVolumeScaleFactor FIRST AS SETTING THE PROPERTY PlayerIsDucked
                'UPDATES THE CURRENT VOLUME LEVEL USING DuckedVolumeScaleFactor
                _SinglePlayer.DuckedVolumeScaleFactor = DuckedVolumeScaleFactor
                _SinglePlayer.PlayerIsDucked = value
                If _ListPlayer IsNot Nothing Then
                    'Set the playerisducked for all the subplayers
                    For Each player In _ListPlayer.MediaPlayers.Players.Values()
                        'VERY IMPORTANT TO SET DuckedVolumeScaleFactor FIRST AS SETTING THE PROPERTY PlayerIsDucked
                        'UPDATES THE CURRENT VOLUME LEVEL USING DuckedVolumeScaleFactor
                        player.DuckedVolumeScaleFactor = DuckedVolumeScaleFactor
                        player.PlayerIsDucked = value
                    Next
                End If
                NotifyPropertyChanged("PlayerIsDucked")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Only audio creates a single player. For other types the player still counts as initialised,
    ''' but has no single player and no reference or settings set.
    ''' </summary>
    Public Overrides Sub InitialisePlayer(newReference As Integer, settings As PlayerSettings, newPlayerType As GaldeLio.MyriadCore6.MediaContentTypesEnum, defaultVolume As Single, myriadSmoothStreamSettings As MyriadSmoothStreamSettings)
        Dim debugMethodName As String = $"reference:{newReference}, deviceId:{settings.DeviceId}, playerType: {newPlayerType}, defaultVolume: {defaultVolume} "
        BRDebug.EnterMethod(debugMethodName)
        _MyriadSmoothStreamSettings = myriadSmoothStreamSettings
        Select Case newPlayerType
            Case GaldeLio.MyriadCore6.MediaContentTypesEnum.Audio
                _SinglePlayer = New MediaPlayerAudio(State)
                Reference = newReference
                DeviceContentType = newPlayerType
                Me.Settings = settings
                ' The DefaultVolume setter runs after the single player is created, so the new
                ' default reaches it as well.
                Me.DefaultVolume = defaultVolume
                _SinglePlayer.InitialisePlayer(newReference, settings, defaultVolume, _MyriadSmoothStreamSettings, _ReportErrors)
        End Select
        _Initialised = True
        BRDebug.ExitMethod()
    End Sub

    ''' <summary>
    ''' The value is stored so that a list player created later receives it.
    ''' </summary>
    Public Overrides Sub SetReportErrors(value As Boolean)
        _ReportErrors = value
        If _SinglePlayer IsNot Nothing Then _SinglePlayer.SetReportErrors(value)
        If _ListPlayer IsNot Nothing Then _ListPlayer.SetReportErrors(value)
    End Sub
#End Region
#End Region

#Region "Events"
    ''' <summary>Notifies that a playlog item is now available</summary>
    ''' <param name="playLog"></param>
    Public Event ItemPlayLogAvailableEvent(playLog As PlayHistory.PlayLogItem)

#End Region

#Region "Player Types"
#Region "Single Playback Player"
    ''' <summary>The core audio player for single item play</summary>
    Private WithEvents _SinglePlayer As MediaSinglePlayerBase
    ''' <summary>Notifies that the current playback levels have changed</summary>
    ''' <param name="levels"></param>
    Private Sub _SinglePlayer_CurrentLevelsChanged(sender As MediaSinglePlayerBase, levels As LevelsStructure) Handles _SinglePlayer.CurrentLevelsChanged
        ' Level updates from the single player are forwarded in either mode.
        CurrentLevels = levels
    End Sub

    ''' <summary>Notifies that the current playback levels have changed</summary>
    ''' <param name="levels"></param>
    Private Sub _SinglePlayer_CurrentLevelsChanged(sender As MediaListPlayer, levels As LevelsStructure) Handles _ListPlayer.CurrentLevelsChanged
        ' Levels from the list player are used only in list mode.
        If Not _ListMode Then Return
        CurrentLevels = levels
    End Sub

    Private Sub _SinglePlayer_PreviewActionEvent(sender As MediaSinglePlayerBase, e As MediaPlayerState.PlayerEventArgs) Handles _SinglePlayer.PreviewActionEvent
        ' In list mode only the list player's events are forwarded.
        If Not _ListMode Then TriggerPreviewActionEvent(Me, e)
    End Sub

    Private Sub _SinglePlayer_ActionEvent(sender As MediaSinglePlayerBase, e As MediaPlayerState.PlayerEventArgs) Handles _SinglePlayer.ActionEvent
        If Not _ListMode Then
            Select Case e.Action
                Case MediaPlayerState.PlayerEventArgs.ActionEnum.Closing
                    Dim debugMethodName As String = "Single Player is Closing - generate playlog"
                    BRDebug.Append(debugMethodName, DebugMode.Verbose)
                    'Generate a playlog here - just before the player object has been reused for another item
                    Dim mi As MediaItem = sender.State.MediaItem
                    ' FirstPlayStartDate is only set when playback first starts and is reset to
                    ' Nothing (Date.MinValue) on Closed. An item that was cued and closed without
                    ' ever playing therefore produces no playlog.
                    If mi IsNot Nothing AndAlso _FirstPlayStartDate > Date.MinValue Then
                        debugMethodName = "Retrieved Previous MediaItem:" & mi.ToString
                        BRDebug.Append(debugMethodName, DebugMode.Verbose)
                        Dim newPlayLog As New PlayHistory.PlayLogItem(mi)
                        With newPlayLog
                            .PlayerNumber = Reference

                            .PlayedDuration = _State.PlayedTimeReported
                            ' A rate of 1.0 (normal speed) or 0 (unset) is logged as 0. Only a
                            ' real change of speed is recorded. For example, 1.05 is logged as
                            ' 1.05.
                            .PlayRate = If(_State.PlayRate <> 0.0F AndAlso _State.PlayRate <> 1.0F, _State.PlayRate, 0)

                            .StartDateTimeUtc = _FirstPlayStartDate.ToUniversalTime
                            .EndDateTimeUtc = Date.UtcNow

                            ' An external scheduler reference given at cue time takes precedence
                            ' over the item's own external reference.
                            If Not String.IsNullOrWhiteSpace(_ExtSchedulerReference) Then
                                .ExtSchedulerReference = _ExtSchedulerReference
                            Else
                                .ExtSchedulerReference = mi.ExternalReference
                            End If
                            .PositionIndex = _PositionIndex
                            ' A LogReference of 0 leaves whatever the PlayLogItem already holds.
                            If _LogReference <> 0 Then .LogReference = _LogReference
                            .PreviewMode = _PreviewMode
                            .ListMode = _ListMode
                            .PlayMode = _State.PlayMode
                            .SegmentType = MediaSegmentType
                            ' OR adds the OnAir flag while keeping any flags already set on the
                            ' log.
                            If HasEverBeenOnAir = True Then .OnAirMode = .OnAirMode Or PlayHistory.PlayLogItem.OnAirModeFlags.OnAir
                        End With
                        RaiseEvent ItemPlayLogAvailableEvent(newPlayLog)

                    End If


                ' Per-item state is reset here so the next item cued on this player starts clean.
                Case MediaPlayerState.PlayerEventArgs.ActionEnum.Closed
                    'Reset some local properties
                    FadingOutNotifyLevel = -1
                    IsFadeOutClosing = False
                    IsFadeOutClosingNotified = False
                    MediaSegmentType = MediaPlayerState.SegmentTypeEnum.None
                    ForceOverlayCaption = Nothing

                    If RequestPreviewMode = True Then
                        PreviewMode = True
                    Else
                        PreviewMode = False
                    End If
                    SetReferences(MediaEngCoreShared.PlayMediaSourceEnum.Unknown, 0, 0, 0)
                    FirstPlayStartDate = Nothing
                    HasEverBeenOnAir = False
                    OnFirstPlay = Nothing

                Case MediaPlayerState.PlayerEventArgs.ActionEnum.LoopActivated
                    ' NewValue is the 1-based number of the loop and NewValue2 its done count.
                    ' NewValue 2 selects Loops(1). Zero or a number beyond the loop count clears
                    ' the active loop.
                    If e.NewValue > 0 AndAlso e.NewValue <= _State.MediaItem.Loops.Count Then
                        _State.ActiveLoop = _State.MediaItem.Loops(e.NewValue - 1)
                        _State.ActiveLoopDoneCount = e.NewValue2
                    Else
                        _State.ActiveLoop = Nothing
                    End If

                Case MediaPlayerState.PlayerEventArgs.ActionEnum.LoopRestarted
                    If e.NewValue > 0 AndAlso e.NewValue <= _State.MediaItem.Loops.Count Then
                        _State.ActiveLoop = _State.MediaItem.Loops(e.NewValue - 1)
                        _State.ActiveLoopDoneCount = e.NewValue2
                    Else
                        _State.ActiveLoop = Nothing
                    End If

                Case MediaPlayerState.PlayerEventArgs.ActionEnum.LoopCompleted, MediaPlayerState.PlayerEventArgs.ActionEnum.LoopDiscarded
                    _State.ActiveLoop = Nothing
                    ' -1 marks that no loop is running, as opposed to a loop that has completed
                    ' zero passes.
                    _State.ActiveLoopDoneCount = -1
            End Select

            TriggerActionEvent(Me, e)
        End If
    End Sub

    ''' <summary>Access the internal MediaSinglePlayer directly</summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend ReadOnly Property SinglePlayer As MediaSinglePlayerBase
        Get
            Return _SinglePlayer
        End Get
    End Property

    ''' <summary>Setting to automatically close the audio at the end of playback</summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property AutoCloseAtEnd As Boolean
        Get
            If _SinglePlayer Is Nothing Then Return False
            Return _SinglePlayer.AutoCloseAtEnd
        End Get
        Set(value As Boolean)
            If _SinglePlayer Is Nothing Then Return
            _SinglePlayer.AutoCloseAtEnd = value
        End Set
    End Property


    Private Async Sub _SinglePlayer_CurrentVolumeChangedEvent(newVolume As Single) Handles _SinglePlayer.CurrentVolumeChangedEvent
        NotifyPropertyChanged("CurrentVolume")
        TriggerCurrentVolumeChangedEvent(Me, newVolume)
        'Added so we can tell when the player has finished fading out
        'and trigger finalisation
        If IsFadeOutClosing Then
            'Check for whether we are thereabouts
            If Not IsFadeOutClosingNotified AndAlso newVolume <= FadingOutNotifyLevel Then
                IsFadeOutClosingNotified = True
            End If
            ' In list mode a fade to zero never closes the player from here. The ClosingInProgress
            ' check stops later zero-volume notifications from starting a second close while the
            ' first is still running. As an Async Sub, the raiser of the event does not wait for
            ' the close to finish.
            If Not _ListMode And newVolume <= 0.0! AndAlso Not _SinglePlayer.State.ClosingInProgress Then
                Dim debugMsg As String = "Not in listmode, and volume has faded out to zero, so closing player"
                BRDebug.Append(debugMsg)
                Await CloseAsync(MediaPlayerState.PlayerEventArgs.ActionSourceEnum.System)
            End If
        End If
    End Sub

    Private Sub _SinglePlayer_VolumeChangedNotificationEvent(sender As MediaSinglePlayerBase, e As SmoothStream6.AudioPlayer.VolumeNotifyEventArgs) Handles _SinglePlayer.VolumeChangedNotificationEvent
        TriggerVolumeChangedNotificationEvent(Me, e)
    End Sub

    Private Sub _SinglePlayer_PositionNotificationEvent(sender As MediaSinglePlayerBase, e As SmoothStream6.AudioPlayer.PositionNotifyEventArgs) Handles _SinglePlayer.PositionNotificationEvent
        TriggerPositionNotificationEvent(Me, e)
    End Sub

    Private Sub _SinglePlayer_PlayerError(sender As MediaSinglePlayerBase, e As SmoothStream6.AudioPlayer.PlayerErrorEventArgs) Handles _SinglePlayer.PlayerError
        TriggerPlayerError(e)
    End Sub
#End Region

#Region "Playlist Playback Players"
    ''' <summary>The Players used for playlist playback</summary>
    ''' <remarks>Initialised when needed - set to nothing when not needed as each player has it's own core engine</remarks>
    Private WithEvents _ListPlayer As MediaListPlayer

    ''' <summary>Expose the _ListPlayer physically for direct checking</summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    ReadOnly Property ListPlayer As MediaListPlayer
        Get
            Return _ListPlayer
        End Get
    End Property

    ''' <summary>
    ''' If a list player already exists it is reused, so repeat calls are harmless. The function
    ''' always returns True. For content types other than audio the list player is still created,
    ''' but with no sub-players.
    ''' </summary>
    Public Function InitialiseListPlayer(reportErrors As Boolean) As Boolean
        If _ListPlayer IsNot Nothing Then
            Return True
        Else
            Dim newMediaPlayers = New MediaPlayers
            Dim index = 1
            Do
                Select Case DeviceContentType
                    Case GaldeLio.MyriadCore6.MediaContentTypesEnum.Audio
                        Dim newPlayer = New MediaPlayerLocal
                        newPlayer.SetReportErrors(reportErrors)
                        ' Each sub-player reference is derived from this player's reference.
                        ' Player 2 creates sub-players 2001, 2002 and 2003.
                        newPlayer.InitialisePlayer(Reference * 1000 + index, Settings, GaldeLio.MyriadCore6.MediaContentTypesEnum.Audio, DefaultVolume, _MyriadSmoothStreamSettings)
                        newMediaPlayers.AddPlayer(index, newPlayer)
                    Case Else
                        'Video, Audio with Video and presentation capture are not supported with a listplayer at the moment
                End Select
                index += 1
            Loop Until index > NUMBER_LIST_INTERNAL_PLAYERS
            ' The list player shares this player's State object, so its status and position
            ' updates appear in this player's state.
            _ListPlayer = New MediaListPlayer(State, newMediaPlayers)
            ' The sub-players were given the reportErrors argument, while the list player itself
            ' takes the stored _ReportErrors value.
            _ListPlayer.SetReportErrors(_ReportErrors)
            Return True

        End If
    End Function

    Private Sub _ListPlayer_PreviewActionEvent(sender As MediaListPlayer, e As MediaPlayerState.PlayerEventArgs) Handles _ListPlayer.PreviewActionEvent
        If _ListMode Then TriggerPreviewActionEvent(Me, e)
    End Sub

    Private Sub _ListPlayer_ActionEvent(sender As MediaListPlayer, e As MediaPlayerState.PlayerEventArgs) Handles _ListPlayer.ActionEvent
        If _ListMode Then
            Select Case e.Action
                Case MediaPlayerState.PlayerEventArgs.ActionEnum.Closed
                    'Reset some local properties
                    FadingOutNotifyLevel = -1
                    IsFadeOutClosing = False
                    IsFadeOutClosingNotified = False
                    MediaSegmentType = MediaPlayerState.SegmentTypeEnum.None
                    ForceOverlayCaption = Nothing

                    If RequestPreviewMode = True Then
                        PreviewMode = True
                    Else
                        PreviewMode = False
                    End If
                    SetReferences(MediaEngCoreShared.PlayMediaSourceEnum.Unknown, 0, 0, 0)
                    FirstPlayStartDate = Nothing
                    HasEverBeenOnAir = False
                    OnFirstPlay = Nothing
                    ' Leaving list mode on Closed sends later calls and single-player events back
                    ' through the single player.
                    ListMode = False
            End Select
            TriggerActionEvent(Me, e)
        End If
    End Sub

    ''' <summary>
    ''' The playlog built by the list player is stamped with this player's reference and identifiers
    ''' before it is passed on. It is always marked as list mode.
    ''' </summary>
    Private Sub _ListPlayer_PlayingItemFinishedEvent(playLog As PlayHistory.PlayLogItem) Handles _ListPlayer.ItemPlayLogAvailableEvent
        With playLog
            .PlayerNumber = Reference
            'If using an ExtSchedulerReference, use that as the item id.
            If Not String.IsNullOrWhiteSpace(_ExtSchedulerReference) Then .ExtSchedulerReference = _ExtSchedulerReference
            If _LogReference <> 0 Then .LogReference = _LogReference
            .PreviewMode = _PreviewMode
            .ListMode = True
        End With
        'Pass the event back
        RaiseEvent ItemPlayLogAvailableEvent(playLog)
        'Trigger state change event
        Dim eArgs = PlayerEventArgs.GetFromState(PlayerEventArgs.ActionEnum.PlayingListItemFinished, _State)
        ' The PlayingListItemFinished action is raised already marked Handled.
        eArgs.Handled = True
        TriggerActionEvent(Me, eArgs)
    End Sub

    Private Sub _ListPlayer_PlayingItemChangedEvent(itemIndex As Integer, item As MediaListItem) Handles _ListPlayer.PlayingItemChangedEvent
        If item IsNot Nothing Then
            With _State
                ' Only the title of the playing list item is copied onto the summary item in
                ' state.
                If .MediaItem IsNot Nothing Then .MediaItem.ItemTitle = item.MediaItem.ItemTitle
                ' The list position is shown 1-based. Item index 0 of 5 items passes 1 and 5 to
                ' the resource format.
                .ListPlaySummary = String.Format(My.Resources.MediaResources.ListItem0Of1Text, itemIndex + 1, _ListPlayer.MediaList.Items.Count)
                Dim eArgs As PlayerListItemChangedEventArgs = PlayerEventArgs.GetFromState(PlayerEventArgs.ActionEnum.PlayingListItemChange, _State)
                eArgs.NewValue = itemIndex
                eArgs.NewValue2 = _ListPlayer.MediaList.Items.Count
                eArgs.NewListItem = item
                eArgs.NewListItemIndex = itemIndex
                'This triggers update to playlog, playitem overlay etc.
                TriggerActionEvent(Me, eArgs)
            End With
        End If
    End Sub

    Private Sub _ListPlayer_PositionChangedActualEvent(playedTimeActual As TimeSpan, remainingTimeActual As TimeSpan, percentPlayedActual As Double) Handles _ListPlayer.PositionChangedActualEvent
        If _ListMode Then
            ' Positions from the list player are applied only in list mode.
            _State.SetPlayedPositions(playedTimeActual, remainingTimeActual, percentPlayedActual)
        End If
    End Sub

    Private Sub _ListPlayer_StatusChangeEvent(sender As MediaListPlayer, newStatus As MediaPlayerState.StatusEnum) Handles _ListPlayer.StatusChangeEvent
        If _ListMode Then
            If newStatus = 0 Then
                State.Status = newStatus
            Else
                State.Status = newStatus
            End If

            'Check whether first playing
            If newStatus = MediaPlayerState.StatusEnum.Playing And _FirstPlayStartDate = Nothing Then
                FirstPlayStartDate = Now()
                ' OnFirstPlay fires only on that first transition to Playing.
                If OnFirstPlay IsNot Nothing Then OnFirstPlay.Invoke(Me, State.MediaItem)
            End If

        End If
    End Sub

#End Region

#End Region

#Region "Playlist properties"
    ''' <summary>Indicates whether the items in the List are in HookMode</summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides ReadOnly Property ListHookMode As Boolean
        Get
            If _ListPlayer Is Nothing OrElse _ListPlayer.MediaList Is Nothing Then Return False
            Return _ListPlayer.MediaList.HookMode
        End Get
    End Property
#End Region

#Region "Player functions"
    Public Sub New()
        State = New MediaPlayerState
    End Sub

    ''' <summary>
    ''' Add a volumechange curve to afect the current volume level
    ''' </summary>
    ''' <param name="change"></param>
    ''' <returns>False if an error occurred</returns>
    Public Overrides Async Function AddOrUpdateVolumeChangeAsync(change As VolumeChange) As Task(Of Boolean)
        ' Volume changes are not supported in list mode. The await completes at once and False
        ' reports that nothing was done.
        If _ListMode Then
            'Not currently possible
            Await Task.CompletedTask
            Return False
        Else
            Return _SinglePlayer.AddVolumeChange(change)
        End If
    End Function

    ''' <summary>
    ''' Remove a volume change
    ''' </summary>
    ''' <param name="changeReference"></param>
    ''' <returns></returns>
    Public Overrides Async Function RemoveVolumeChangeAsync(changeReference As MediaPlayerState.VolumeChangeReasonEnum) As Task(Of Boolean)
        If _ListMode Then
            'Not currently possible
            Await Task.CompletedTask
            Return False
        Else
            Return _SinglePlayer.RemoveVolumeChange(changeReference)
        End If
    End Function

    ''' <summary>Returns a list of current VolumeChange References</summary>
    ''' <returns></returns>
    Public Overrides Async Function GetVolumeChangeReferencesAsync() As Task(Of List(Of Integer))
        If _ListMode Then
            'Not currently possible
            Await Task.CompletedTask
            Return Nothing
        Else
            Return _SinglePlayer.GetVolumeChangeReferences
        End If
    End Function

    ''' <summary>Returns a list of current VolumeChanges</summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Async Function GetVolumeChangesAsync() As Task(Of List(Of SmoothStream6.VolumeChange))
        If _ListMode Then
            'Not currently possible
            Await Task.CompletedTask
            Return Nothing
        Else
            Return _SinglePlayer.GetVolumeChanges
        End If
    End Function

    ''' <summary>Sets up fading up/down from the current volume level</summary>
    ''' <param name="startTime">Time on player timeline to start fading - if playmode is playsegment then the fade times will be converted to actual times based on the current media segment</param>
    ''' <param name="duration">Duration over which to use fade</param>
    ''' <param name="notifyVolume">Optional value to notify when on the way to this volume level</param>
    ''' <param name="changeReference">The reference for the change - if changing fade it should match the ChangeReference of the previous fade</param>
    ''' <returns>False if an error occurred</returns>
    ''' <remarks></remarks>
    Public Overrides Async Function FadeAsync(startTime As TimeSpan, duration As TimeSpan, notifyVolume As Single, changeReference As VolumeChangeReasonEnum) As Task(Of Boolean)
        ' Status 0 means nothing is loaded. A locked player is also refused.
        If _State.Status = StatusEnum.Locked OrElse _State.Status = 0 Then Return False
        'Check time is possible
        If startTime > _State.MediaItem.MediaLength.End Then startTime = _State.MediaItem.MediaLength.End
        'Set the flag so we know when to close the player for fade out close
        IsFadeOutClosing = False
        IsFadeOutClosingNotified = False
        ' This always fades from the current volume to 0. The notify threshold is held in
        ' FadingOutNotifyLevel rather than in the change, whose NotifyVolume is -1.
        Dim newVolChange = New VolumeChange(changeReference, startTime, duration, CurrentVolume, 0.0F) With {.NotifyVolume = -1.0F, .RemoveWhenComplete = True, .SetVolumePermanently = True}

        FadingOutNotifyLevel = notifyVolume
        'Set this flag early so any operations which close the player can pick it up
        'e.g Cued event handler
        IsFadeOutClosing = (changeReference = VolumeChangeReasonEnum.FadeOutClose)

        Return Await AddOrUpdateVolumeChangeAsync(newVolChange)

    End Function

    ''' <summary>Sets up fading from the current volume level to the specified value</summary>
    ''' <param name="startTime">Time on player timeline to start fading - if playmode is playsegment then the fade times will be converted to actual times based on the current media segment</param>
    ''' <param name="duration">Duration over which to fade</param>
    ''' <param name="toVolume">New volume to fade to</param>
    ''' <param name="changeReference">The reference for the change - if changing fade it should match the ChangeReference of the previous fade</param>
    ''' <returns>False if an error occurred</returns>
    ''' <remarks></remarks>
    Public Overrides Async Function FadeToAsync(startTime As TimeSpan, duration As TimeSpan, toVolume As Single, changeReference As VolumeChangeReasonEnum) As Task(Of Boolean)
        If _State.Status = StatusEnum.Locked OrElse _State.Status = 0 Then Return False
        'Check time is possible
        If startTime > _State.MediaItem.MediaLength.End Then startTime = _State.MediaItem.MediaLength.End
        ' The target volume is clamped to 0–100, so 120 fades to 100 and -5 fades to 0.
        Dim newVolChange As New VolumeChange(changeReference, startTime, duration, CurrentVolume, ModGeneral.ToRange(toVolume, 0.0F, 100.0F)) With {.NotifyVolume = -1.0F, .RemoveWhenComplete = True, .SetVolumePermanently = True}
        Return Await AddOrUpdateVolumeChangeAsync(newVolChange)
    End Function

    ''' <summary>Adds a notification timing for a player event</summary>
    ''' <param name="position">The AudioPlayer3.PositionNotification object to add</param>
    ''' <returns></returns>
    Public Overrides Async Function AddPositionNotificationAsync(position As AudioPlayer.PositionNotification) As Task(Of Boolean)
        If _ListMode Then
            Await Task.CompletedTask
            Return False
        Else
            Return _SinglePlayer.AddPositionNotification(position)
        End If
    End Function

    ''' <summary>Removes a notification timing for a player event</summary>
    ''' <param name="notifyReference">The Reference of the PositionNotification object to remove</param>
    ''' <returns></returns>
    Public Overrides Async Function RemovePositionNotificationAsync(notifyReference As Long, userData As Long) As Task(Of Boolean)
        If _ListMode Then
            Await Task.CompletedTask
            Return False
        Else
            Return _SinglePlayer.RemovePositionNotification(notifyReference, userData)
        End If
    End Function

    ''' <summary>Closes the currently loaded item</summary>
    '''<param name="actionSource">Source of the request to close</param>
    Public Overrides Async Function CloseAsync(Optional actionSource As PlayerEventArgs.ActionSourceEnum = PlayerEventArgs.ActionSourceEnum.System) As Task(Of Boolean)
        If _ListMode Then
            If _ListPlayer IsNot Nothing Then
                Return Await _ListPlayer.StopListAsync(MediaListPlayer.CloseItemLevelEnum.CloseAll, actionSource)
            End If
            Return False
        Else
            If _SinglePlayer IsNot Nothing Then
                Return Await _SinglePlayer.CloseAsync(True, actionSource)
            End If
            Return False
        End If
    End Function

    Private Overloads Async Function CueItemAsync(newMediaItem As MediaItem, params As ItemParams, raiseEvents As Boolean) As Task(Of Boolean)
        Dim debugmethodname As String = $"playerReference:{_Reference}"
        BRDebug.EnterMethod(debugmethodname)
        If Not CheckCanProceed(newMediaItem) Then
            debugmethodname = "Failed CheckCanProceed"
            BRDebug.ExitMethod(debugmethodname)
            Return False
        End If
        debugmethodname = "MediaItem to cue:" & newMediaItem.ToString
        BRDebug.Append(debugmethodname)
        If params Is Nothing Then params = New ItemParams

        'Set the startvolume to the defaultvolume if it has not been set.
        If params.StartVolume < 0 Then params.StartVolume = _DefaultVolume

        ' The forced play rate is applied only to items without loops. Items with loops keep the
        ' rate given in params.
        If Not newMediaItem.HasLoops Then
            ' Check here for play rate, as if we are not looping we can change the play rate
            Dim playratePercent As Integer = BRRegistry.ReadDWord(BRRegistry.HiveConstants.HKey_Local_Machine, "SOFTWARE\GaldeLio\Profiles\(Shared)\Myriad v6\Playout", "ForcePlayRatePercent", 0)
            If playratePercent <> 0 Then
                ' VB "/" is floating-point division, so a registry value of 105 gives a play rate
                ' of 1.05 and 95 gives 0.95. A value of 0 or a missing key leaves the caller's
                ' rate unchanged.
                params.PlayRate = playratePercent / 100
            End If
        End If

        ' The media location is resolved before the same-item comparison and the preview event, so
        ' both see the final location.
        If ResolveMediaLocationAsync IsNot Nothing Then Await ResolveMediaLocationAsync.Invoke(Me, newMediaItem)
        Dim args As New MediaPlayerState.PlayerEventArgs(MediaPlayerState.PlayerEventArgs.ActionEnum.Cued, newMediaItem, MediaPlayerState.PlayModeEnum.PlayAll, params.ActionSource)
        With args
            .PlayMediaSource = params.PlayMediaSource
            .LogReference = params.LogReference
            .ExtSchedulerReference = params.SchedulerReference
        End With
        If raiseEvents = True Then
            TriggerPreviewActionEvent(Me, args)
            ' A preview handler vetoes the cue by marking the args Handled. The cue then returns
            ' False without changing anything.
            If args.Handled Then
                debugmethodname = "EventArgs returned as handled"
                BRDebug.ExitMethod(debugmethodname)
                Return False
            End If
        End If

        'If the item currently loaded then cue it filtered by whether the timed loops are enabled
        If _State.Status <> 0 AndAlso _State.MediaItem IsNot Nothing Then
            'If the player currently has a complete item loaded check that it matches - we compare content ids or the Media Locations (not media id as we don't want to match different liveaudio items)
            If IsSameMediaId(newMediaItem.MediaId, 0, newMediaItem.MediaLocation) Then
                If _State.Status = StatusEnum.Playing Then Await PauseAsync(MediaPlayerState.PlayerEventArgs.ActionSourceEnum.System)
                _State.PlayMode = PlayModeEnum.PlayAll
                _State.MediaSegmentToPlay = Nothing
                MediaSegmentType = SegmentTypeEnum.None
                ' SeekPositionAsync is relative to MediaLength.Start, so zero means the item's own
                ' start rather than timeline zero.
                If _State.PlayedTimeActual > TimeSpan.Zero Then
                    Await SeekPositionAsync(TimeSpan.Zero, params.ActionSource)
                    args.Handled = True
                    If raiseEvents Then
                        TriggerItemCuedEvent(New ItemCuedEventArgs(Me))
                        TriggerActionEvent(Me, args)
                    End If
                    debugmethodname = "Seek back to zero success"
                    BRDebug.ExitMethod(debugmethodname)
                    Return True
                Else
                    If Await _SinglePlayer.ReCueAsync(params.ActionSource) Then
                        args.Handled = True
                        If raiseEvents Then
                            TriggerItemCuedEvent(New ItemCuedEventArgs(Me))
                            TriggerActionEvent(Me, args)
                        End If
                        debugmethodname = "ReCue success"
                        BRDebug.ExitMethod(debugmethodname)
                        Return True
                    Else
                        debugmethodname = "ReCue failed"
                        BRDebug.ExitMethod(debugmethodname)
                        Return False
                    End If

                End If
                'Item is not already loaded so close the other item
            Else


                'Close the loaded item
                Dim prevPreviewMode As Boolean = PreviewMode
                If Not Await CloseAsync(MediaPlayerState.PlayerEventArgs.ActionSourceEnum.System) Then
                    debugmethodname = "Failed to close previous item"
                    BRDebug.ExitMethod(debugmethodname)
                    Return False
                End If

                'Retain the previous previewmode
                If prevPreviewMode Then PreviewMode = prevPreviewMode
            End If

        End If
        'Either the player is unloaded or a different item has been unloaded so now
        'cue the item and ignore loops which are not always

        If newMediaItem.HasLoops Then
            ' Only loops in Always mode are switched on here. Other loops keep whatever
            ' IsEnabledInPlayback they already had.
            For Each [loop] In newMediaItem.Loops.Where(Function(l) l.Mode = MediaLoopTiming.ModeEnum.Always)
                [loop].IsEnabledInPlayback = True
            Next
        End If
        ' The CurrentVolume setter does nothing if no single player exists. When it does run, it
        ' also sets every list sub-player.
        CurrentVolume = params.StartVolume

        ' The references are set before cueing so events raised during the cue carry them. They
        ' are cleared again if the cue fails.
        SetReferences(params.PlayMediaSource, params.LogReference, params.SchedulerReference, 0)

        If Await _SinglePlayer.CueNewItemAsync(newMediaItem, New CueNewItemParams(params.StartVolume, params.PlayRate, params.PreservePitch), params.ActionSource) Then
            _State.MediaItem = newMediaItem
            _State.PlayRate = params.PlayRate
            _State.PreservePitch = params.PreservePitch
            _State.MediaEndReached = False
            args.Handled = True
            ' The active loop is the earliest enabled loop by start time, or Nothing when no loop
            ' is enabled.
            _State.ActiveLoop = newMediaItem.Loops.Where(Function(l) l.IsEnabledInPlayback = True).OrderBy(Function(t) t.Start).Select(Function(l) l).FirstOrDefault
            If raiseEvents Then
                TriggerItemCuedEvent(New ItemCuedEventArgs(Me))
                TriggerActionEvent(Me, args)
            End If
            debugmethodname = "CueItem Success"
            BRDebug.ExitMethod(debugmethodname)
            Return True
        Else
            SetReferences(MediaEngCoreShared.PlayMediaSourceEnum.Unknown, 0, 0, 0)
            debugmethodname = "CueItem Failed"
            BRDebug.ExitMethod(debugmethodname)
            Return False

        End If
    End Function

    ''' <summary>Cues ready to play this mediaitem or facilitates it's HookMode / Play (in LS Studios)</summary>
    Public Overrides Async Function CueItemAsync(newMediaItem As MediaItem, Optional params As ItemParams = Nothing) As Task(Of Boolean)
        Return Await CueItemAsync(newMediaItem, params, True)
    End Function

    ''' <summary>Cues ready to play a particular segment of this mediaitem</summary>
    Public Overrides Async Function CueItemSegmentAsync(newMediaItem As MediaItem, segment As MediaTiming, segmentType As MediaPlayerState.SegmentTypeEnum, Optional params As ItemParams = Nothing) As Task(Of Boolean)
        Dim debugmethodname As String = $"playerReference:{_Reference}"
        BRDebug.EnterMethod(debugmethodname)
        If Not CheckCanProceed(newMediaItem) Then
            debugmethodname = "Can't proceed"
            BRDebug.ExitMethod(debugmethodname)
            Return False
        End If
        ' Zero-length segments are refused before any state is touched.
        If segment.Length = TimeSpan.Zero Then
            debugmethodname = "segment length is zero"
            BRDebug.ExitMethod(debugmethodname)
            Return False
        End If
        If params Is Nothing Then params = New ItemParams
        If params.StartVolume < 0 Then params.StartVolume = _DefaultVolume
        If Not newMediaItem.HasLoops Then
            ' Check here for play rate, as if we are not looping we can change the play rate
            Dim playratePercent As Integer = BRRegistry.ReadDWord(BRRegistry.HiveConstants.HKey_Local_Machine, "SOFTWARE\GaldeLio\Profiles\(Shared)\Myriad v6\Playout", "ForcePlayRatePercent", 0)
            If playratePercent <> 0 Then
                params.PlayRate = playratePercent / 100
            End If
        End If
        Dim localMediaItem As MediaItem = newMediaItem
        ' A segment starting after the end of the media is refused.
        If segment.Start > localMediaItem.MediaLength.End Then
            debugmethodname = "Segment start is after media end"
            BRDebug.ExitMethod(debugmethodname)
            Return False
        End If
        If ResolveMediaLocationAsync IsNot Nothing Then Await ResolveMediaLocationAsync.Invoke(Me, newMediaItem)

        Dim args As New MediaPlayerState.PlayerEventArgs(MediaPlayerState.PlayerEventArgs.ActionEnum.Cued, newMediaItem, MediaPlayerState.PlayModeEnum.PlaySegment, params.ActionSource)
        With args
            .PlayMediaSource = params.PlayMediaSource
            .LogReference = params.LogReference
            .ExtSchedulerReference = params.SchedulerReference
        End With
        ' Unlike the inner cue, this preview is always raised.
        TriggerPreviewActionEvent(Me, args)
        If args.Handled Then
            debugmethodname = "Cancelled"
            BRDebug.ExitMethod(debugmethodname)
            Return False
        End If
        'If we are not currently loaded - the close the old item
        If _State.Status > 0 Then
            'Check whether we are already playing the relevant item
            If IsSameMediaId(localMediaItem.MediaId, 0, newMediaItem.MediaLocation) Then
                'If so just jump to the segment unless this is part of a listplayer

                If _State.Status = StatusEnum.Playing Then Await PauseAsync(MediaPlayerState.PlayerEventArgs.ActionSourceEnum.System)
                _State.MediaSegmentToPlay = segment
                _State.PlayMode = PlayModeEnum.PlaySegment
                MediaSegmentType = segmentType
                TriggerItemCuedEvent(New ItemCuedEventArgs(Me))
                ' In list mode the segment is recorded but no seek is made.
                If _State.PlayedTimeActual <> segment.Start AndAlso Not _ListMode Then
                    Await _SinglePlayer.SeekActualPositionAsync(segment.Start, params.ActionSource)
                End If
                args.Handled = True
                TriggerActionEvent(Me, args)
                debugmethodname = "Successfully cued existing item"
                BRDebug.ExitMethod(debugmethodname)
                Return True
            Else
                'If not just close this item
                If Not Await CloseAsync(MediaPlayerState.PlayerEventArgs.ActionSourceEnum.System) Then
                    debugmethodname = "Failed to close previous item"
                    BRDebug.ExitMethod(debugmethodname)
                    Return False
                End If
            End If
        End If

        'Set the mediasegmenttoplay and cue the new item

        _State.MediaSegmentToPlay = segment
        _State.PlayMode = PlayModeEnum.PlaySegment
        MediaSegmentType = segmentType
        ' With raiseEvents False the inner cue raises no preview, ItemCued or action event.
        ' ItemCued is raised here instead.
        If Await CueItemAsync(newMediaItem, params, False) Then
            TriggerItemCuedEvent(New ItemCuedEventArgs(Me))
            debugmethodname = "Success"
            BRDebug.ExitMethod(debugmethodname)
            Return True
        Else
            'Clear out the mediasegmenttoplay as something went wrong
            _State.MediaSegmentToPlay = Nothing
            _State.PlayMode = PlayModeEnum.PlayAll
            MediaSegmentType = SegmentTypeEnum.None
            debugmethodname = "Failed to cue"
            BRDebug.ExitMethod(debugmethodname)
            Return False
        End If

    End Function

    ''' <summary>Recue the currently loaded audio</summary>
    Public Overrides Async Function ReCueAsync(Optional actionSource As PlayerEventArgs.ActionSourceEnum = MediaPlayerState.PlayerEventArgs.ActionSourceEnum.System) As Task(Of Boolean)
        ' A recue in list mode recues the whole list at the list player's current play rate.
        If Not CheckCanProceed(_State.MediaItem) OrElse _State.Status <= 0 Then Return False
        If _ListMode Then
            Return Await _ListPlayer.CueListAsync(_ListPlayer.PlayRate, actionSource)
        Else
            Return Await _SinglePlayer.ReCueAsync(actionSource)
        End If
    End Function

    ''' <summary>Play this mediaitem</summary>
    Public Overrides Async Function PlayItemAsync(newMediaItem As MediaItem, Optional params As ItemParams = Nothing) As Task(Of Boolean)
        Dim debugmethodname As String = $"playerReference:{_Reference}"
        BRDebug.EnterMethod(debugmethodname)

        If Not CheckCanProceed(newMediaItem) Then
            debugmethodname = "Can't proceed"
            BRDebug.ExitMethod(debugmethodname)
            Return False
        End If

        If params Is Nothing Then params = New ItemParams
        If params.StartVolume < 0 Then params.StartVolume = _DefaultVolume

        Dim args As New MediaPlayerState.PlayerEventArgs(MediaPlayerState.PlayerEventArgs.ActionEnum.Playing, newMediaItem, MediaPlayerState.PlayModeEnum.PlayAll, params.ActionSource)
        With args
            .PlayMediaSource = params.PlayMediaSource
            .LogReference = params.LogReference
            .ExtSchedulerReference = params.SchedulerReference
        End With

        TriggerPreviewActionEvent(Me, args)
        If args.Handled Then
            debugmethodname = "Cancelled"
            BRDebug.ExitMethod(debugmethodname)
            Return False
        End If

        'If the current player contains the item to be played then just start playing
        Dim localMediaItem As MediaItem = newMediaItem
        If _State.Status > 0 Then

            'If the player currently has a complete item loaded check that it matches - we compare content ids
            If IsSameMediaId(localMediaItem.MediaId, 0) Then
                If Await _SinglePlayer.PlayAsync(params.ActionSource) Then
                    args.Handled = True
                    TriggerActionEvent(Me, args)
                    debugmethodname = "Played existing item"
                    BRDebug.ExitMethod(debugmethodname)
                    Return True
                Else
                    debugmethodname = "Failed to play existing item"
                    BRDebug.ExitMethod(debugmethodname)
                    Return False
                End If
            End If

            'Item is not already loaded so close the other item
            If Not Await CloseAsync(MediaPlayerState.PlayerEventArgs.ActionSourceEnum.System) Then
                'Something went wrong so return an error
                debugmethodname = "Failed to close existing item"
                BRDebug.ExitMethod(debugmethodname)
                Return False
            End If
        End If

        'If the chosen item is not already cued, then cue it
        If Await CueItemAsync(newMediaItem, params) Then
            'Play the cued item
            If Await _SinglePlayer.PlayAsync(params.ActionSource) Then
                args.Handled = True
                TriggerActionEvent(Me, args)
                debugmethodname = "Successfully played"
                BRDebug.ExitMethod(debugmethodname)
                Return True
            Else
                debugmethodname = "Failed to play"
                BRDebug.ExitMethod(debugmethodname)
                Return False
            End If
        Else
            debugmethodname = "Failed to cue item"
            BRDebug.ExitMethod(debugmethodname)
            Return False
        End If
    End Function

    ''' <summary>Play the currently cued audio - also signifies that the audio is not in hookmode</summary>
    Public Overrides Async Function PlayAsync(Optional actionSource As PlayerEventArgs.ActionSourceEnum = PlayerEventArgs.ActionSourceEnum.System) As Task(Of Boolean)
        If _ListMode Then
            If Not Await _ListPlayer.PlayListAsync(actionSource) Then Return False
        Else
            If Not Await _SinglePlayer.PlayAsync(actionSource) Then Return False
        End If
        Return True
    End Function

    ''' <summary>Play a particular segment of this mediaitem</summary>
    Public Overrides Async Function PlayItemSegmentAsync(newMediaItem As MediaItem, segment As MediaTiming, segmentType As MediaPlayerState.SegmentTypeEnum, Optional params As ItemParams = Nothing) As Task(Of Boolean)

        Dim debugmethodname As String = $"playerReference:{_Reference}"
        BRDebug.EnterMethod(debugmethodname)
        If Not CheckCanProceed(newMediaItem) Then
            debugmethodname = "Can't proceed"
            BRDebug.ExitMethod(debugmethodname)
            Return False
        End If
        If segment.Length = TimeSpan.Zero Then
            debugmethodname = "segment length is zero"
            BRDebug.ExitMethod(debugmethodname)
            Return False
        End If
        If params Is Nothing Then params = New ItemParams
        If params.StartVolume < 0 Then params.StartVolume = _DefaultVolume
        Dim localMediaItem As MediaItem = newMediaItem
        If segment.Start > localMediaItem.MediaLength.End Then
            debugmethodname = "Segment start is after media end"
            BRDebug.ExitMethod(debugmethodname)
            Return False
        End If

        Dim args As New MediaPlayerState.PlayerEventArgs(MediaPlayerState.PlayerEventArgs.ActionEnum.Playing, newMediaItem, MediaPlayerState.PlayModeEnum.PlaySegment, params.ActionSource)
        With args
            .PlayMediaSource = params.PlayMediaSource
            .LogReference = params.LogReference
            .ExtSchedulerReference = params.SchedulerReference
        End With
        TriggerPreviewActionEvent(Me, args)
        If args.Handled Then
            debugmethodname = "Cancelled"
            BRDebug.ExitMethod(debugmethodname)
            Return False
        End If
        'If we are not currently loaded - the close the old item

        If _State.Status > 0 Then
            'Check whether we are already playing the relevant item
            If IsSameMediaId(localMediaItem.MediaId, 0) Then
                'If so just jump to the segment
                If _State.Status = StatusEnum.Playing Then Await _SinglePlayer.PauseAsync(MediaPlayerState.PlayerEventArgs.ActionSourceEnum.System)
                _State.MediaSegmentToPlay = segment
                _State.PlayMode = PlayModeEnum.PlaySegment
                MediaSegmentType = segmentType
                ' A seek back is made only when the position is past the segment start. A position
                ' before the start is left as it is.
                If _State.PlayedTimeActual > segment.Start Then
                    Await _SinglePlayer.SeekActualPositionAsync(segment.Start, MediaPlayerState.PlayerEventArgs.ActionSourceEnum.System)
                End If
                If Await _SinglePlayer.PlayAsync(params.ActionSource) Then
                    args.Handled = True
                    TriggerActionEvent(Me, args)
                    debugmethodname = "Successfully played existing item"
                    BRDebug.ExitMethod(debugmethodname)
                    Return True
                Else
                    debugmethodname = "Failed to play existing item"
                    BRDebug.ExitMethod(debugmethodname)
                    Return False
                End If
                'Item is not already loaded so close the other item
            Else
                'Close the loaded item
                If Not Await CloseAsync(MediaPlayerState.PlayerEventArgs.ActionSourceEnum.System) Then
                    'Something went wrong so return an error
                    debugmethodname = "Failed to close existing item"
                    BRDebug.ExitMethod(debugmethodname)
                    Return False
                End If
            End If
        End If

        'If the chosen item is not already cued, then cue it
        If Await CueItemSegmentAsync(newMediaItem, segment, segmentType, params) Then
            'play the cued item
            If Await _SinglePlayer.PlayAsync(params.ActionSource) Then
                args.Handled = True
                TriggerActionEvent(Me, args)
                debugmethodname = "Successfully played"
                BRDebug.ExitMethod(debugmethodname)
                Return True
            Else
                debugmethodname = "Failed to play"
                BRDebug.ExitMethod(debugmethodname)
                Return False
            End If
        Else
            debugmethodname = "Failed to cue"
            BRDebug.ExitMethod(debugmethodname)
            Return False
        End If
    End Function

    ''' <summary>Pauses the currently cued audio</summary>
    Public Overrides Async Function PauseAsync(Optional actionSource As PlayerEventArgs.ActionSourceEnum = PlayerEventArgs.ActionSourceEnum.System) As Task(Of Boolean)
        If _ListMode Then
            Return Await _ListPlayer.PausePlaybackAsync(actionSource)
        Else
            Return Await _SinglePlayer.PauseAsync(actionSource)
        End If
    End Function

    ''' <summary>Seeks to position specified on player timeline</summary>
    ''' <param name="newPosition"></param>
    Public Overrides Async Function SeekActualPositionAsync(newPosition As TimeSpan, Optional actionSource As PlayerEventArgs.ActionSourceEnum = PlayerEventArgs.ActionSourceEnum.System) As Task(Of Boolean)
        If Not CheckCanProceed(_State.MediaItem) OrElse _State.Status <= 0 OrElse _ListMode Then Return False
        Return Await _SinglePlayer.SeekActualPositionAsync(newPosition, actionSource)
    End Function

    ''' <summary>Seeks to Position - i.e. the position relative to start of the item</summary>
    ''' <param name="newPosition"></param>
    ''' <param name="actionSource"></param>
    ''' <returns></returns>
    Public Overrides Async Function SeekPositionAsync(newPosition As TimeSpan, Optional actionSource As PlayerEventArgs.ActionSourceEnum = PlayerEventArgs.ActionSourceEnum.System) As Task(Of Boolean)
        If Not CheckCanProceed(_State.MediaItem) OrElse _State.Status <= 0 Then Return False
        ' The position is relative to the start of the item. With MediaLength.Start at 2 s, a
        ' request for 10 s seeks to 12 s on the player timeline.
        Return Await SeekActualPositionAsync(_State.MediaItem.MediaLength.Start + newPosition, actionSource)
    End Function
    ''' <summary>Seeks to percentage of the total media length - relative to player timeline</summary>
    ''' <param name="seekPercentage"></param>
    Public Overrides Async Function SeekActualPercentAsync(seekPercentage As Double, Optional actionSource As PlayerEventArgs.ActionSourceEnum = PlayerEventArgs.ActionSourceEnum.System) As Task(Of Boolean)
        Dim newPosition As TimeSpan = TimeSpan.Zero
        With _State
            If Not CheckCanProceed(.MediaItem) OrElse .Status <= 0 Then Return False
            If .PlayMode = PlayModeEnum.PlayAll Then
                ' In PlayAll mode the percentage is of TotalLength, measured from timeline zero. A
                ' 200 s item at 25% seeks to 50 s. Values outside 0 to 100 are clamped.
                newPosition = TimeSpan.FromSeconds(.MediaItem.TotalLength.TotalSeconds * (ModGeneral.ToRange(seekPercentage, 0, 100) / 100))
            Else
                newPosition = .MediaSegmentToPlay.Start + TimeSpan.FromSeconds(.MediaSegmentToPlay.Length.TotalSeconds * (ModGeneral.ToRange(seekPercentage, 0, 100) / 100))
            End If
        End With
        ' Seeks are refused in list mode, but only after the position has been worked out.
        If _ListMode Then
            Return False
        Else
            Return Await _SinglePlayer.SeekActualPositionAsync(newPosition, actionSource)
        End If

    End Function

    ''' <summary>Seeks to percentage relative to the the total length of the mediaitem</summary>
    ''' <param name="seekPercentage"></param>
    ''' <param name="actionSource"></param>
    ''' <returns></returns>
    Public Overrides Async Function SeekPercentAsync(seekPercentage As Double, Optional actionSource As PlayerEventArgs.ActionSourceEnum = PlayerEventArgs.ActionSourceEnum.System) As Task(Of Boolean)
        Dim newPosition As TimeSpan = TimeSpan.Zero
        With _State
            If Not CheckCanProceed(.MediaItem) OrElse .Status <= 0 Then Return False
            If .PlayMode = PlayModeEnum.PlayAll Then
                ' This is measured from MediaLength.Start over MediaLength.Length. With a start of
                ' 5 s and a length of 200 s, 50% seeks to 105 s.
                newPosition = .MediaItem.MediaLength.Start + TimeSpan.FromSeconds(.MediaItem.MediaLength.Length.TotalSeconds * (ModGeneral.ToRange(seekPercentage, 0, 100) / 100))
            Else
                ' In segment mode both percent seeks are measured within the cued segment.
                newPosition = .MediaSegmentToPlay.Start + TimeSpan.FromSeconds(.MediaSegmentToPlay.Length.TotalSeconds * (ModGeneral.ToRange(seekPercentage, 0, 100) / 100))
            End If
        End With
        If _ListMode Then
            Return False
        Else
            Return Await _SinglePlayer.SeekActualPositionAsync(newPosition, actionSource)
        End If

    End Function

    ''' <summary>Mainly used for Hooked audio - seek to a specified position with a mediaitem, and make that the current item without impacting the actual loaded mediaitem</summary>
    ''' <param name="newMediaItem"></param>
    ''' <param name="newPosition"></param>
    ''' <param name="params"></param>
    ''' <returns></returns>
    Public Overrides Async Function SeekItemAsync(newMediaItem As MediaItem, newPosition As TimeSpan, Optional params As ItemParams = Nothing) As Task(Of Boolean)
        If Not CheckCanProceed(newMediaItem) Then Return False

        If params Is Nothing Then params = New ItemParams
        If params.StartVolume < 0 Then params.StartVolume = _DefaultVolume

        'If the current player contains the item to be played then just start playing
        Dim localMediaItem As MediaItem = newMediaItem
        'If the player currently has a complete item loaded check that it matches - we compare content ids
        If _State.Status > 0 Then
            If IsSameMediaId(localMediaItem.MediaId, 0) Then
                If _ListMode Then Return False
                Return Await _SinglePlayer.SeekActualPositionAsync(localMediaItem.MediaLength.Start + newPosition, params.ActionSource)
            Else
                'Item is not already loaded so close the other item
                If Not Await CloseAsync(MediaPlayerState.PlayerEventArgs.ActionSourceEnum.System) Then
                    'Something went wrong so return an error
                    Return False
                End If
            End If
        End If

        'If the chosen item is not already cued, then cue it
        If Await CueItemAsync(newMediaItem, params) Then
            'Play the cued item
            If _ListMode Then Return False
            Return Await _SinglePlayer.SeekActualPositionAsync(localMediaItem.MediaLength.Start + newPosition, params.ActionSource)

        Else
            Return False
        End If

    End Function

    ''' <summary>Terminate the player as it will not be used any more</summary>
    Public Overrides Async Function TerminatePlayerAsync() As Task
        Dim debugmethodname As String = $"playerReference:{_Reference}"
        BRDebug.EnterMethod(debugmethodname)
        If _SinglePlayer IsNot Nothing Then
            ' Only a loaded player that is not locked is closed before it is terminated.
            If _SinglePlayer.State.Status <> 0 AndAlso _SinglePlayer.State.Status <> StatusEnum.Locked Then
                Await _SinglePlayer.CloseAsync(True, MediaPlayerState.PlayerEventArgs.ActionSourceEnum.System)
            End If
            _SinglePlayer.TerminatePlayer()
            ' Setting the WithEvents field to Nothing detaches its event handlers.
            _SinglePlayer = Nothing
        End If

        If _ListPlayer IsNot Nothing Then
            With _ListPlayer
                ' The list is stopped before its sub-players are terminated.
                Await .StopListAsync(MediaListPlayer.CloseItemLevelEnum.CloseAll, MediaPlayerState.PlayerEventArgs.ActionSourceEnum.System)
                If .MediaPlayers IsNot Nothing Then
                    For Each p In _ListPlayer.MediaPlayers.Players.Values()
                        Await p.TerminatePlayerAsync()
                    Next
                    .MediaPlayers = Nothing
                End If
            End With
            _ListPlayer = Nothing
        End If

        BRDebug.ExitMethod()
    End Function

#Region "ListPlayer handling"

    ''' <summary> Setup all configured play outputs and prepare for playback of list </summary>
    ''' <param name="mediaList"></param>
    ''' <param name="params"></param>
    ''' <returns></returns>
    Public Overrides Async Function CueListAsync(mediaList As MediaList, Optional params As ItemParams = Nothing) As Task(Of Boolean)
        BRDebug.EnterMethod2(DebugMode.Normal, $"playerReference:{_Reference}")
        If mediaList Is Nothing Then
            BRDebug.ExitMethod2(DebugMode.Normal, "No MediaList")
            Return False
        End If
        If mediaList.Items.Count = 0 Then
            BRDebug.ExitMethod2(DebugMode.Normal, "Empty MediaList")
            Return False
        End If

        If ResolveMediaLocationAsync IsNot Nothing Then
            For Each mi In mediaList.Items
                Await ResolveMediaLocationAsync.Invoke(Me, mi.MediaItem)
            Next

        End If
        Dim prevPreviewMode As Boolean = PreviewMode
        BRDebug.Append($"Medialist: '{mediaList.ToString}'")
        ' A loaded single item is closed before the list takes over.
        If _State.Status <> 0 Then
            Await _SinglePlayer.CloseAsync(True, MediaPlayerState.PlayerEventArgs.ActionSourceEnum.System)

        End If
        ' The close above runs the Closed handler, which can reset PreviewMode. A preview mode
        ' that was True before the close is put back here.
        If prevPreviewMode = True Then PreviewMode = prevPreviewMode

        If params Is Nothing Then params = New ItemParams

        'Set the startvolume to the defaultvolume if it has not been set.
        If params.StartVolume < 0 Then params.StartVolume = _DefaultVolume

        ' For lists the forced play rate applies whatever loops the items contain.
        Dim playratePercent As Integer = BRRegistry.ReadDWord(BRRegistry.HiveConstants.HKey_Local_Machine, "SOFTWARE\GaldeLio\Profiles\(Shared)\Myriad v6\Playout", "ForcePlayRatePercent", 0)
        If playratePercent <> 0 Then
            params.PlayRate = playratePercent / 100
        End If

        'Init the player internals if required
        If _ListPlayer Is Nothing Then InitialiseListPlayer(_ReportErrors)

        _ListPlayer.MediaList = mediaList
        ' ListMode is set before the list is cued so that the list player's events pass this
        ' player's list-mode filters.
        ListMode = True

        With mediaList
            ' While a list is loaded, the state holds the list's summary item rather than an
            ' individual item.
            _State.MediaItem = .SummaryMediaItem
            _State.PlayRate = params.PlayRate
            _State.PreservePitch = params.PreservePitch
            _State.MediaEndReached = False
        End With
        CurrentVolume = params.StartVolume

        SetReferences(params.PlayMediaSource, params.LogReference, params.SchedulerReference, 0)

        If Await _ListPlayer.CueListAsync(params.PlayRate, MediaPlayerState.PlayerEventArgs.ActionSourceEnum.System) Then
            TriggerItemCuedEvent(New ItemCuedEventArgs(Me))
            BRDebug.ExitMethod2(DebugMode.Normal, "Success")
            Return True
        Else
            SetReferences(MediaEngCoreShared.PlayMediaSourceEnum.Unknown, 0, 0, 0)
            BRDebug.ExitMethod2(DebugMode.Normal, "Failed")
            Return False
        End If

    End Function

    ''' <summary>Remove all items from the playlist</summary>
    ''' <remarks></remarks>
    Public Overrides Async Function ListClearItemsAsync() As Task
        Dim debugmethodname As String = $"playerReference:{_Reference}"
        BRDebug.EnterMethod(debugmethodname)
        ' ClearItems needs a list player, so one is created if none exists yet.
        If _ListPlayer Is Nothing Then InitialiseListPlayer(_ReportErrors)
        Await _ListPlayer.StopListAsync(MediaListPlayer.CloseItemLevelEnum.CloseAll, MediaPlayerState.PlayerEventArgs.ActionSourceEnum.System)
        _ListPlayer.MediaList.ClearItems()
        debugmethodname = "PlayerReference = " & Reference
        BRDebug.ExitMethod(debugmethodname)
    End Function

    ''' <summary>Play the next list item</summary>
    Public Overrides Async Function PlayNextListItemAsync(fadeOutPreviousDuration As TimeSpan) As Task(Of Boolean)
        ' Returns False unless the list player exists and is playing.
        If _ListPlayer Is Nothing OrElse Not _ListPlayer.State.IsPlaying Then Return False
        'Returns False if a problem
        Return Await _ListPlayer.PlayNextItemAsync(fadeOutPreviousDuration)
    End Function
#End Region

    ''' <summary>Complete the playing of the active loop</summary>
    Public Overrides Async Function CompleteActiveLoopAsync(jumpToLoopEnd As Boolean) As Task(Of Boolean)
        If _State.Status <= 0 OrElse _ListMode Then Return False
        'Returns False if a problem
        Return Await _SinglePlayer.CompleteActiveLoopAsync(jumpToLoopEnd)
    End Function

    Public Overrides Async Function MuteOutputAsync(fadeDuration As TimeSpan) As Task(Of Boolean)
        ' Cancelling the previous source stops any mute or unmute ramp still running, so only the
        ' latest request drives the scale factor. The cancelled call returns False.
        _MutingChangeActiveCts?.Cancel()
        _MutingChangeActiveCts = New CancellationTokenSource
        Dim localToken As CancellationToken = _MutingChangeActiveCts.Token
        PlayerIsMuted = True
        If fadeDuration > TimeSpan.Zero Then
            Try
                Dim endTime As DateTime = Date.UtcNow.Add(fadeDuration)
                Do Until localToken.IsCancellationRequested Or Date.UtcNow > endTime
                    Dim timeRemaining As TimeSpan = (endTime - Date.UtcNow)
                    ' The factor falls linearly from 1 to 0 over the fade. With a 2000 ms fade and
                    ' 500 ms remaining it is 500 / 2000 = 0.25.
                    Dim currentScaleFactor As Double = timeRemaining.TotalMilliseconds / fadeDuration.TotalMilliseconds
                    If currentScaleFactor < 0 Then currentScaleFactor = 0
                    If currentScaleFactor > 1 Then currentScaleFactor = 1
                    ' The factor is only ever lowered here, so muting a player that is already
                    ' partly faded never raises its level on the way down.
                    If _SinglePlayer.VolumeScaleFactorOverride > currentScaleFactor Then
                        _SinglePlayer.VolumeScaleFactorOverride = currentScaleFactor
                        If _ListPlayer IsNot Nothing Then _ListPlayer.VolumeScaleFactorOverride = currentScaleFactor
                    End If
                    ' The ramp updates every 50 ms. Cancelling the token ends the delay with
                    ' TaskCanceledException, which is caught below.
                    Await Task.Delay(50, localToken)
                Loop
            Catch ex As TaskCanceledException
                'OK to ignore
            Catch ex As Exception
            End Try
        End If
        ' The final snap to fully muted is skipped when a newer mute or unmute has taken over, so
        ' it does not overwrite that call's level.
        If Not localToken.IsCancellationRequested Then
            _SinglePlayer.VolumeScaleFactorOverride = 0
            If _ListPlayer IsNot Nothing Then _ListPlayer.VolumeScaleFactorOverride = 0
        End If
        Return Not localToken.IsCancellationRequested
    End Function

    Public Overrides Async Function UnMuteOutputAsync(fadeDuration As TimeSpan) As Task(Of Boolean)
        _MutingChangeActiveCts?.Cancel()
        _MutingChangeActiveCts = New CancellationTokenSource
        Dim localToken As CancellationToken = _MutingChangeActiveCts.Token
        ' PlayerIsMuted changes, and MutingChanged is raised, at the start of the ramp rather than
        ' when it finishes.
        PlayerIsMuted = False
        'Unmute if a fadeduration otherwise instant unmute is 100% 'unmuted' the the fader layers choose the max volume.
        If fadeDuration > TimeSpan.Zero Then
            Try
                Dim endTime As DateTime = Date.UtcNow.Add(fadeDuration)
                Do Until localToken.IsCancellationRequested Or Date.UtcNow > endTime

                    Dim timeRemaining As TimeSpan = (endTime - Date.UtcNow)
                    ' The factor rises linearly from 0 to 1. With a 2000 ms fade and 500 ms
                    ' remaining it is 1 - 500 / 2000 = 0.75.
                    Dim currentScaleFactor As Double = 1 - timeRemaining.TotalMilliseconds / fadeDuration.TotalMilliseconds
                    If currentScaleFactor < 0 Then currentScaleFactor = 0
                    If currentScaleFactor > 1 Then currentScaleFactor = 1
                    ' The factor is only ever raised here, so unmuting never pulls the level below
                    ' where it already is.
                    If _SinglePlayer.VolumeScaleFactorOverride < currentScaleFactor Then
                        _SinglePlayer.VolumeScaleFactorOverride = currentScaleFactor
                        If _ListPlayer IsNot Nothing Then _ListPlayer.VolumeScaleFactorOverride = currentScaleFactor
                    End If
                    Await Task.Delay(50, localToken)
                Loop
            Catch ex As TaskCanceledException
                'OK to ignore
            Catch ex As Exception
            End Try
        End If
        If Not localToken.IsCancellationRequested Then
            ' Without a fade this is the only step, so the unmute is instant. After a completed
            ' ramp it makes sure the factor ends at exactly 1.
            _SinglePlayer.VolumeScaleFactorOverride = 1
            If _ListPlayer IsNot Nothing Then _ListPlayer.VolumeScaleFactorOverride = 1

        End If
        Return Not localToken.IsCancellationRequested
    End Function
#End Region

End Class
