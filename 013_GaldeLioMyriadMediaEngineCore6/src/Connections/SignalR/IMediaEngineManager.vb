' Defines the remote contract for a media engine: a caller queries machine, version, profile and
' player state, then drives individual players by cueing, playing, pausing, seeking, fading,
' muting and ducking them. Nearly every member returns a Common6 result wrapper, and every
' per-player call returns a Task. Events travel the other way through IRemoteMediaPlayerCallback,
' whose members each name the player they concern. MediaEngineStartEvents and
' MediaEngineStopEvents form a pair taking the same flag.
Imports GaldeLio.Common6

Namespace Connections.SignalR
Public Interface IMediaEngineManager

    Function GetMachineName() As Common6.StringResult
    ''' <summary>
    ''' Unlike the neighbouring identity queries, the version lookup comes back as a Task and must
    ''' be awaited.
    ''' </summary>
    Function GetApplicationVersion() As Task(Of Common6.ObjectResult(Of MyriadCore6.CoreClasses.ApplicationVersion))
    Function GetProfileName() As Common6.StringResult
    ''' <summary>
    ''' Only member that returns a bare Boolean instead of a Common6 result.
    ''' </summary>
    Function IsAuthenticated() As Boolean
    Function GetMediaEngineInstanceGuid() As Common6.ObjectResult(Of Guid)
    Function GetNumberPlayers() As Common6.IntegerResult
    Function GetMediaEngineSettings() As Common6.ObjectResult(Of MediaEngineSettings)
    Function GetPlayersState() As Common6.ObjectResult(Of List(Of MediaPlayerSummaryState))
    Function GetMediaEngineEncodersStateAsync() As Task(Of Common6.ObjectResult(Of List(Of String)))
    ''' <summary>
    ''' Start and stop are a pair that take the same rapidPositionUpdates flag.
    ''' </summary>
    Function MediaEngineStartEvents(ByVal rapidPositionUpdates As Boolean) As Task(Of Common6.BooleanResult)
    Function MediaEngineStopEvents(ByVal rapidPositionUpdates As Boolean) As Task(Of Common6.BooleanResult)
    ''' <summary>
    ''' From here on every call returns a Task and, apart from SetPlayersAreDucked,
    ''' MuteAllPlayersAsync and UnMuteAllPlayersAsync, takes an Integer playerReference first; many
    ''' also carry an ActionSourceEnum naming the source of the action.
    ''' </summary>
    Function ClosePlayerAsync(ByVal playerReference As Integer, ByVal actionSource As MediaPlayerState.PlayerEventArgs.ActionSourceEnum) As Task(Of Common6.BooleanResult)
    ''' <summary>
    ''' CueItemAsync and PlayItemAsync take identical arguments, a MediaItem plus ItemParams, and
    ''' differ only in the action requested.
    ''' </summary>
    Function CueItemAsync(ByVal playerReference As Integer, ByVal newMediaItem As MediaItem, ByVal params As MediaPlayerBase.ItemParams) As Task(Of Common6.BooleanResult)
    Function ReCueAsync(ByVal playerReference As Integer, ByVal actionSource As MediaPlayerState.PlayerEventArgs.ActionSourceEnum) As Task(Of Common6.BooleanResult)
    Function PlayItemAsync(ByVal playerReference As Integer, ByVal newMediaItem As MediaItem, ByVal params As MediaPlayerBase.ItemParams) As Task(Of Common6.BooleanResult)
    Function PlayAsync(ByVal playerReference As Integer, ByVal actionSource As MediaPlayerState.PlayerEventArgs.ActionSourceEnum) As Task(Of Common6.BooleanResult)
    Function PauseAsync(ByVal playerReference As Integer, ByVal actionSource As MediaPlayerState.PlayerEventArgs.ActionSourceEnum) As Task(Of Common6.BooleanResult)
    ''' <summary>
    ''' Segment variants add a MediaTiming and a SegmentTypeEnum to the CueItem and PlayItem
    ''' arguments.
    ''' </summary>
    Function CueItemSegmentAsync(ByVal playerReference As Integer, ByVal newMediaItem As MediaItem, ByVal segment As MediaTiming, ByVal segmentType As MediaPlayerState.SegmentTypeEnum, ByVal params As MediaPlayerBase.ItemParams) As Task(Of Common6.BooleanResult)
    Function PlayItemSegmentAsync(ByVal playerReference As Integer, ByVal newMediaItem As MediaItem, ByVal segment As MediaTiming, ByVal segmentType As MediaPlayerState.SegmentTypeEnum, ByVal params As MediaPlayerBase.ItemParams) As Task(Of Common6.BooleanResult)
    ''' <summary>
    ''' List calls work on a whole MediaList: CueListAsync loads one, ListClearItemsAsync empties
    ''' it, and PlayNextListItemAsync advances, fading the previous item over
    ''' fadeOutPreviousDuration.
    ''' </summary>
    Function CueListAsync(ByVal playerReference As Integer, ByVal mediaList As MediaList, ByVal params As MediaPlayerBase.ItemParams) As Task(Of Common6.BooleanResult)
    Function ListClearItemsAsync(ByVal playerReference As Integer) As Task(Of Common6.BooleanResult)
    Function PlayNextListItemAsync(ByVal playerReference As Integer, ByVal fadeOutPreviousDuration As TimeSpan) As Task(Of Common6.BooleanResult)
    ''' <summary>
    ''' Takes a MediaItem along with the position, unlike the four seeks that follow, which take
    ''' only a position or a percentage.
    ''' </summary>
    Function SeekItemAsync(ByVal playerReference As Integer, ByVal newMediaItem As MediaItem, ByVal newPosition As TimeSpan, ByVal params As MediaPlayerBase.ItemParams) As Task(Of Common6.BooleanResult)
    ''' <summary>
    ''' Seeks come in TimeSpan and Double percentage forms, each with an Actual and a plain variant.
    ''' </summary>
    Function SeekActualPositionAsync(ByVal playerReference As Integer, ByVal newPosition As TimeSpan, ByVal actionSource As MediaPlayerState.PlayerEventArgs.ActionSourceEnum) As Task(Of Common6.BooleanResult)
    Function SeekActualPercentAsync(ByVal playerReference As Integer, ByVal seekPercentage As Double, ByVal actionSource As MediaPlayerState.PlayerEventArgs.ActionSourceEnum) As Task(Of Common6.BooleanResult)
    Function SeekPositionAsync(ByVal playerReference As Integer, ByVal newPosition As TimeSpan, ByVal actionSource As MediaPlayerState.PlayerEventArgs.ActionSourceEnum) As Task(Of Common6.BooleanResult)
    Function SeekPercentAsync(ByVal playerReference As Integer, ByVal seekPercentage As Double, ByVal actionSource As MediaPlayerState.PlayerEventArgs.ActionSourceEnum) As Task(Of Common6.BooleanResult)
    ''' <summary>
    ''' Ducks every player at once by duckScaleFactor, while SetPlayerIsDuckedAsync does the same
    ''' for a single player.
    ''' </summary>
    Function SetPlayersAreDucked(ByVal isDucked As Boolean, ByVal duckScaleFactor As Double) As Task(Of Common6.BooleanResult)
    Function SetPlayerIsDuckedAsync(ByVal playerReference As Integer, ByVal isDucked As Boolean, ByVal duckScaleFactor As Double) As Task(Of Common6.BooleanResult)
    ''' <summary>
    ''' Current and default volume are separate Single settings, and the callbacks report changes to
    ''' each one separately.
    ''' </summary>
    Function SetCurrentVolumeAsync(ByVal playerReference As Integer, ByVal newVolume As Single) As Task(Of Common6.BooleanResult)
    Function SetDefaultVolumeAsync(ByVal playerReference As Integer, ByVal newVolume As Single) As Task(Of Common6.BooleanResult)
    ''' <summary>
    ''' RemoveVolumeChangeAsync takes its key typed as VolumeChangeReasonEnum, while
    ''' GetVolumeChangeReferencesAsync reports the keys as plain Integers.
    ''' </summary>
    Function AddOrUpdateVolumeChangeAsync(ByVal playerReference As Integer, ByVal change As SmoothStream6.VolumeChange) As Task(Of Common6.BooleanResult)
    Function RemoveVolumeChangeAsync(ByVal playerReference As Integer, ByVal changeReference As MediaPlayerState.VolumeChangeReasonEnum) As Task(Of Common6.BooleanResult)
    Function GetVolumeChangeReferencesAsync(ByVal playerReference As Integer) As Task(Of Common6.ObjectResult(Of List(Of Integer)))
    Function GetVolumeChangesAsync(ByVal playerReference As Integer) As Task(Of Common6.ObjectResult(Of List(Of SmoothStream6.VolumeChange)))
    ''' <summary>
    ''' FadeAsync passes a notifyVolume and FadeToAsync a target toVolume; both are placed by
    ''' startTime and duration and tag the change with a VolumeChangeReasonEnum.
    ''' </summary>
    Function FadeAsync(ByVal playerReference As Integer, ByVal startTime As TimeSpan, ByVal duration As TimeSpan, ByVal notifyVolume As Single, ByVal changeReference As MediaPlayerState.VolumeChangeReasonEnum) As Task(Of Common6.BooleanResult)
    Function FadeToAsync(ByVal playerReference As Integer, ByVal startTime As TimeSpan, ByVal duration As TimeSpan, ByVal toVolume As Single, ByVal changeReference As MediaPlayerState.VolumeChangeReasonEnum) As Task(Of Common6.BooleanResult)
    ''' <summary>
    ''' Mute and unmute come in all-players and single-player forms, each fading over fadeDuration.
    ''' </summary>
    Function MuteAllPlayersAsync(ByVal fadeDuration As TimeSpan) As Task(Of Common6.BooleanResult)
    Function UnMuteAllPlayersAsync(ByVal fadeDuration As TimeSpan) As Task(Of Common6.BooleanResult)
    Function MuteAsync(ByVal playerReference As Integer, ByVal fadeDuration As TimeSpan) As Task(Of Common6.BooleanResult)
    Function UnMuteAsync(ByVal playerReference As Integer, ByVal fadeDuration As TimeSpan) As Task(Of Common6.BooleanResult)
    ''' <summary>
    ''' A notification is added as a PositionNotification object but removed by its notifyReference
    ''' and userData Long values.
    ''' </summary>
    Function AddPositionNotificationAsync(ByVal playerReference As Integer, ByVal position As SmoothStream6.AudioPlayer.PositionNotification) As Task(Of Common6.BooleanResult)
    Function RemovePositionNotificationAsync(ByVal playerReference As Integer, ByVal notifyReference As Long, ByVal userData As Long) As Task(Of Common6.BooleanResult)
    Function SetPreviewModeAsync(ByVal playerReference As Integer, ByVal newPreviewMode As Boolean) As Task(Of Common6.BooleanResult)
    ''' <summary>
    ''' jumpToLoopEnd chooses whether completing the active loop also moves to its end;
    ''' GetActiveLoopAsync returns that loop's MediaLoopTiming.
    ''' </summary>
    Function CompleteActiveLoopAsync(ByVal playerReference As Integer, ByVal jumpToLoopEnd As Boolean) As Task(Of Common6.BooleanResult)
    Function GetActiveLoopAsync(ByVal playerReference As Integer) As Task(Of Common6.ObjectResult(Of MediaLoopTiming))
