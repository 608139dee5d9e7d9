' Declares the notifications a playout manager callback target must handle, grouped by area:
' player configuration, users, on-air status, stations, Qae, log items, SmartInfo, splits and
' now-playing data. Every member is a Sub, so no callback returns a value to its sender. Qae
' events that carry only a kind, a mode and a reference share the nested QaeCallbackParams type
' instead of separate signatures.
Imports GaldeLio.MyriadCore6.Connections
Imports GaldeLio.MyriadCore6.Connections.RES
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.DbCoreShared
Imports GaldeLio.MyriadDatabaseCore6.OnAirControl
Imports GaldeLio.MyriadDatabaseCore6.SmartInfo
Imports GaldeLio.MyriadDatabaseCore6.SmartInfo.SmartInfoEngine
Imports GaldeLio.MyriadDatabaseCore6.SmartInfo.Traffic
Imports GaldeLio.MyriadDatabaseCore6.SmartInfo.Weather
Imports GaldeLio.MyriadPlayoutCore6.Connections.MyriadNetwork
Imports GaldeLio.MyriadPlayoutCore6.Splits

Namespace Connections.SignalR

Public Interface IPlayoutManagerCallback


#Region " Player Configuration functions "
    Sub MediaPlayersConfigurationUpdated(stationId As Integer)
#End Region

#Region " User Functions "
    Sub CurrentUserChanged(user As MyriadUser)
    Sub RemoteUserAuthenticated(userName As String)
#End Region

#Region " OnAirControl "
    ''' <summary>
    ''' The state is nullable, so handlers must check HasValue before reading it.
    ''' </summary>
    Sub OnAirStatusChanged(state As Nullable(Of StatusEnum))
#End Region

#Region " Station Functions "
    Sub StationOpened(station As StationInfo)
    Sub StationClosed(stationId As Integer)
#End Region

#Region " Qae "
    Sub QaeEventCallback(params As QaeCallbackParams)
    Sub QaeItemPositionUpdate(itemReference As Integer, newPosition As QaeBase.QaeItemPositionUpdate)
    Sub QaeItemsUpdate(items As QaeItems)
    Sub QaeStateUpdate(state As QaeState)
#End Region

#Region " Log "
    ''' <summary>
    ''' The changed item arrives as a JSON string rather than a typed object, so each handler has to
    ''' parse it itself.
    ''' </summary>
    Sub LogItemChanged(reference As Integer, changeType As ILog.ItemChangeTypeEnum, jsonValue As String)
#End Region

#Region " Smartinfo "
    Sub SmartInfoCurrentItemUpdate(info As SmartInfoItem)
    Sub SmartInfoWeatherUpdate(info As WeatherReport)
    Sub SmartInfoTrafficUpdate(info As TrafficReport)
    Sub SmartInfoCustomTabUpdate(e As CustomTabReportUpdatedEventArgs)
#End Region

#Region " Splits "
    Sub SplitGroupActionByCallback(e As Splits.SplitGroupActionEventArgs)
    Sub SplitBreakActionByCallback(e As Splits.SplitBreakActionEventArgs)
    Sub SplitManagerStatusUpdate(stationId As Integer, splitStatus As SplitStatus)
    ''' <summary>
    ''' Split manager and split player notifications take stationId as a separate argument, while
    ''' the two ByCallback split actions above take only their event args.
    ''' </summary>
    Sub SplitManagerSplitGroupsInformationNotification(stationId As Integer, e As MyriadNetwork.SplitGroupInfoEventArgs)
    Sub SplitManagerSplitBreaksInformationNotification(stationId As Integer, e As MyriadNetwork.SplitBreakInfoEventArgs)

    Sub SplitManagerSplitGroupNotification(stationId As Integer, e As MyriadNetwork.SplitGroupNotificationEventArgs)
    Sub SplitManagerSplitBreakNotification(stationId As Integer, e As MyriadNetwork.SplitBreakNotificationEventArgs)

    Sub SplitPlayerSplitBreakNotification(stationId As Integer, e As MyriadNetwork.SplitBreakNotificationEventArgs)
#End Region

#Region " Now Playing Engine "
    Sub SetCurrentAndNextLogItemsByCallback(e As NowPlayingEventArgs)
    Sub SetCurrentShowInformationByCallback(e As ShowInformationEventArgs)
    Sub SendSocialMessageByCallback(e As SocialMediaMessageEventArgs)
#End Region


    Class QaeCallbackParams

        ''' <summary>
        ''' No values are given explicitly, so these members number 0 to 6 in order, and reordering
        ''' them changes their numeric values.
        ''' </summary>
        Public Enum CallbackTypeEnum
            ModeChange
            Paused
            Resumed
            SecondaryStarted
            SecondaryCompleted
            LogPlaybackTransferred
            GoPressed
        End Enum

        Public Property CallbackType As CallbackTypeEnum
        Public Property QaeMode As QaeModeEnum
        Public Property Reference As Integer

        ''' <summary>
        ''' Leaves CallbackType at 0 (ModeChange), QaeMode at its zero value and Reference at 0
        ''' until they are set.
        ''' </summary>
        Public Sub New()
        End Sub

        ''' <summary>
        ''' Sets only the kind, so QaeMode and Reference keep their defaults unless assigned
        ''' afterwards.
        ''' </summary>
        Public Sub New(callbackType As CallbackTypeEnum)
            Me.CallbackType = callbackType
        End Sub

    End Class

End Interface

End Namespace
