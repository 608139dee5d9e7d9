' Makes a SmoothStream6 AudioPlayer serve as the audio implementation of a single media player.
' Requests from the base class (cue, play, pause, seek, close, volume changes, position
' notifications, loops) become calls on that player, and its events become updates to the shared
' _State plus action, error and notification events. InitialisePlayer must run first to create and
' configure the player; until then most members return False, Nothing, 0 or the default volume,
' and the Do...WorkAsync methods expect the player to exist. Cueing an item opens it with
' parameters built from the item, registers marker notifications, records the item in _State and
' cues it. Volume scale comes from an override when one is set, otherwise from the ducking flag.
Imports GaldeLio.Multimedia6
Imports GaldeLio.Smx6.SmxTypes
Imports GaldeLio.SmoothStream6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.Multimedia6.MultimediaApi
Imports System.Windows


Friend Class MediaPlayerAudio
  Inherits MediaSinglePlayerBase

  ''' <summary>
  ''' Created by InitialisePlayer and cleared by TerminatePlayer; the WithEvents binding routes its
  ''' events to the handlers below for as long as it holds a player.
  ''' </summary>
  Private WithEvents _SmoothPlayer As SmoothStream6.AudioPlayer

  Friend ReadOnly Property SmoothPlayer As SmoothStream6.AudioPlayer
    Get
      Return _SmoothPlayer
    End Get
  End Property

  ''' <summary>
  ''' Nothing means no override, so the ducking flag decides the scale factor.
  ''' </summary>
  Private _VolumeScaleFactorOverride As Double? = Nothing
  Public Overrides Property VolumeScaleFactorOverride As Double?
    Get
      Return _VolumeScaleFactorOverride
    End Get
    Set(value As Double?)
      ' While no override is stored, every assignment, including Nothing, reapplies the scale and
      ' raises the notification; once a value is stored, only a different value does.
      If _VolumeScaleFactorOverride.HasValue = False OrElse _VolumeScaleFactorOverride.Equals(value) = False Then
        _VolumeScaleFactorOverride = value
        ' A zero TimeSpan applies the new scale with no ramp.
        UpdatePlayerVolumeScaleFactor(New TimeSpan)
        NotifyPropertyChanged(NameOf(VolumeScaleFactorOverride))
      End If
    End Set
  End Property

  Private _PlayerIsDucked As Boolean = False
  Public Overrides Property PlayerIsDucked As Boolean
    Get
      Return _PlayerIsDucked
    End Get
    Set(value As Boolean)
      If _PlayerIsDucked.Equals(value) = False Then
        _PlayerIsDucked = value
        NotifyPropertyChanged(NameOf(PlayerIsDucked))
        ' Runs after the field is stored because UpdatePlayerVolumeScaleFactor reads
        ' _PlayerIsDucked; the quarter-second ramp smooths the level change.
        UpdatePlayerVolumeScaleFactor(TimeSpan.FromSeconds(0.25))
        ' The reported factor comes from the ducking flag alone, so while an override is set it
        ' can differ from the factor actually applied.
        Dim newVolumeScaleFactor As Double = If(value = True, DuckedVolumeScaleFactor, 1)
        TriggerActionEvent(New MediaPlayerState.PlayerEventArgs With {.Action = MediaPlayerState.PlayerEventArgs.ActionEnum.DuckingChanged, .NewValue = value, .NewValue2 = newVolumeScaleFactor})
      End If
    End Set
  End Property

  ''' <summary>
  ''' An override wins over ducking; otherwise the factor is DuckedVolumeScaleFactor when ducked and
  ''' 1 when not. Does nothing while no player exists.
  ''' </summary>
  Private Sub UpdatePlayerVolumeScaleFactor(rampSpeed As TimeSpan)
    If VolumeScaleFactorOverride.HasValue Then
      Dim fixedScale As Double = VolumeScaleFactorOverride.Value
      If _SmoothPlayer IsNot Nothing Then
        _SmoothPlayer.SetPlaybackVolumeScaleFactor(fixedScale, rampSpeed, True)
      End If
    Else
      Dim newVolumeScaleFactor As Double = If(_PlayerIsDucked, DuckedVolumeScaleFactor, 1)
      If _SmoothPlayer IsNot Nothing Then
        _SmoothPlayer.SetPlaybackVolumeScaleFactor(newVolumeScaleFactor, rampSpeed, True)
      End If
    End If
  End Sub

#Region "Initialisation/Termination"

  Public Overrides ReadOnly Property PlayerType As MediaContentTypesEnum
    Get
      Return MediaContentTypesEnum.MCTAudio
    End Get
  End Property

  Public Sub New(state As MediaPlayerState)
    MyBase.New(state)
  End Sub

  ''' <summary>
  ''' Initialise the audio player object
  ''' </summary>
  Public Overrides Sub InitialisePlayer(reference As Integer, settings As PlayerSettings, newDefaultVolume As Single, myriadSmoothStreamSettings As MyriadSmoothStreamSettings, reportErrors As Boolean)
    ' Returns without initialising when no SmoothStream settings are given, and ignores repeat
    ' calls until TerminatePlayer clears _Initialised.
    BRDebug.EnterMethod2(DebugMode.Standard, "")
    If myriadSmoothStreamSettings Is Nothing Then
      BRDebug.ExitMethod2(DebugMode.Standard, "No smoothStreamSettings")
      Exit Sub
    End If

    If _Initialised = True Then
      BRDebug.ExitMethod2(DebugMode.Standard, "Already Initialised")
      Exit Sub
    End If

    Me.Reference = reference
    Me.Settings = settings
    Me.DefaultVolume = newDefaultVolume

    ' The reportErrors flag is fixed at construction; SetReportErrors can change it later.
    _SmoothPlayer = New SmoothStream6.AudioPlayer(reportErrors)

    With _SmoothPlayer
      .PlayerReference = reference
      .EngineType = PlayerBase.EngineTypeEnum.AudioBass
      ' The non-short-circuit And calls waveOutGetNumDevs even outside a remote session.
      If SystemParameters.IsRemoteSession = True And MultimediaApi.waveOutGetNumDevs = 1 Then
        'If running Myriad Network Player as a Remote Windows client and client machine only has one audio device
        'When a client is logged into a machine for remote access, Windows changes the device index and uses WaveMapper
        .SetDeviceUid(Nothing, Not reportErrors)
      Else
        .SetDeviceUid(settings.DeviceUid, Not reportErrors)
      End If

      Dim currentGlobalSettings = SmoothStream6.SmoothStreamSettings.Current
      Dim newTotalPlayBufferLengthMS = currentGlobalSettings.TotalPlayBufferLengthMS
      Dim newPlayBufferLengthMS = currentGlobalSettings.PlayBufferLengthMS
      ' A zero global value is treated as unset, so the defaults are 4000 ms total and 250 ms per
      ' buffer.
      If newTotalPlayBufferLengthMS = 0 Then newTotalPlayBufferLengthMS = 4000
      If newPlayBufferLengthMS = 0 Then newPlayBufferLengthMS = 250

      'Update buffer settings according to Myriad buffer setting choice
      Select Case myriadSmoothStreamSettings.BufferSize
        ' With the defaults, Standard gives 250 ms buffers and 4000/250 = 16 buffers, Extended
        ' gives 500 ms and 8000/500 = 16 buffers, and Large gives 1000 ms and 8000/1000 = 8
        ' buffers.
        Case SSBufferSizeEnum.Extended
          'Double everything
          newPlayBufferLengthMS *= 2
          newTotalPlayBufferLengthMS *= 2
        Case SSBufferSizeEnum.Large
          newPlayBufferLengthMS = 1000
          newTotalPlayBufferLengthMS = newPlayBufferLengthMS * 8
        Case SSBufferSizeEnum.Standard
            'Do nothing, use global setting
      End Select

      .WaveBufferLengthms = newPlayBufferLengthMS
      ' The buffer count is the total length divided by one buffer's length; CInt rounds to the
      ' nearest integer, so 4000/300 = 13.33 gives 13 buffers.
      .NumberWaveBuffers = CInt(newTotalPlayBufferLengthMS / newPlayBufferLengthMS)

      ' Goes through the CurrentVolume setter, which writes to the player and raises the
      ' notification only if the value differs from the player's PlayVolume.
      Me.CurrentVolume = newDefaultVolume

    End With

    _Initialised = True
    BRDebug.ExitMethod2(DebugMode.Standard, "")
  End Sub

  ''' <summary>
  ''' Terminate the media player, releasing associated resources
  ''' </summary>
  Public Overrides Sub TerminatePlayer()
    BRDebug.EnterMethod2(DebugMode.Standard, "")

    ' Terminate and Dispose run on a local copy; any exception they throw is swallowed, and
    ' Finally clears the field either way, so later calls see no player.
    Try
      Dim player As AudioPlayer = _SmoothPlayer
      If player IsNot Nothing Then
        player.Terminate()
        player.Dispose()
      End If
    Catch ex As Exception

    Finally
      _SmoothPlayer = Nothing
    End Try
    ' Clearing the flag lets InitialisePlayer build a new player.
    _Initialised = False
    BRDebug.ExitMethod2(DebugMode.Standard, "")
  End Sub

  Friend Overrides Sub SetReportErrors(value As Boolean)
    ' Ignored when no player exists; InitialisePlayer's constructor argument sets the starting
    ' value.
    If _SmoothPlayer Is Nothing = False Then _SmoothPlayer.ReportErrors = value
  End Sub

#End Region

#Region "Play controls"

  Public Overrides Property CurrentVolume As Single
    Get
      ' Before initialisation the getter falls back to DefaultVolume, and the setter below does
      ' nothing.
      If _SmoothPlayer Is Nothing Then Return DefaultVolume
      Return _SmoothPlayer.PlayVolume
    End Get
    Set(value As Single)
      If _SmoothPlayer Is Nothing = False Then
        If _SmoothPlayer.PlayVolume.Equals(value) = False Then
          _SmoothPlayer.PlayVolume = value
          NotifyPropertyChanged(NameOf(CurrentVolume))
        End If
      End If
    End Set
  End Property


  Public Overrides Function AddVolumeChange(change As VolumeChange) As Boolean
    ' The log text is built before the null check so that a missing change object is still
    ' recorded.
    Dim DispString As String = $"playerReference:{Reference}"
    If change Is Nothing Then
      DispString &= ", no change object"
    Else
      DispString &= $", change:'{change.ToString}'"
    End If

    BRDebug.EnterMethod2(DebugMode.Calls, DispString)

    ' Or evaluates both tests, which is harmless here because neither dereferences anything.
    If _SmoothPlayer Is Nothing Or change Is Nothing Then
      BRDebug.ExitMethod2(DebugMode.Calls, "No SmoothPlayer/change object")
      Return False
    End If

    Dim Result As Boolean
    Result = _SmoothPlayer.AddVolumeChange(change)
    BRDebug.ExitMethod2(DebugMode.Calls, "Result: " & Result.ToString)
    Return Result
  End Function

  Public Overrides Function RemoveVolumeChange(changeReference As MediaPlayerState.VolumeChangeReasonEnum) As Boolean
    ' Logs the reason by name and by numeric value.
    BRDebug.EnterMethod2(DebugMode.Calls, $"playerReference:{Reference}, {NameOf(changeReference)}:'{changeReference}' ({CInt(changeReference)})")
    If _SmoothPlayer Is Nothing Then
      BRDebug.ExitMethod2(DebugMode.Calls, "No SmoothPlayer")
      Return False
    End If

    Dim Result As Boolean
    Result = _SmoothPlayer.RemoveVolumeChange(changeReference)
    BRDebug.ExitMethod2(DebugMode.Calls, "Result: " & Result.ToString)
    Return Result

  End Function

  ''' <summary>
  ''' Returns Nothing rather than an empty list when there is no player, so callers must test for
  ''' it; otherwise ToList hands back a new list.
  ''' </summary>
  Public Overrides Function GetVolumeChangeReferences() As List(Of Integer)
    If _SmoothPlayer Is Nothing Then Return Nothing
    Return _SmoothPlayer.GetVolumeChangeReferences().ToList()
  End Function

  ''' <summary>
  ''' As with the references, Nothing means no player, not no changes.
  ''' </summary>
  Public Overrides Function GetVolumeChanges() As List(Of VolumeChange)
    If _SmoothPlayer Is Nothing Then Return Nothing
    Return _SmoothPlayer.VolumeChanges.ToList()
  End Function

  Public Overrides Function AddPositionNotification(position As AudioPlayer.PositionNotification) As Boolean
    BRDebug.EnterMethod2(DebugMode.Calls, "")
    If _SmoothPlayer Is Nothing Or position Is Nothing Then
      BRDebug.ExitMethod2(DebugMode.Calls, "No SmoothPlayer/position object")
      Return False
    End If

    BRDebug.Append($"positionNotification: '{position.ToString}'", DebugMode.Calls, DebugIndent.None)

    Dim result = _SmoothPlayer.AddPositionNotification(position)
    BRDebug.ExitMethod2(DebugMode.Calls, "Result: " & result.ToString)
    Return result

  End Function

  Public Overrides Function RemovePositionNotification(notifyReference As Long, userData As Long) As Boolean
    BRDebug.EnterMethod2(DebugMode.Calls, "")
    If _SmoothPlayer Is Nothing Then
      BRDebug.ExitMethod2(DebugMode.Calls, "No SmoothPlayer")
      Return False
    End If

    BRDebug.Append($"notifyReference: '{notifyReference}'", DebugMode.Calls, DebugIndent.None)

    ' CInt throws OverflowException when either Long falls outside the Integer range.
    Dim result = _SmoothPlayer.RemovePositionNotification(CInt(notifyReference), CInt(userData))
    BRDebug.ExitMethod2(DebugMode.Calls, "Result: " & result.ToString)
    Return result

  End Function

