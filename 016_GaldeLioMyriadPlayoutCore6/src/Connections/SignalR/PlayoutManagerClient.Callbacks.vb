Imports GaldeLio.MyriadCore6.Connections
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.SmartInfo
Imports GaldeLio.MyriadDatabaseCore6.SmartInfo.Traffic
Imports GaldeLio.MyriadDatabaseCore6.SmartInfo.Weather
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadPlayoutCore6.Connections.MyriadNetwork
Imports GaldeLio.MyriadPlayoutCore6.Splits

Namespace Connections.SignalR

    ''' <summary>
    ''' The calls the on-air playout's host makes to this client (IPlayoutManagerCallback): each keeps
    ''' what the client holds of the playout's state up to date and is raised as an event.
    ''' </summary>
    Partial Public Class PlayoutManagerClient

#Region "Events"

        Public Event ActiveStationChanged As ActiveStationChangedEventHandler
        Public Event CurrentUserChangedEvent As CurrentUserChangedEventEventHandler
        Public Event DatabaseSettingsChanged As DatabaseSettingsChangedEventHandler
        Public Event StationSettingsChanged As StationSettingsChangedEventHandler
        Public Event LogItemChangedEvent As LogItemChangedEventEventHandler
        Public Event MediaPlayerActionNotificationEvent As MediaPlayerActionNotificationEventEventHandler
        Public Event MediaPlayerPreviewActionNotificationEvent As MediaPlayerPreviewActionNotificationEventEventHandler
        Public Event MediaPlayersConfigurationUpdatedEvent As MediaPlayersConfigurationUpdatedEventEventHandler
        Public Event OnAirStatusChangedEvent As OnAirStatusChangedEventEventHandler
        Public Event QaeEvent As QaeEventEventHandler
        Public Event QaeItemPositionUpdateEvent As QaeItemPositionUpdateEventEventHandler
        Public Event QaeItemsUpdated As QaeItemsUpdatedEventHandler
        Public Event QaeStateUpdated(sender As PlayoutManagerClient, state As QaeState)
        Public Event RemoteUserAuthenticatedEvent(sender As PlayoutManagerClient, userName As String)
        Public Event SendSocialMessageByCallbackReceived As SendSocialMessageByCallbackReceivedEventHandler
        Public Event SetCurrentAndNextLogItemsReceived As SetCurrentAndNextLogItemsReceivedEventHandler
        Public Event SetShowInformationByCallbackReceived As SetShowInformationByCallbackReceivedEventHandler
        Public Event SmartInformationCustomTabReportReceived As SmartInformationCustomTabReportReceivedEventHandler
        Public Event SmartInformationReceived As SmartInformationReceivedEventHandler
        Public Event SmartInformationTrafficReceived As SmartInformationTrafficReceivedEventHandler
        Public Event SmartInformationWeatherReceived As SmartInformationWeatherReceivedEventHandler
        Public Event SplitBreaksInformationReceived As SplitBreaksInformationReceivedEventHandler
        Public Event SplitGroupsInformationReceived(sender As PlayoutManagerClient, e As SplitGroupInfoEventArgs)
        Public Event SplitGroupActionReceived(sender As PlayoutManagerClient, e As SplitGroupActionEventArgs)
        Public Event SplitBreakActionReceived(sender As PlayoutManagerClient, e As SplitBreakActionEventArgs)
        Public Event SplitStatusReceived(sender As PlayoutManagerClient, stationId As Integer, splitStatus As SplitStatus)
        Public Event SplitGroupNotificationReceived(sender As PlayoutManagerClient, stationId As Integer, e As SplitGroupNotificationEventArgs)
        Public Event SplitBreakNotificationReceived(sender As PlayoutManagerClient, stationId As Integer, e As SplitBreakNotificationEventArgs)

#End Region