End Interface

''' <summary>
''' Events pushed back to a client; each member gets playerReference first to name the player it
''' concerns, and IEngineHostManagerCallback inherits this interface.
''' </summary>
Public Interface IRemoteMediaPlayerCallback
    Sub MediaPlayerAction(ByVal playerReference As Integer, ByVal e As MediaPlayerState.PlayerEventArgs)
    Sub MediaPlayerPreviewAction(ByVal playerReference As Integer, ByVal e As MediaPlayerState.PlayerEventArgs)
    Sub MediaPlayerMediaItemChanged(ByVal playerReference As Integer, ByVal mediaItem As MediaItem)
    Sub MediaPlayerItemCued(ByVal playerReference As Integer, ByVal item As ItemCuedEventArgs)
    Sub MediaPlayerPositionLevelsChanged(ByVal playerReference As Integer, ByVal e As PositionLevelChangedEventArgs)
    Sub MediaPlayerVolumeScaleFactorChanged(ByVal playerReference As Integer, ByVal newScaleFactor As Double)
    Sub MediaPlayerCurrentVolumeChanged(ByVal playerReference As Integer, ByVal newVolume As Single)
    Sub MediaPlayerDefaultVolumeChanged(ByVal playerReference As Integer, ByVal newVolume As Single)
    ''' <summary>
    ''' Uses the SmoothStream6.AudioPlayer event type, from the same namespace as the
    ''' PositionNotification passed to AddPositionNotificationAsync.
    ''' </summary>
    Sub MediaPlayerPositionNotification(ByVal playerReference As Integer, ByVal args As SmoothStream6.AudioPlayer.PositionNotifyEventArgs)
End Interface

End Namespace