#End Region

#Region "ProgressMonitors"

  ''' <summary>
  ''' When the current item has a custom gain, that gain in dB is added to each channel's level
  ''' before converting to a percentage, so a left level of -6 dB with +3 dB gain is shown as -3 dB.
  ''' Without a gain the player's levels pass through unchanged.
  ''' </summary>
  Private Sub _SmoothPlayer_LevelChangedEvent(sender As AudioPlayer, e As LevelChangedEventArgs) Handles _SmoothPlayer.LevelChangedEvent

    If State?.MediaItem?.Levels?.CustomGaindB IsNot Nothing Then
      'Apply media level correction if required for this item
      Dim CustomGaindB As Double? = State.MediaItem.Levels.CustomGaindB
      Dim NewLeftLeveldB As Double? = e.Levels.LeftLeveldB + CustomGaindB
      Dim leftlevel As Double = ConvertDecibelsToPercentage(NewLeftLeveldB)
      Dim NewRightLeveldB As Double? = e.Levels.RightLeveldB + CustomGaindB
      Dim rightlevel As Double = ConvertDecibelsToPercentage(NewRightLeveldB)

      CurrentLevels = New LevelsStructure(leftlevel, rightlevel)
      Exit Sub
    End If
    CurrentLevels = e.Levels

  End Sub

  Private Sub _SmoothPlayer_CurrentVolumeChangedEvent(sender As AudioPlayer, e As SmoothStream6.AudioPlayer.VolumeChangedEventArgs) Handles _SmoothPlayer.CurrentVolumeChangedEvent
    CurrentVolumeHasChangedNotification(e.NewVolume)
  End Sub

  Private Sub _SmoothPlayer_PositionChangedEvent(sender As AudioPlayer, e As AudioPlayer.PositionChangedEventArgs) Handles _SmoothPlayer.PositionChangedEvent
    With e
      ' Position updates arriving during a close are dropped so they do not overwrite the state
      ' being torn down.
      If _State.ClosingInProgress Then Exit Sub
      _State.SetPlayedPositions(.PlayedTime, .RemainingTime, .Percent)
    End With

  End Sub

  ''' <summary>
  ''' Forwards marker notifications registered by DoCueNewItemWorkAsync, including the segment,
  ''' intro, hook, extro and now-playing ones.
  ''' </summary>
  Private Sub _SmoothPlayer_PositionNotifyEvent(sender As AudioPlayer, e As AudioPlayer.PositionNotifyEventArgs) Handles _SmoothPlayer.PositionNotifyEvent
    TriggerPositionNotification(e)
  End Sub

#End Region

#Region "Loops"

  ''' <summary>
  ''' Returns 0 when there is no player.
  ''' </summary>
  Public Overrides Function GetActiveLoopReference() As Integer
    If _SmoothPlayer Is Nothing Then Return 0
    Return _SmoothPlayer.ActiveLoopReference
  End Function

  Public Overrides Function GetActiveLoopDoneCount() As Integer
    If _SmoothPlayer Is Nothing Then Return 0
    Return _SmoothPlayer.ActiveLoopDoneCount
  End Function

  Private Sub _SmoothPlayer_LoopActivatedEvent(sender As AudioPlayer, e As AudioPlayer.LoopEventArgs) Handles _SmoothPlayer.LoopActivatedEvent
    If _State Is Nothing OrElse _State.MediaItem Is Nothing Then Exit Sub
    ' Each loop handler needs a current media item. Activated and restarted events carry the
    ' loop's done count in NewValue2; completed and discarded events do not.
    Dim EventArgs As New MediaPlayerState.PlayerEventArgs(MediaPlayerState.PlayerEventArgs.ActionEnum.LoopActivated, e.LoopReference, _State.MediaItem, MediaPlayerState.PlayModeEnum.PlayAll, MediaPlayerState.PlayerEventArgs.ActionSourceEnum.System) With {
        .NewValue2 = _SmoothPlayer.ActiveLoopDoneCount
      }
    TriggerActionEvent(EventArgs)
  End Sub

  Private Sub _SmoothPlayer_LoopRestartEvent(sender As AudioPlayer, e As AudioPlayer.LoopEventArgs) Handles _SmoothPlayer.LoopRestartEvent
    If _State Is Nothing OrElse _State.MediaItem Is Nothing Then Exit Sub
    Dim EventArgs As New MediaPlayerState.PlayerEventArgs(MediaPlayerState.PlayerEventArgs.ActionEnum.LoopRestarted, e.LoopReference, _State.MediaItem, MediaPlayerState.PlayModeEnum.PlayAll, MediaPlayerState.PlayerEventArgs.ActionSourceEnum.System) With {
        .NewValue2 = _SmoothPlayer.ActiveLoopDoneCount
      }
    TriggerActionEvent(EventArgs)
  End Sub

  Private Sub _SmoothPlayer_LoopCompletedEvent(sender As AudioPlayer, e As AudioPlayer.LoopEventArgs) Handles _SmoothPlayer.LoopCompletedEvent
    If _State Is Nothing OrElse _State.MediaItem Is Nothing Then Exit Sub
    Dim EventArgs As New MediaPlayerState.PlayerEventArgs(MediaPlayerState.PlayerEventArgs.ActionEnum.LoopCompleted, e.LoopReference, _State.MediaItem, MediaPlayerState.PlayModeEnum.PlayAll, MediaPlayerState.PlayerEventArgs.ActionSourceEnum.System)
    TriggerActionEvent(EventArgs)
  End Sub

  Private Sub _SmoothPlayer_LoopDiscardedEvent(sender As AudioPlayer, e As AudioPlayer.LoopEventArgs) Handles _SmoothPlayer.LoopDiscardedEvent
    If _State Is Nothing OrElse _State.MediaItem Is Nothing Then Exit Sub
    Dim EventArgs As New MediaPlayerState.PlayerEventArgs(MediaPlayerState.PlayerEventArgs.ActionEnum.LoopDiscarded, e.LoopReference, _State.MediaItem, MediaPlayerState.PlayModeEnum.PlayAll, MediaPlayerState.PlayerEventArgs.ActionSourceEnum.System)
    TriggerActionEvent(EventArgs)
  End Sub

