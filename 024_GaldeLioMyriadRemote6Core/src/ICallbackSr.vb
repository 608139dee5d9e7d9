' Declares one-way callbacks: every member is a Sub, so none hands anything back to the caller.
' The members fall into database change notices, progress display updates, task lifecycle events
' and remote playout state. Progress and task calls carry a callbackId that ties each event to one
' earlier request. After TaskAdded passes the whole task, later task events name it only by Guid.
Imports GaldeLio.Common6
Imports GaldeLio.MyriadDatabaseCore6
Imports ItemChangeTypeEnum = GaldeLio.MyriadDatabaseCore6.ILog.ItemChangeTypeEnum
Imports GaldeLio.MyriadDatabaseCore6.MyriadTasks
Imports GaldeLio.MyriadDatabaseCore6.News
Imports GaldeLio.MyriadDatabaseCore6.News.Database
Imports GaldeLio.MyriadDatabaseCore6.OnAirControl
Imports GaldeLio.MyriadDatabaseCore6.SmartInfo
Imports GaldeLio.MyriadDatabaseCore6.SmartInfo.Weather
Imports GaldeLio.MyriadDatabaseCore6.SmartInfo.Traffic
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadMediaEngineCore6.Connections.SignalR
Imports GaldeLio.MyriadPlayoutCore6
Imports GaldeLio.MyriadPlayoutCore6.Connections.MyriadNetwork
Imports GaldeLio.MyriadPlayoutCore6.Connections.SignalR
Imports System.Threading.Tasks

Public Interface ICallbackSr
    ''' <summary>
    ''' Tells NewsItemChangeNotification whether the item was written or deleted.
    ''' </summary>
    Enum NewsItemChangeTypeEnum
        Written
        Deleted
    End Enum

    Sub Poke(information As String)
    Sub DeathIsComing(information As String)

    ''' <summary>
    ''' Carries only a reference number, not the changed media itself.
    ''' </summary>
    Sub MediaChangeNotification(notificationReference As Integer)

#Region "Database"
    Sub LogChangeNotification(stationId As Integer, notificationReference As Integer)
    ''' <summary>
    ''' Unlike the log and media notices, this one carries the item itself as NewsItemBase, along
    ''' with a Long reference and the news item type.
    ''' </summary>
    Sub NewsItemChangeNotification(reference As Long, itemType As Enums.NewsItemTypeEnum, changeType As NewsItemChangeTypeEnum, itemInfo As NewsItemBase)
#End Region

#Region "Progress"
    ''' <summary>
    ''' Hands over the whole ProgressClassTracker; the later progress calls send only the parts that
    ''' changed, under the same callbackId.
    ''' </summary>
    Sub ProgressRequestDisplay(callbackId As Integer, progress As ProgressClassTracker)
    Sub ProgressReleaseDisplay(callbackId As Integer)
    Sub ProgressCurrentActionCaptionChanged(callbackId As Integer, newCaption As String)
    Sub ProgressAddActionItem(callbackId As Integer, action As ProgressItem)
    Sub ProgressActionItemEvent(callbackId As Integer, action As ProgressItem, e As System.ComponentModel.PropertyChangedEventArgs)
    ''' <summary>
    ''' Names the action by its sequence index rather than by its ProgressItem, and sends the new
    ''' value as a Double.
    ''' </summary>
    Sub ProgressActionItemProgress(callbackId As Integer, actionSequenceIndex As Integer, value As Double)
#End Region

#Region "Tasks"
    Sub TaskAdded(task As MyriadTaskBase, callbackId As Integer)
    ''' <summary>
    ''' Sends the task result together with the new status, keyed by Guid.
    ''' </summary>
    Sub TaskStatusChanged(taskGuid As Guid, callbackId As Integer, status As MyriadTaskBase.TaskStatusEnum, taskResult As ResultBase)
    Sub TaskRemoved(taskGuid As Guid, callbackId As Integer)
#End Region

#Region "Playout"
    Sub PlayoutRemoteConnectionStateChanged(e As RemoteClientConnectionBase.StateChangeEventArgs)

    Sub PlayoutRemoteQaeEventCallback(params As IPlayoutManagerCallback.QaeCallbackParams)
    Sub PlayoutRemoteQaeItemPositionUpdate(itemReference As Integer, newPosition As QaeBase.QaeItemPositionUpdate)
    Sub PlayoutRemoteQaeItemsUpdate(items As QaeItems)
    Sub PlayoutRemoteQaeStateUpdate(state As QaeState)

    ''' <summary>
    ''' The changed log item arrives as a JSON string rather than a typed object, so the receiver
    ''' has to deserialise it.
    ''' </summary>
    Sub PlayoutRemoteLogItemChanged(reference As Integer, changeType As ItemChangeTypeEnum, jsonValue As String)

    Sub PlayoutRemoteMediaPlayerAction(playerReference As Integer, e As MediaPlayerState.PlayerEventArgs)
    Sub PlayoutRemoteMediaPlayerPreviewAction(playerReference As Integer, e As MediaPlayerState.PlayerEventArgs)
    Sub PlayoutRemoteMediaPlayerMediaItemChanged(playerReference As Integer, mediaItem As MediaItem)
    Sub PlayoutRemoteMediaPlayerItemCued(playerReference As Integer, item As ItemCuedEventArgs)
    Sub PlayoutRemoteMediaPlayerPositionLevelsChanged(playerReference As Integer, e As PositionLevelChangedEventArgs)
    Sub PlayoutRemoteMediaPlayerDefaultVolumeChanged(playerReference As Integer, newVolume As Single)
    Sub PlayoutRemoteMediaPlayerVolumeScaleFactorChanged(playerReference As Integer, newVolumeScaleFactor As Double)
    Sub PlayoutRemoteMediaPlayerCurrentVolumeChanged(playerReference As Integer, newVolume As Single)
    ''' <summary>
    ''' Only the station id is sent; the new player configuration itself is not passed.
    ''' </summary>
    Sub PlayoutRemoteMediaPlayersConfigurationUpdated(stationId As Integer)

    Sub PlayoutRemoteCurrentUserChanged(user As MyriadUser)
    Sub PlayoutRemoteStationOpened(station As StationInfo)
    Sub PlayoutRemoteStationClosed(stationId As Integer)

    ''' <summary>
    ''' The state is nullable, so a call may carry no status at all.
    ''' </summary>
    Sub PlayoutRemoteOnAirStatusChanged(state? As StatusEnum)

    Sub PlayoutRemoteSmartInfoCurrentItemUpdate(info As SmartInfoItem)
    Sub PlayoutRemoteSmartInfoWeatherUpdate(info As WeatherReport)
    Sub PlayoutRemoteSmartInfoTrafficUpdate(info As TrafficReport)

    Sub PlayoutRemoteSplitPlayerSplitBreakNotification(stationId As Integer, e As SplitBreakNotificationEventArgs)

#End Region
End Interface
