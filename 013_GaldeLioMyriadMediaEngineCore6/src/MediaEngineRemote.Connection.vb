' The connection core of the remote media engine client: which transport it uses (SignalR, or gRPC
' through the generated MediaEngine client), connecting and disconnecting, building the remote
' players and routing the engine's notifications to them.
Imports System.ComponentModel
Imports GaldeLio.Common6
Imports GaldeLio.MyriadCore6.Connections.Responses
Imports GaldeLio.MyriadCore6.CoreClasses
Imports GaldeLio.MyriadCoreGrpc6
Imports GaldeLio.MyriadMediaEngineCore6.Connections
Imports GaldeLio.MyriadMediaEngineCore6.Connections.SignalR
Imports Grpc.Core
Imports Microsoft.AspNet.SignalR.Client
Imports Newtonsoft.Json

Partial Public Class MediaEngineRemote
    Implements INotifyPropertyChanged

    Public Enum EngineTypeEnum
        SignalR = 0
        Grpc = 1
    End Enum

    ''' <summary>
    ''' The hub of the engine host that a SignalR connection of its own talks to. A Playout client
    ''' that already holds a hub proxy hands it in through HubProxy instead.
    ''' </summary>
    Private Const ENGINE_HOST_HUB_NAME As String = "EngineHostManagerHub"

    Private ReadOnly _EngineType As EngineTypeEnum
    Private _HubProxy As IHubProxy
    Private WithEvents _Connection As HubConnection
    Private _GrpcChannel As Channel
    Private _GrpcClient As GaldeLio.MyriadCoreGrpc6.MediaEngine.MediaEngineClient
    Private _CallbackServer As Server
    Private _CallbackEvents As AsyncServerStreamingCall(Of EventDataResponse)
    Private _ServerAddress As String
    Private _ResolvedServerPath As String
    Private _SilentMode As Boolean

    Public Sub New(engineType As EngineTypeEnum)
        _EngineType = engineType
    End Sub