#Region "State"

        Private _SmartInfo As SmartInfoItem

        ''' <summary>
        ''' The station the playout has open; Nothing while it has none.
        ''' </summary>
        Public ReadOnly Property ActiveStation As StationInfo

        Private _CurrentUser As MyriadUser
        Public Property CurrentUser As MyriadUser
            Get
                Return _CurrentUser
            End Get
            Private Set(value As MyriadUser)
                _CurrentUser = value
                NotifyPropertyChanged(NameOf(CurrentUser))
            End Set
        End Property

        Private _QaeState As QaeState
        Public Property QaeState As QaeState
            Get
                Return _QaeState
            End Get
            Private Set(value As QaeState)
                _QaeState = value
                NotifyPropertyChanged(NameOf(QaeState))
            End Set
        End Property

        Public Property SmartInfo As SmartInfoItem
            Get
                Return _SmartInfo
            End Get
            Private Set(value As SmartInfoItem)
                _SmartInfo = value
                NotifyPropertyChanged(NameOf(SmartInfo))
            End Set
        End Property

#End Region

#Region "IPlayoutManagerCallback"

        Public Sub CurrentUserChanged(user As MyriadUser) Implements IPlayoutManagerCallback.CurrentUserChanged
            _CurrentUser = user
            RaiseEvent CurrentUserChangedEvent(Me, user)
        End Sub

        Public Sub RemoteUserAuthenticated(userName As String) Implements IPlayoutManagerCallback.RemoteUserAuthenticated
            RaiseEvent RemoteUserAuthenticatedEvent(Me, userName)
        End Sub

        Public Sub OnAirStatusChanged(state As OnAirControl.StatusEnum?) Implements IPlayoutManagerCallback.OnAirStatusChanged
            RaiseEvent OnAirStatusChangedEvent(Me, state)
        End Sub

        Public Sub StationOpened(station As StationInfo) Implements IPlayoutManagerCallback.StationOpened
            Dim previous As StationInfo = _ActiveStation
            _ActiveStation = station
            RaiseEvent ActiveStationChanged(Me, station, previous)
        End Sub

        ''' <summary>
        ''' Only the station the client holds as open is closed; a close of another is ignored.
        ''' </summary>
        Public Sub StationClosed(stationId As Integer) Implements IPlayoutManagerCallback.StationClosed
            Dim previous As StationInfo = _ActiveStation
            If previous Is Nothing OrElse previous.StationId <> stationId Then Return
            _ActiveStation = Nothing
            RaiseEvent ActiveStationChanged(Me, Nothing, previous)
        End Sub

        Public Sub QaeEventCallback(params As IPlayoutManagerCallback.QaeCallbackParams) Implements IPlayoutManagerCallback.QaeEventCallback
            RaiseEvent QaeEvent(Me, params)
        End Sub

        Public Sub QaeItemPositionUpdate(itemReference As Integer, newPosition As QaeBase.QaeItemPositionUpdate) Implements IPlayoutManagerCallback.QaeItemPositionUpdate
            RaiseEvent QaeItemPositionUpdateEvent(Me, itemReference, newPosition)
        End Sub

        Public Sub QaeItemsUpdate(items As QaeItems) Implements IPlayoutManagerCallback.QaeItemsUpdate
            RaiseEvent QaeItemsUpdated(Me, items)
        End Sub

        Public Sub QaeStateUpdate(state As QaeState) Implements IPlayoutManagerCallback.QaeStateUpdate
            _QaeState = state
            RaiseEvent QaeStateUpdated(Me, state)
        End Sub

        Public Sub LogItemChanged(reference As Integer, changeType As ILog.ItemChangeTypeEnum, jsonValue As String) Implements IPlayoutManagerCallback.LogItemChanged
            RaiseEvent LogItemChangedEvent(Me, reference, changeType, jsonValue)
        End Sub

        ''' <summary>
        ''' The item on air changed: it is held, and its artist picture fetched for it.
        ''' </summary>
        Public Sub SmartInfoCurrentItemUpdate(info As SmartInfoItem) Implements IPlayoutManagerCallback.SmartInfoCurrentItemUpdate
            _SmartInfo = info
            RaiseEvent SmartInformationReceived(Me, info)
            RequestMediaImageAsync()
        End Sub

        Public Sub SmartInfoWeatherUpdate(info As WeatherReport) Implements IPlayoutManagerCallback.SmartInfoWeatherUpdate
            RaiseEvent SmartInformationWeatherReceived(Me, info)
        End Sub

        Public Sub SmartInfoTrafficUpdate(info As TrafficReport) Implements IPlayoutManagerCallback.SmartInfoTrafficUpdate
            RaiseEvent SmartInformationTrafficReceived(Me, info)
        End Sub

        Public Sub SmartInfoCustomTabUpdate(e As SmartInfoEngine.CustomTabReportUpdatedEventArgs) Implements IPlayoutManagerCallback.SmartInfoCustomTabUpdate
            RaiseEvent SmartInformationCustomTabReportReceived(Me, e)
        End Sub

        Public Sub SplitGroupActionByCallback(e As SplitGroupActionEventArgs) Implements IPlayoutManagerCallback.SplitGroupActionByCallback
            RaiseEvent SplitGroupActionReceived(Me, e)
        End Sub

        Public Sub SplitBreakActionByCallback(e As SplitBreakActionEventArgs) Implements IPlayoutManagerCallback.SplitBreakActionByCallback
            RaiseEvent SplitBreakActionReceived(Me, e)
        End Sub

        Public Sub SplitManagerStatusUpdate(stationId As Integer, splitStatus As SplitStatus) Implements IPlayoutManagerCallback.SplitManagerStatusUpdate
            RaiseEvent SplitStatusReceived(Me, stationId, splitStatus)
        End Sub

        Public Sub SplitManagerSplitGroupsInformationNotification(stationId As Integer, e As SplitGroupInfoEventArgs) Implements IPlayoutManagerCallback.SplitManagerSplitGroupsInformationNotification
            RaiseEvent SplitGroupsInformationReceived(Me, e)
        End Sub

        Public Sub SplitManagerSplitBreaksInformationNotification(stationId As Integer, e As SplitBreakInfoEventArgs) Implements IPlayoutManagerCallback.SplitManagerSplitBreaksInformationNotification
            RaiseEvent SplitBreaksInformationReceived(Me, e)
        End Sub

        Public Sub SplitManagerSplitGroupNotification(stationId As Integer, e As SplitGroupNotificationEventArgs) Implements IPlayoutManagerCallback.SplitManagerSplitGroupNotification
            RaiseEvent SplitGroupNotificationReceived(Me, stationId, e)
        End Sub

        Public Sub SplitManagerSplitBreakNotification(stationId As Integer, e As SplitBreakNotificationEventArgs) Implements IPlayoutManagerCallback.SplitManagerSplitBreakNotification
            RaiseEvent SplitBreakNotificationReceived(Me, stationId, e)
        End Sub

        ''' <summary>
        ''' A split player's break notice, passed on as the manager's are.
        ''' </summary>
        Public Sub SplitPlayerSplitBreakNotification(stationId As Integer, e As SplitBreakNotificationEventArgs) Implements IPlayoutManagerCallback.SplitPlayerSplitBreakNotification
            RaiseEvent SplitBreakNotificationReceived(Me, stationId, e)
        End Sub

        Public Sub SetCurrentAndNextLogItemsByCallback(e As NowPlayingEventArgs) Implements IPlayoutManagerCallback.SetCurrentAndNextLogItemsByCallback
            RaiseEvent SetCurrentAndNextLogItemsReceived(Me, e)
        End Sub

        Public Sub SetCurrentShowInformationByCallback(e As ShowInformationEventArgs) Implements IPlayoutManagerCallback.SetCurrentShowInformationByCallback
            RaiseEvent SetShowInformationByCallbackReceived(Me, e)
        End Sub

        Public Sub SendSocialMessageByCallback(e As SocialMediaMessageEventArgs) Implements IPlayoutManagerCallback.SendSocialMessageByCallback
            RaiseEvent SendSocialMessageByCallbackReceived(Me, e)
        End Sub

#End Region

    End Class

End Namespace