#End Region

#Region "Events"

  Private Sub _SmoothPlayer_PlayerError(sender As Object, e As SmoothStream6.AudioPlayer.PlayerErrorEventArgs) Handles _SmoothPlayer.PlayerError
    TriggerPlayerError(e)
  End Sub
  Private Sub _SmoothPlayer_StreamMetadataChanged(sender As AudioPlayer, metadata As List(Of Tuple(Of String, String))) Handles _SmoothPlayer.StreamMetadataChanged
    ' Metadata is forwarded only for audio stream items and travels as the list of name and value
    ' pairs in NewObjectValue.
    If _State Is Nothing OrElse _State.MediaItem Is Nothing OrElse _State.MediaItem.ContentType <> MediaContentTypesEnum.MCTAudioStream Then Exit Sub
    Dim EventArgs As New MediaPlayerState.PlayerEventArgs(MediaPlayerState.PlayerEventArgs.ActionEnum.StreamMetadataChanged, 0, _State.MediaItem, MediaPlayerState.PlayModeEnum.PlayAll, MediaPlayerState.PlayerEventArgs.ActionSourceEnum.System) With {
        .NewObjectValue = metadata
      }
    TriggerActionEvent(EventArgs)

  End Sub

  ''' <summary>
  ''' As an Async Sub event handler, any exception thrown after an Await goes to the synchronisation
  ''' context rather than to a caller. EngineType is always set to AudioBass in InitialisePlayer, so
  ''' in practice AutoCloseAtEnd chooses the branch.
  ''' </summary>
  Private Async Sub _SmoothPlayer_AudioEndReachedEvent(sender As AudioPlayer, e As EventArgs) Handles _SmoothPlayer.AudioEndReachedEvent

    If _SmoothPlayer.EngineType = PlayerBase.EngineTypeEnum.AudioBass AndAlso AutoCloseAtEnd = False Then
      'mimick the video player behaviour where it closes the media item and leaves it at the start ready to play again
      'by closing here it also releases the file handle and allows immediate deletion of the source file
      Dim oldVolume As Single = sender.PlayVolume
      ' Volume, item, rate and pitch are read before closing so the re-cue that follows restores
      ' them.
      Dim oldMediaItem As MediaItem = _State.MediaItem
      Dim oldPlayRate As Single = _State.PlayRate
      Dim oldPreservePitch As Boolean = _State.PreservePitch
      Await sender.CloseAudioAsync()
      Await DoCueNewItemWorkAsync(oldMediaItem, New CueNewItemParams(oldVolume, oldPlayRate, oldPreservePitch), MediaPlayerState.PlayerEventArgs.ActionSourceEnum.System)
    Else
      Await OnEndReachedAsync()
    End If

  End Sub

#End Region

#Region "Methods"

  ''' <summary>
  ''' A Closed status that arrives outside a requested close while content is loaded means the
  ''' player closed itself; all other statuses are ignored.
  ''' </summary>
  Private Async Sub _SmoothPlayer_StatusChangeEvent(sender As AudioPlayer, newStatus As AudioPlayer.StatusEnum) Handles _SmoothPlayer.StatusChangeEvent
    Select Case newStatus
      Case AudioPlayer.StatusEnum.Closed
        If _State.ClosingInProgress = True OrElse _State.HasContent = False Then Exit Sub
        Await MediaHasSelfClosedAsync()
    End Select
  End Sub

  Private Async Sub _SmoothPlayer_VolumeChangeNotifyEvent(sender As AudioPlayer, e As AudioPlayer.VolumeNotifyEventArgs) Handles _SmoothPlayer.VolumeChangeNotifyEvent
    If e IsNot Nothing AndAlso e.ChangeItem IsNot Nothing Then
      Dim change As SmoothStream6.VolumeChange = e.ChangeItem
      ' Only a FadeOutClose change that has been notified and reports AudioCompleted closes the
      ' item, which closes it automatically once the fade-out finishes.
      If change.Reference = MediaPlayerState.VolumeChangeReasonEnum.FadeOutClose Then
        If change.Notified = True Then
          If e.NotifyType = AudioPlayer.VolumeNotifyEventArgs.NotificationTypeEnum.AudioCompleted Then
            Await CloseAsync(True, MediaPlayerState.PlayerEventArgs.ActionSourceEnum.System)
          End If
        End If
      End If
      change = Nothing
      ' Every non-null change is forwarded, whether or not it caused a close.
      TriggerVolumeChangedNotification(e)
    End If
  End Sub

  Protected Overrides Async Function DoCloseWorkAsync(actionSource As MediaPlayerState.PlayerEventArgs.ActionSourceEnum) As Task

    ' A local copy is used, and close errors are swallowed so the base close sequence always
    ' continues.
    Dim player As AudioPlayer = _SmoothPlayer
    If player IsNot Nothing Then
      Try
        Await player.CloseAudioAsync
      Catch ex As Exception
      End Try
    End If

  End Function

  Protected Overrides Async Function DoReCueWorkAsync(actionSource As MediaPlayerState.PlayerEventArgs.ActionSourceEnum) As Task(Of Boolean)
    ' Requires an initialised player; on success the status becomes Cued.
    Dim Result As Boolean = Await _SmoothPlayer.CueAudioAsync
    If Result = True Then
      With _State
        .Status = MediaPlayerState.StatusEnum.Cued
        Return True
      End With
    Else
      Return False
    End If
  End Function
  Protected Overrides Async Function DoCueNewItemWorkAsync(newMediaItem As MediaItem, cueNewItemParams As CueNewItemParams, actionSource As MediaPlayerState.PlayerEventArgs.ActionSourceEnum) As Task(Of Boolean)
    ' A missing item returns False; missing cue parameters fall back to the defaults.
    If newMediaItem Is Nothing Then Return False
    If cueNewItemParams Is Nothing Then cueNewItemParams = New CueNewItemParams

    With _SmoothPlayer
      ' The local copy is preferred when it exists and its path is non-empty; VB treats a Nothing
      ' path as empty here, so the remote location is kept.
      Dim FileName As String = newMediaItem.MediaLocation

      If newMediaItem.LocalContentExists = ContentExistsEnum.Exists AndAlso newMediaItem.LocalMediaLocation > "" Then
        FileName = newMediaItem.LocalMediaLocation
      End If

      'If the same file is reloaded than close wont happen after playback and thus no source file handle release. Only do the reload if the file name or the play parameters have changed
      Dim ParametersIdentical As Boolean = False
      ' When the same file is already loaded, nothing is reopened and the existing audio and
      ' notifications are kept, so a changed segment, loop list or play rate for that file is not
      ' applied here.
      If String.Equals(.AudioFileName, FileName) Then
        ParametersIdentical = True
      Else

        ' The item's full length is used unless the state asks for a segment, in which case the
        ' segment's bounds replace it.
        Dim StartTime As TimeSpan = newMediaItem.MediaLength.Start
        Dim EndTime As TimeSpan = newMediaItem.MediaLength.End
        If _State.PlayMode = MediaPlayerState.PlayModeEnum.PlaySegment Then
          StartTime = _State.MediaSegmentToPlay.Start
          EndTime = _State.MediaSegmentToPlay.End
        End If

        ' Only loops enabled for playback are passed to the player.
        Dim loops As List(Of SmoothStream6.LoopItem) = (From l In newMediaItem.Loops
                                                        Where l.IsEnabledInPlayback
                                                        Select New SmoothStream6.LoopItem() With {
                                                          .StartTime = l.Start,
                                                          .EndTime = l.End,
                                                          .MaxLoops = l.MaxLoops
                                                          }).ToList()


        Dim cueParamsAudio As New SmoothStream6.AudioPlayer.OpenAudioParams(FileName) With {
          .StartTime = StartTime,
          .EndTime = EndTime
          }

        With cueParamsAudio
          .LoopItems = loops
          .StartingVolume = cueNewItemParams.StartVolume
          .PlayRate = cueNewItemParams.PlayRate
          .PreservePitch = cueNewItemParams.PreservePitch
        End With
        With newMediaItem
          Dim RequiredItemExists As Boolean
          Select Case .ContentType
            ' Streams skip the existence check, and their end time is reset to the item's length
            ' even in segment mode.
            Case MediaContentTypesEnum.MCTAudioStream
              cueParamsAudio.AudioSourceType = AudioSourceTypeEnum.AudioStream
              cueParamsAudio.EndTime = .MediaLength.End
              RequiredItemExists = True

              'Get stream location parameters for audio stream type
              If cueParamsAudio.MediaLocation.IndexOf("{", StringComparison.InvariantCultureIgnoreCase) >= 0 Then
                Try
                  Dim LocationParams As MediaItemStreamLocation = Newtonsoft.Json.JsonConvert.DeserializeObject(Of MediaItemStreamLocation)(CStr(cueParamsAudio.MediaLocation))
                  'Replace the full json location parameters string with just the URL, save other settings as parameters
                  cueParamsAudio.MediaLocation = LocationParams.Url
                  cueParamsAudio.MaxConnectAttemptCount = LocationParams.MaxRetries
                  cueParamsAudio.ConnectRetryDelay = LocationParams.ConnectRetryDelay
                  cueParamsAudio.IndependentPlayTime = True
                  cueParamsAudio.DiscardCueBuffersUntilPlay = False
                  cueParamsAudio.ReadMetadata = False
                Catch ex As Exception
                  Return False
                End Try
              End If
            Case Else
              ' Files, unlike streams, must exist before opening, or the cue fails.
              RequiredItemExists = CheckFileExists(FileName)
          End Select

          If RequiredItemExists = False Then Return False

          Dim openResult As AudioPlayer.OpenAudioResult
          If .Levels IsNot Nothing AndAlso .Levels?.CustomGaindB IsNot Nothing Then
            ' The dB gain becomes a fraction, so 0 dB (100%) gives 1.0. When the item has no
            ' custom gain, PlayGain is reset to 1.0.
            _SmoothPlayer.PlayGain = ConvertDecibelsToPercentage(.Levels.CustomGaindB.Value) / 100
          Else
            _SmoothPlayer.PlayGain = 1
          End If



          ' The saved value is the current ReportErrors setting; reporting is off during the open
          ' and restored in Finally even if the open throws.
          Dim suppressErrors As Boolean = _SmoothPlayer.ReportErrors
          _SmoothPlayer.ReportErrors = False
          Try
            openResult = Await _SmoothPlayer.OpenAudioAsync(cueParamsAudio)
          Catch ex As Exception
            ' An exception becomes a GeneralFailure result, so it takes the same failure path as a
            ' refused open.
            openResult = New AudioPlayer.OpenAudioResult(AudioPlayer.OpenAudioResultEnum.GeneralFailure, ex.Message)
          Finally
            _SmoothPlayer.ReportErrors = suppressErrors
          End Try

          'Add position notifications
          If openResult.Result = AudioPlayer.OpenAudioResultEnum.Complete Then

            With .MediaLength
              ' A zero id means the marker is absent; the id travels in UserData so the handler
              ' can tell which item the notification belongs to.
              If .StartMediaId <> 0 Then
                Dim newNotification As New SmoothStream6.AudioPlayer.PositionNotification(SmoothStream6.AudioPlayer.PositionNotificationTypeEnum.SegmentStart, .Start) With {.UserData = newMediaItem.MediaLength.StartMediaId}
                _SmoothPlayer.AddPositionNotification(newNotification)
              End If
              If .EndMediaId <> 0 Then
                Dim newNotification As New SmoothStream6.AudioPlayer.PositionNotification(SmoothStream6.AudioPlayer.PositionNotificationTypeEnum.SegmentEnd, .End) With {.UserData = newMediaItem.MediaLength.EndMediaId}
                _SmoothPlayer.AddPositionNotification(newNotification)
              End If
            End With

            With .Intro
              If .StartMediaId <> 0 Then
                Dim newNotification As New SmoothStream6.AudioPlayer.PositionNotification(SmoothStream6.AudioPlayer.PositionNotificationTypeEnum.IntroStart, .Start) With {.UserData = newMediaItem.Intro.StartMediaId}
                _SmoothPlayer.AddPositionNotification(newNotification)
              End If
              If .MiddleMediaId <> 0 Then
                Dim newNotification As New SmoothStream6.AudioPlayer.PositionNotification(SmoothStream6.AudioPlayer.PositionNotificationTypeEnum.IntroMiddle, .Middle) With {.UserData = newMediaItem.Intro.MiddleMediaId}
                _SmoothPlayer.AddPositionNotification(newNotification)
              End If
              If .EndMediaId <> 0 Then
                Dim newNotification As New SmoothStream6.AudioPlayer.PositionNotification(SmoothStream6.AudioPlayer.PositionNotificationTypeEnum.IntroEnd, .End) With {.UserData = newMediaItem.Intro.EndMediaId}
                _SmoothPlayer.AddPositionNotification(newNotification)
              End If
            End With

            With .Hook
              If .StartMediaId <> 0 Then
                Dim newNotification As New SmoothStream6.AudioPlayer.PositionNotification(SmoothStream6.AudioPlayer.PositionNotificationTypeEnum.HookStart, .Start) With {.UserData = newMediaItem.Hook.StartMediaId}
                _SmoothPlayer.AddPositionNotification(newNotification)
              End If
              If .EndMediaId <> 0 Then
                Dim newNotification As New SmoothStream6.AudioPlayer.PositionNotification(SmoothStream6.AudioPlayer.PositionNotificationTypeEnum.HookEnd, .End) With {.UserData = newMediaItem.Hook.EndMediaId}
                _SmoothPlayer.AddPositionNotification(newNotification)
              End If
            End With

            With .Extro
              If .StartMediaId <> 0 Then
                Dim newNotification As New SmoothStream6.AudioPlayer.PositionNotification(SmoothStream6.AudioPlayer.PositionNotificationTypeEnum.ExtroStart, .Start) With {.UserData = newMediaItem.Extro.StartMediaId}
                _SmoothPlayer.AddPositionNotification(newNotification)
              End If
            End With

            If newMediaItem.NowPlayingItems IsNot Nothing Then
              ' Each now-playing item gets its own type, the base value plus its index, so item 2
              ' starts at NowPlayingItemStart + 2; only items starting within the audio's start
              ' and end are registered.
              Dim notificationNumber As Integer = SmoothStream6.AudioPlayer.PositionNotificationTypeEnum.NowPlayingItemStart
              With newMediaItem.NowPlayingItems
                For i As Integer = 0 To .Count - 1
                  With .Item(i)
                    If ModGeneral.IsInRange(.Start, _SmoothPlayer.AudioStart, _SmoothPlayer.AudioEnd) Then
                      Dim newNotification As New SmoothStream6.AudioPlayer.PositionNotification(notificationNumber + i, .Start)
                      _SmoothPlayer.AddPositionNotification(newNotification)

                      'Add an end notification for the now playing item at least 2s before the start of the next now playing item (if there is one), so the ticker starts displaying the next item before the end of playback
                      If .Length > TimeSpan.Zero AndAlso i < newMediaItem.NowPlayingItems.Count - 1 Then
                        Dim endNotificationType As Integer = SmoothStream6.AudioPlayer.PositionNotificationTypeEnum.NowPlayingItemEnd
                        If .End < newMediaItem.NowPlayingItems.Item(i + 1).Start.Add(TimeSpan.FromSeconds(-2)) Then
                          newNotification = New SmoothStream6.AudioPlayer.PositionNotification(endNotificationType + i, .End)
                          _SmoothPlayer.AddPositionNotification(newNotification)
                        End If
                      End If

                    End If
                  End With
                Next
              End With
            End If
            ' The state is updated only after a successful open; setting ParametersIdentical then
            ' reuses the flag to mean the item may now be opened and cued below.
            _State.MediaItem = newMediaItem
            _State.PlayRate = cueNewItemParams.PlayRate
            _State.PreservePitch = cueNewItemParams.PreservePitch
            _State.MediaEndReached = False
            _State.SetPlayedPositions(_SmoothPlayer.SecondsPlayed, _SmoothPlayer.SecondsRemain, _SmoothPlayer.PercentPlayed)
            ParametersIdentical = True

          Else
            With openResult
              Select Case .Result
                ' A disabled output device fails silently and the method returns False.
                Case AudioPlayer.OpenAudioResultEnum.WaveDeviceDisabled
                  'Silently ignore if playing out to a disabled output
                  'This may result in playout progression intermittent to non playout devices if log is full but Q&D fix for now 
                Case Else
                  ' With reporting on, the localised message is sent on a thread-pool task that is
                  ' not awaited; otherwise the plain message is reported with True as its third
                  ' argument.
                  If _SmoothPlayer.ReportErrors = True Then
                    Task.Run(Sub() ReportError(String.Format(My.Resources.MediaResources.OpeningMediaItemIntoPlayer0Text, FileName), If(openResult.FailMessage, ""), False))
                  Else
                    ReportError($"opening the media item into a player '{FileName}'", If(.FailMessage, ""), True)
                  End If
              End Select
            End With

          End If

        End With

      End If

      ' Reached after a successful open or when the same file was already loaded.
      If ParametersIdentical = True Then
        _State.Status = MediaPlayerState.StatusEnum.Open
        Dim OpenEventArgs As New MediaPlayerState.PlayerEventArgs(MediaPlayerState.PlayerEventArgs.ActionEnum.Open, newMediaItem, MediaPlayerState.PlayModeEnum.PlayAll, actionSource)
        If _State.HasPlayRate Then
          OpenEventArgs.NewValue = _State.PlayRate
          ' VB's CInt(True) is -1, so a preserved pitch is sent as -1 and an unpreserved one as 0.
          OpenEventArgs.NewValue2 = CInt(_State.PreservePitch)
        End If
        'Do this first or cue in the next statement will trigger paintbackground in the containing window before the new picturefile is set. this empties the control so paintbackground fails to draw the image.
        TriggerActionEvent(OpenEventArgs)

        Dim reCueResult As Boolean = Await .CueAudioAsync
        If reCueResult = True Then
          ' A loop that is already active at the cue position is announced here with its done
          ' count, in the same form the LoopActivated handler uses.
          If _SmoothPlayer.ActiveLoopReference > 0 Then
            Dim EventArgs As New MediaPlayerState.PlayerEventArgs(MediaPlayerState.PlayerEventArgs.ActionEnum.LoopActivated, _SmoothPlayer.ActiveLoopReference, _State.MediaItem, MediaPlayerState.PlayModeEnum.PlayAll, MediaPlayerState.PlayerEventArgs.ActionSourceEnum.System) With {
        .NewValue2 = _SmoothPlayer.ActiveLoopDoneCount
      }
            TriggerActionEvent(EventArgs)
          End If

          _State.Status = MediaPlayerState.StatusEnum.Cued
          Return True
        Else
          Return False
        End If
      End If

    End With

    ' Reached when the file or stream is missing or the open fails.
    Return False

  End Function

  Protected Overrides Async Function DoPauseWorkAsync(actionSource As MediaPlayerState.PlayerEventArgs.ActionSourceEnum) As Task(Of Boolean)
    ' Status changes only when the player reports success; the same holds for DoPlayWorkAsync.
    Dim Result As Boolean = Await _SmoothPlayer.PauseAudioAsync
    If Result = True Then
      _State.Status = MediaPlayerState.StatusEnum.Paused
      Return True
    End If
    Return False
  End Function

  Protected Overrides Async Function DoPlayWorkAsync(actionSource As MediaPlayerState.PlayerEventArgs.ActionSourceEnum) As Task(Of Boolean)
    Dim Result As Boolean = Await _SmoothPlayer.PlayAudioAsync
    If Result = True Then
      _State.Status = MediaPlayerState.StatusEnum.Playing
      Return True
    End If
    Return False
  End Function

  Protected Overrides Async Function DoSeekWorkAsync(seekPosition As TimeSpan, actionSource As MediaPlayerState.PlayerEventArgs.ActionSourceEnum) As Task(Of Boolean)
    ' The player's result is passed straight back, and the state status is left unchanged.
    Return Await _SmoothPlayer.SeekTimeAsync(seekPosition)
  End Function

  Public Overrides Async Function CompleteActiveLoopAsync(jumpToLoopEnd As Boolean) As Task(Of Boolean)
    If _SmoothPlayer Is Nothing Then Return False
    With _SmoothPlayer
      ' The paused state is captured before completing the loop; a paused player is then resumed,
      ' the play result is ignored, and CompleteActiveLoop's result is returned.
      Dim wasPaused As Boolean = .Status = AudioPlayer.StatusEnum.Paused
      Dim result As Boolean = .CompleteActiveLoop(jumpToLoopEnd)
      If wasPaused = True Then
        Await DoPlayWorkAsync(MediaPlayerState.PlayerEventArgs.ActionSourceEnum.System)
      End If
      Return result
    End With
  End Function

#End Region


End Class