#Region "Events"

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
    Public Event ConnectedEvent(sender As MediaEngineRemote, e As EventArgs)
    Public Event DisconnectedEvent(sender As MediaEngineRemote, e As EventArgs)
    Public Event MediaPlayersConfigurationUpdatedEvent(sender As MediaEngineRemote, e As EventArgs)
    Public Event PlayLogsAvailableEvent(remotePlayLogs As List(Of PlayHistory.PlayLogItem))

    Protected Sub NotifyPropertyChanged(propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

#End Region

#Region "Properties"

    Public ReadOnly Property EngineType As EngineTypeEnum
        Get
            Return _EngineType
        End Get
    End Property

    ''' <summary>
    ''' The SignalR proxy the players talk through; a Playout client sets it from its own
    ''' connection, and sets Nothing when that connection goes.
    ''' </summary>
    Public Property HubProxy As IHubProxy
        Get
            Return _HubProxy
        End Get
        Set(value As IHubProxy)
            If _HubProxy Is value Then Return
            _HubProxy = value
            If _HubProxy IsNot Nothing Then RegisterHubCallbacks(_HubProxy)
            NotifyPropertyChanged(NameOf(HubProxy))
        End Set
    End Property

    Private _ConnectionState As ConnectionStateEnum = ConnectionStateEnum.Closed
    Public Property ConnectionState As ConnectionStateEnum
        Get
            Return _ConnectionState
        End Get
        Set(value As ConnectionStateEnum)
            If _ConnectionState = value Then Return
            _ConnectionState = value
            NotifyPropertyChanged(NameOf(ConnectionState))
        End Set
    End Property

    ''' <summary>
    ''' Set while connecting to give up at the next step.
    ''' </summary>
    Public Property CancelConnect As Boolean

    Public Property ConnectionReference As String = ""
    Public Property RapidPositionUpdates As Boolean
    Public ResolveMediaLocationAsync As MediaPlayerBase.ResolveMediaLocationDelegateAsync

    Public Property InstanceGuid As Guid
    Public Property InstanceVersion As ApplicationVersion
    Public Property RemoteApplicationInformation As GetApplicationInformationResult
    Public Property RemoteMachineName As String

    Private _MediaEngineSettings As MediaEngineSettings
    Public Property MediaEngineSettings As MediaEngineSettings
        Get
            Return _MediaEngineSettings
        End Get
        Set(value As MediaEngineSettings)
            If _MediaEngineSettings Is value Then Return
            _MediaEngineSettings = value
            NotifyPropertyChanged(NameOf(MediaEngineSettings))
        End Set
    End Property

    Private _RemoteMediaPlayers As MediaPlayers
    Public Property RemoteMediaPlayers As MediaPlayers
        Get
            Return _RemoteMediaPlayers
        End Get
        Private Set(value As MediaPlayers)
            _RemoteMediaPlayers = value
            NotifyPropertyChanged(NameOf(RemoteMediaPlayers))
        End Set
    End Property

    Public ReadOnly Property MediaPlayers As MediaPlayers
        Get
            Return _RemoteMediaPlayers
        End Get
    End Property

    Private Function GetRemotePlayer(playerReference As Integer) As MediaPlayerRemote
        Dim player As MediaPlayerBase = Nothing
        If _RemoteMediaPlayers IsNot Nothing AndAlso _RemoteMediaPlayers.Players.TryGetValue(playerReference, player) Then
            Return TryCast(player, MediaPlayerRemote)
        End If
        Return Nothing
    End Function

#End Region

#Region "SignalR"

    Private Async Function StartSignalRConnectionAsync(silentMode As Boolean) As Task(Of ConnectResultEnum)
        If _HubProxy Is Nothing Then
            Try
                _Connection = New HubConnection($"http://{_ServerAddress}/")
                HubProxy = _Connection.CreateHubProxy(ENGINE_HOST_HUB_NAME)
                AddHandler _Connection.Reconnected, AddressOf _Connection_Reconnected
                AddHandler _Connection.Closed, AddressOf _Connection_Closed
                Await _Connection.Start()
            Catch ex As Exception
                ReportError(String.Format("connecting to the Media Engine Host at '{0}'", _ServerAddress), ex, silentMode)
                ReleaseConnection()
                ConnectionState = ConnectionStateEnum.Faulted
                Return ConnectResultEnum.CommunicationError
            End Try
        End If
        If CancelConnect Then
            Disconnect()
            Return ConnectResultEnum.Cancelled
        End If

        ConnectionState = ConnectionStateEnum.Connected
        Await GetRemoteMediaEngineInstanceGuidAsync()
        Await GetRemoteMediaEngineSettingsAsync()
        If Not Await SetupMediaPlayersAsync(RapidPositionUpdates, silentMode) Then
            Return ConnectResultEnum.SetAudioMediaEngineFail
        End If
        RaiseEvent ConnectedEvent(Me, EventArgs.Empty)
        Return ConnectResultEnum.Connected
    End Function

    ''' <summary>
    ''' The engine host's notifications (IRemoteMediaPlayerCallback and IEngineHostManagerCallback)
    ''' arrive by name and go to the player they name.
    ''' </summary>
    Private Sub RegisterHubCallbacks(proxy As IHubProxy)
        proxy.On(Of Integer, MediaPlayerState.PlayerEventArgs)("MediaPlayerAction", Sub(r, e) GetRemotePlayer(r)?.Action(e))
        proxy.On(Of Integer, MediaPlayerState.PlayerEventArgs)("MediaPlayerPreviewAction", Sub(r, e) GetRemotePlayer(r)?.PreviewAction(e))
        proxy.On(Of Integer, MediaItem)("MediaPlayerMediaItemChanged", Sub(r, item) GetRemotePlayer(r)?.MediaItemChanged(item))
        proxy.On(Of Integer, ItemCuedEventArgs)("MediaPlayerItemCued", Sub(r, item) GetRemotePlayer(r)?.ItemCued(item))
        proxy.On(Of Integer, PositionLevelChangedEventArgs)("MediaPlayerPositionLevelsChanged", Sub(r, e) GetRemotePlayer(r)?.PositionLevelsChanged(e))
        proxy.On(Of Integer, Double)("MediaPlayerVolumeScaleFactorChanged", Sub(r, factor) VolumeScaleFactorChanged(r, factor))
        proxy.On(Of Integer, Single)("MediaPlayerCurrentVolumeChanged", Sub(r, v) GetRemotePlayer(r)?.CurrentVolumeChanged(v))
        proxy.On(Of Integer, Single)("MediaPlayerDefaultVolumeChanged", Sub(r, v) GetRemotePlayer(r)?.DefaultVolumeChanged(v))
        proxy.On(Of Integer, SmoothStream6.AudioPlayer.PositionNotifyEventArgs)("MediaPlayerPositionNotification", Sub(r, e) GetRemotePlayer(r)?.PositionNotification(e))
        proxy.On("ServerTerminating", Sub() Disconnect())
        proxy.On(Of MediaEngineSettings)("SettingsChanged", Sub(settings) SettingsChanged(settings))
        proxy.On(Of Integer)("PlayLogsAvailable", Sub(count) RetrievePlayLogsAsync())
    End Sub

    Private Sub _Connection_Closed()
        ReleaseConnection()
        ConnectionState = ConnectionStateEnum.Closed
        RaiseEvent DisconnectedEvent(Me, EventArgs.Empty)
    End Sub

    Private Sub ReleaseConnection()
        If _Connection IsNot Nothing Then
            RemoveHandler _Connection.Reconnected, AddressOf _Connection_Reconnected
            RemoveHandler _Connection.Closed, AddressOf _Connection_Closed
            Try
                _Connection.Stop()
            Catch ex As Exception
            End Try
            _Connection = Nothing
            _HubProxy = Nothing
        End If
    End Sub

#End Region

#Region "gRPC"

    Private Async Function StartGrpcConnectionAsync() As Task(Of EnumResult(Of ConnectResultEnum))
        If _GrpcClient IsNot Nothing AndAlso ConnectionState = ConnectionStateEnum.Connected Then
            Return New EnumResult(Of ConnectResultEnum)(ConnectResultEnum.AlreadyConnected)
        End If
        Try
            _GrpcChannel = New Channel(_ResolvedServerPath, ChannelCredentials.Insecure)
            _GrpcClient = New GaldeLio.MyriadCoreGrpc6.MediaEngine.MediaEngineClient(_GrpcChannel)

            ' The first call proves the host answers.
            If Not Await GetRemoteMediaEngineInstanceGuidAsync() Then
                Disconnect()
                Return New EnumResult(Of ConnectResultEnum)(ConnectResultEnum.NoResponse, String.Format("No Media Engine Host answered at '{0}'", _ServerAddress))
            End If
            If CancelConnect Then
                Disconnect()
                Return New EnumResult(Of ConnectResultEnum)(ConnectResultEnum.Cancelled)
            End If

            Await GetRemoteMediaEngineVersionAsync()
            Await GetRemoteMediaEngineMachineNameAsync()
            Await GetRemoteMediaEngineSettingsAsync()

            StartCallbackServer()
            ConnectionState = ConnectionStateEnum.Connected
            If Not Await SetupMediaPlayersAsync(RapidPositionUpdates, _SilentMode) Then
                Return New EnumResult(Of ConnectResultEnum)(ConnectResultEnum.SetAudioMediaEngineFail)
            End If
            RaiseEvent ConnectedEvent(Me, EventArgs.Empty)
            Return New EnumResult(Of ConnectResultEnum)(ConnectResultEnum.Connected)
        Catch ex As Exception
            Dim message = ReportError(String.Format("connecting to the Media Engine Host at '{0}'", _ServerAddress), ex, True, False)
            Disconnect()
            Return New EnumResult(Of ConnectResultEnum)(ConnectResultEnum.CommunicationError, message)
        End Try
    End Function

    ''' <summary>
    ''' The host calls the client back (MediaEngineCallback) on a port of this machine, which it is
    ''' told when the events connection opens. The events stream stays open while connected; its
    ''' end means the host has gone.
    ''' </summary>
    Private Sub StartCallbackServer()
        _CallbackServer = New Server()
        _CallbackServer.Services.Add(MediaEngineCallback.BindService(New CallbackService(Me)))
        _CallbackServer.Ports.Add(New ServerPort("0.0.0.0", 0, ServerCredentials.Insecure))
        _CallbackServer.Start()

        Dim request As New SetupCallbackRequest With {
            .Regularity = If(RapidPositionUpdates, SetupCallbackRequest.Types.RegularityEnum.Rapid, SetupCallbackRequest.Types.RegularityEnum.Basic),
            .ApplicationName = If(___BRGeneral.GetApplicationTitle(), ""),
            .ApplicationVersion = If(GetType(MediaEngineRemote).Assembly.GetName().Version?.ToString(), ""),
            .DeviceName = Environment.MachineName,
            .CallbackPortNumber = _CallbackServer.Ports.First().BoundPort
        }
        _CallbackEvents = _GrpcClient.SetupCallbackEventsConnection(request)
        ReadCallbackEventsAsync(_CallbackEvents)
    End Sub

    Private Async Sub ReadCallbackEventsAsync(events As AsyncServerStreamingCall(Of EventDataResponse))
        Try
            While Await events.ResponseStream.MoveNext(Threading.CancellationToken.None)
            End While
        Catch ex As Exception
        End Try
        ' Only the stream still in use reports the host gone.
        If events Is _CallbackEvents Then
            Disconnect()
        End If
    End Sub

    ''' <summary>
    ''' Receives the host's calls and hands each to the player it names.
    ''' </summary>
    Private Class CallbackService
        Inherits MediaEngineCallback.MediaEngineCallbackBase

        Private ReadOnly _Owner As MediaEngineRemote

        Public Sub New(owner As MediaEngineRemote)
            _Owner = owner
        End Sub

        Public Overrides Function GetCallbackApplicationVersion(request As NoArgs, context As ServerCallContext) As Task(Of GetVersionResponse)
            Dim version = GetType(MediaEngineRemote).Assembly.GetName().Version
            Return Task.FromResult(New GetVersionResponse With {.AssemblyVersion = version.ToString(), .FileVersion = version.ToString(), .InformationVersion = version.ToString()})
        End Function

        Public Overrides Function NewPlayLogsAvailable(request As NewPlayLogsRequest, context As ServerCallContext) As Task(Of GVoidResult)
            _Owner.RetrievePlayLogsAsync()
            Return Task.FromResult(New GVoidResult())
        End Function

        Public Overrides Function FallbackListStateChanged(request As FallbackListStateChangedRequest, context As ServerCallContext) As Task(Of GVoidResult)
            Return Task.FromResult(New GVoidResult())
        End Function

        Public Overrides Function SettingsChanged(request As SettingsChangedRequest, context As ServerCallContext) As Task(Of GVoidResult)
            _Owner.SettingsChanged(JsonConvert.DeserializeObject(Of MediaEngineSettings)(request.SettingsJson))
            Return Task.FromResult(New GVoidResult())
        End Function

        Public Overrides Function ServerTerminating(request As NoArgs, context As ServerCallContext) As Task(Of GVoidResult)
            _Owner.Disconnect()
            Return Task.FromResult(New GVoidResult())
        End Function

        Public Overrides Function ItemCued(request As ItemCuedRequest, context As ServerCallContext) As Task(Of GBooleanResult)
            Dim player = _Owner.GetRemotePlayer(request.PlayerReference)
            player?.ItemCued(JsonConvert.DeserializeObject(Of ItemCuedEventArgs)(request.InfoJson))
            Return Task.FromResult(New GBooleanResult With {.Result = player IsNot Nothing})
        End Function

        Public Overrides Function MediaItemChanged(request As ItemChangedRequest, context As ServerCallContext) As Task(Of GBooleanResult)
            Dim player = _Owner.GetRemotePlayer(request.PlayerReference)
            player?.MediaItemChanged(JsonConvert.DeserializeObject(Of MediaItem)(request.MediaItemJson))
            Return Task.FromResult(New GBooleanResult With {.Result = player IsNot Nothing})
        End Function

        Public Overrides Function PreviewAction(request As ActionRequest, context As ServerCallContext) As Task(Of HandledResult)
            Dim player = _Owner.GetRemotePlayer(request.PlayerReference)
            Dim handled As Boolean = If(player?.PreviewAction(JsonConvert.DeserializeObject(Of MediaPlayerState.PlayerEventArgs)(request.PlayerEventArgsJson)), False)
            Return Task.FromResult(New HandledResult With {.Handled = handled})
        End Function

        Public Overrides Function Action(request As ActionRequest, context As ServerCallContext) As Task(Of GBooleanResult)
            Dim player = _Owner.GetRemotePlayer(request.PlayerReference)
            player?.Action(JsonConvert.DeserializeObject(Of MediaPlayerState.PlayerEventArgs)(request.PlayerEventArgsJson))
            Return Task.FromResult(New GBooleanResult With {.Result = player IsNot Nothing})
        End Function

        Public Overrides Function CurrentVolumeChanged(request As VolumeRequest, context As ServerCallContext) As Task(Of GBooleanResult)
            Dim player = _Owner.GetRemotePlayer(request.PlayerReference)
            player?.CurrentVolumeChanged(CSng(request.NewVolume))
            Return Task.FromResult(New GBooleanResult With {.Result = player IsNot Nothing})
        End Function

        Public Overrides Function DefaultVolumeChanged(request As VolumeRequest, context As ServerCallContext) As Task(Of GBooleanResult)
            Dim player = _Owner.GetRemotePlayer(request.PlayerReference)
            player?.DefaultVolumeChanged(CSng(request.NewVolume))
            Return Task.FromResult(New GBooleanResult With {.Result = player IsNot Nothing})
        End Function

        Public Overrides Function PositionLevelsChanged(request As PositionLevelsChangedRequest, context As ServerCallContext) As Task(Of GBooleanResult)
            Dim player = _Owner.GetRemotePlayer(request.PlayerReference)
            player?.PositionLevelsChanged(JsonConvert.DeserializeObject(Of PositionLevelChangedEventArgs)(request.PositionLevelsJson))
            Return Task.FromResult(New GBooleanResult With {.Result = player IsNot Nothing})
        End Function

        Public Overrides Function PositionNotification(request As PositionNotificationRequest, context As ServerCallContext) As Task(Of GBooleanResult)
            Dim player = _Owner.GetRemotePlayer(request.PlayerReference)
            player?.PositionNotification(JsonConvert.DeserializeObject(Of SmoothStream6.AudioPlayer.PositionNotifyEventArgs)(request.PositionNotificationJson))
            Return Task.FromResult(New GBooleanResult With {.Result = player IsNot Nothing})
        End Function
    End Class

#End Region

#Region "Players"

    ''' <summary>
    ''' Builds one remote player for each player the engine reports, replacing the previous set,
    ''' and asks the engine for its events.
    ''' </summary>
    Public Async Function SetupMediaPlayersAsync(rapidPositionUpdates As Boolean, silentMode As Boolean) As Task(Of Boolean)
        Me.RapidPositionUpdates = rapidPositionUpdates
        Try
            Dim states As List(Of MediaPlayerSummaryState) = Nothing
            Select Case _EngineType
                Case EngineTypeEnum.SignalR
                    If _HubProxy Is Nothing Then Return False
                    Dim result = Await _HubProxy.Invoke(Of ObjectResult(Of List(Of MediaPlayerSummaryState)))("GetPlayersState")
                    If result?.Result Is Nothing Then
                        If result?.FailOrExceptionMessage > "" Then ReportError("reading the players of the Media Engine Host", result.FailOrExceptionMessage, silentMode)
                        Return False
                    End If
                    states = result.Result
                Case EngineTypeEnum.Grpc
                    If _GrpcClient Is Nothing Then Return False
                    Dim result = Await _GrpcClient.GetPlayersStateAsync(New NoArgs())
                    states = result.PlayerStateJsons.Select(Function(j) JsonConvert.DeserializeObject(Of MediaPlayerSummaryState)(j)).ToList()
            End Select

            Dim players As New MediaPlayers
            For Each state In states.Where(Function(s) s IsNot Nothing)
                Dim player As MediaPlayerRemote = If(_EngineType = EngineTypeEnum.SignalR, New MediaPlayerRemote(_HubProxy), New MediaPlayerRemote(_GrpcClient))
                player.ResolveMediaLocationAsync = ResolveMediaLocationAsync
                player.SetFromSummaryState(state)
                players.AddPlayer(state.Reference, player)
            Next
            RemoteMediaPlayers = players

            If _EngineType = EngineTypeEnum.SignalR Then
                Dim started = Await _HubProxy.Invoke(Of BooleanResult)("MediaEngineStartEvents", rapidPositionUpdates)
                If started IsNot Nothing AndAlso Not started.Result AndAlso started.FailOrExceptionMessage > "" Then
                    ReportError("starting the events of the Media Engine Host", started.FailOrExceptionMessage, silentMode)
                End If
            End If

            RaiseEvent MediaPlayersConfigurationUpdatedEvent(Me, EventArgs.Empty)
            Return True
        Catch ex As Exception
            ReportError("setting up the players of the Media Engine Host", ex, silentMode)
            Return False
        End Try
    End Function

    Private Function VolumeScaleFactorChanged(playerReference As Integer, newScaleFactor As Double) As Boolean
        Dim player = GetRemotePlayer(playerReference)
        If player Is Nothing Then Return False
        player.DuckedVolumeScaleFactor = newScaleFactor
        Return True
    End Function

    Private Sub SettingsChanged(settings As MediaEngineSettings)
        If settings Is Nothing Then Return
        MediaEngineSettings = settings
        RaiseEvent MediaPlayersConfigurationUpdatedEvent(Me, EventArgs.Empty)
    End Sub

#End Region

#Region "Disconnect"

    Public Sub Disconnect()
        Dim wasConnected = ConnectionState <> ConnectionStateEnum.Closed
        CancelConnect = True

        ReleaseConnection()

        Dim events = _CallbackEvents
        _CallbackEvents = Nothing
        Try
            events?.Dispose()
        Catch ex As Exception
        End Try
        Try
            _CallbackServer?.ShutdownAsync()
        Catch ex As Exception
        End Try
        _CallbackServer = Nothing
        Try
            _GrpcChannel?.ShutdownAsync()
        Catch ex As Exception
        End Try
        _GrpcChannel = Nothing
        _GrpcClient = Nothing

        ConnectionState = ConnectionStateEnum.Closed
        If wasConnected Then RaiseEvent DisconnectedEvent(Me, EventArgs.Empty)
    End Sub

#End Region

End Class
