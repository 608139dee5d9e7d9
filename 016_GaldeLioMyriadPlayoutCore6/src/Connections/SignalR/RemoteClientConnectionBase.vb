Imports System.ComponentModel
Imports System.Globalization
Imports System.Reflection
Imports GaldeLio.Common6
Imports GaldeLio.MyriadCore6.Connections
Imports GaldeLio.MyriadCore6.CoreClasses
Imports GaldeLio.MyriadCore6.Connections.Responses
Imports Microsoft.AspNet.SignalR.Client
Imports Newtonsoft.Json.Linq

Namespace Connections.SignalR

    ''' <summary>
    ''' The SignalR side shared by the clients of the Remote Edit Server (ResClient) and of the
    ''' on-air playout (PlayoutManagerClient): it opens the hub connection, hands the server's
    ''' calls to the callback interface the client implements, tracks the connection state and
    ''' runs the Do*WorkAsync steps of the subclass as the connection starts, drops and closes.
    ''' </summary>
    Public MustInherit Class RemoteClientConnectionBase
        Implements INotifyPropertyChanged

        ''' <summary>
        ''' Port of the playout's service host (PlayoutSettingsCore.ServiceHostHttpPort), used when
        ''' the address names none.
        ''' </summary>
        Public Const DEFAULT_SERVER_PORT As Integer = 9180

        Private Const RECONNECT_DELAY_MILLISECONDS As Integer = 5000

        Public Enum ClientConnectionTypeEnum
            PlayoutManager = 0
            RemoteEditServer = 1
        End Enum

        ''' <summary>
        ''' Raised on each change of ConnectionState.
        ''' </summary>
        Public Class StateChangeEventArgs
            Inherits EventArgs

            Public Property OldState As ConnectionStateEnum
            Public Property NewState As ConnectionStateEnum

            Public Sub New()
            End Sub

            Public Sub New(oldState As ConnectionStateEnum, newState As ConnectionStateEnum)
                Me.OldState = oldState
                Me.NewState = newState
            End Sub
        End Class

        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
        Public Event ConnectionStateChanged(sender As Object, e As StateChangeEventArgs)

        Protected _Connection As HubConnection
        Protected _HubProxy As IHubProxy
        Protected _ApplicationType As ClientApplicationTypeEnum
        Protected _MultiStationId As Integer = -1
        ''' <summary>
        ''' The split station a connection was asked for by its external reference; cleared when a
        ''' station is asked for by id.
        ''' </summary>
        Protected _SplitExternalReference As String

        Private _ServerAddress As String
        Private _DisconnectRequested As Boolean

        Public Sub New(applicationType As ClientApplicationTypeEnum)
            _ApplicationType = applicationType
        End Sub

#Region "Properties"

        Public ReadOnly Property ApplicationType As ClientApplicationTypeEnum
            Get
                Return _ApplicationType
            End Get
        End Property

        Public Property ClientConnectionType As ClientConnectionTypeEnum = ClientConnectionTypeEnum.PlayoutManager

        Public Property AutoLogin As Boolean = True

        ''' <summary>
        ''' Reconnect by itself when the server closes the connection; a DisconnectAsync call
        ''' never reconnects.
        ''' </summary>
        Public Property AutoReconnect As Boolean = True

        ''' <summary>
        ''' The connection reaches the playout through the Remote Edit Server rather than directly.
        ''' </summary>
        Public Property ConnectingViaRESProxy As Boolean

        ''' <summary>
        ''' The server's http base ("http://server:9180") that the hub and the file transfer
        ''' calls start from.
        ''' </summary>
        Public Property ResolvedServerBasePath As String

        ''' <summary>
        ''' The address last connected to, as given.
        ''' </summary>
        Public ReadOnly Property ServerAddress As String
            Get
                Return _ServerAddress
            End Get
        End Property

        ''' <summary>
        ''' The server's version, as it reported it once connected; Nothing when it reported none.
        ''' </summary>
        Public Property RemoteApplicationVersion As ApplicationVersion

        ''' <summary>
        ''' The id of the hub connection, which the server's web calls take as the session.
        ''' </summary>
        Public Function GetConnectionId() As String
            Return _Connection?.ConnectionId
        End Function

        Private _ConnectionState As ConnectionStateEnum = ConnectionStateEnum.Closed

        Public Property ConnectionState As ConnectionStateEnum
            Get
                Return _ConnectionState
            End Get
            Protected Set(value As ConnectionStateEnum)
                If _ConnectionState = value Then Return
                Dim oldState As ConnectionStateEnum = _ConnectionState
                _ConnectionState = value
                NotifyPropertyChanged(NameOf(ConnectionState))
                RaiseEvent ConnectionStateChanged(Me, New StateChangeEventArgs(oldState, value))
            End Set
        End Property

        Protected Overridable ReadOnly Property HubName As String
            Get
                Select Case ClientConnectionType
                    Case ClientConnectionTypeEnum.RemoteEditServer
                        Return "RemoteEditServerHub"
                    Case Else
                        Return "PlayoutManagerHub"
                End Select
            End Get
        End Property

        Protected Sub NotifyPropertyChanged(propName As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
        End Sub

#End Region

#Region "Steps of the subclass"

        ''' <summary>
        ''' Runs before the hub connection is made.
        ''' </summary>
        Protected Overridable Function DoStartingConnectionWorkAsync() As Task
            Return Task.CompletedTask
        End Function

        ''' <summary>
        ''' Runs once the hub connection is up; anything but Ok leaves the state short of Ready.
        ''' </summary>
        Protected Overridable Function DoConnectionStartedWorkAsync(silentMode As Boolean) As Task(Of ConnectResultEnum)
            Return Task.FromResult(ConnectResultEnum.Ok)
        End Function

        Protected Overridable Function DoDisconnectingWorkAsync() As Task
            Return Task.CompletedTask
        End Function

        Protected Overridable Function DoDisconnectedWorkAsync() As Task
            Return Task.CompletedTask
        End Function

        Protected Overridable Function DoReconnectedWorkAsync() As Task
            Return Task.CompletedTask
        End Function

        Protected Overridable Function DoConnectionClosedWorkAsync() As Task
            Return Task.CompletedTask
        End Function

#End Region

#Region "Connect and disconnect"

        ''' <summary>
        ''' "server", "server:port" or a full http(s) address; the port defaults to 9180.
        ''' </summary>
        Public Shared Function ResolveServerBasePath(serverAddress As String) As String
            Dim address As String = serverAddress.Trim().TrimEnd("/"c)
            If address.Contains("://") Then Return address
            If address.Contains(":") Then Return "http://" & address
            Return "http://" & address & ":" & DEFAULT_SERVER_PORT.ToString(CultureInfo.InvariantCulture)
        End Function

        Protected Async Function ConnectInternalAsync(serverAddress As String, silentMode As Boolean) As Task(Of EnumResult(Of ConnectResultEnum))
            EnterMethod()
            If String.IsNullOrWhiteSpace(serverAddress) Then
                ExitMethod("No address")
                Return New EnumResult(Of ConnectResultEnum)(ConnectResultEnum.InvalidParameter)
            End If
            If _Connection IsNot Nothing AndAlso (ConnectionState = ConnectionStateEnum.Connected OrElse ConnectionState = ConnectionStateEnum.Ready) Then
                ExitMethod("Already connected")
                Return New EnumResult(Of ConnectResultEnum)(ConnectResultEnum.AlreadyConnected)
            End If

            _DisconnectRequested = False
            _ServerAddress = serverAddress
            ResolvedServerBasePath = ResolveServerBasePath(serverAddress)
            ConnectionState = ConnectionStateEnum.Connecting

            Try
                Await DoStartingConnectionWorkAsync()

                Dim queryString As New Dictionary(Of String, String) From {
                    {"ApplicationType", CInt(_ApplicationType).ToString(CultureInfo.InvariantCulture)},
                    {"MultiStationId", _MultiStationId.ToString(CultureInfo.InvariantCulture)}}
                Dim connection As New HubConnection(ResolvedServerBasePath, queryString)
                connection.JsonSerializer.SerializationBinder = New SuiteTypesBinder()
                _HubProxy = connection.CreateHubProxy(HubName)
                RegisterCallbacks(_HubProxy)
                AddHandler connection.StateChanged, AddressOf Connection_StateChanged
                AddHandler connection.Reconnected, AddressOf Connection_Reconnected
                AddHandler connection.Closed, AddressOf Connection_Closed
                _Connection = connection

                Await connection.Start()
            Catch ex As Exception
                Dim failMessage As String = ReportError(String.Format("connecting to {0}", ResolvedServerBasePath), ex, silentMode, False)
                ReleaseConnection()
                ConnectionState = ConnectionStateEnum.Faulted
                ExitMethod("Failed")
                Return New EnumResult(Of ConnectResultEnum)(ConnectResultEnum.CommunicationError, failMessage)
            End Try

            ConnectionState = ConnectionStateEnum.Connected
            Dim startedResult As ConnectResultEnum = Await DoConnectionStartedWorkAsync(silentMode)
            If startedResult <> ConnectResultEnum.Ok Then
                ExitMethod(startedResult.ToString)
                Return New EnumResult(Of ConnectResultEnum)(startedResult)
            End If

            ConnectionState = ConnectionStateEnum.Ready
            ExitMethod("Ready")
            Return New EnumResult(Of ConnectResultEnum)(ConnectResultEnum.Success)
        End Function

        Public Async Function DisconnectAsync() As Task
            If _Connection Is Nothing Then Return
            _DisconnectRequested = True
            Try
                Await DoDisconnectingWorkAsync()
            Catch ex As Exception
                ReportError("preparing to disconnect", ex, True, False)
            End Try

            ReleaseConnection()
            ConnectionState = ConnectionStateEnum.Disconnected
            Await ClosedWorkAsync()
        End Function

        Private Sub ReleaseConnection()
            Dim connection As HubConnection = _Connection
            _HubProxy = Nothing
            _Connection = Nothing
            If connection Is Nothing Then Return
            RemoveHandler connection.StateChanged, AddressOf Connection_StateChanged
            RemoveHandler connection.Reconnected, AddressOf Connection_Reconnected
            RemoveHandler connection.Closed, AddressOf Connection_Closed
            Try
                connection.Stop()
                connection.Dispose()
            Catch ex As Exception
                ___BRDebug.AppendException2(ex)
            End Try
        End Sub

        Private Async Function ClosedWorkAsync() As Task
            Try
                Await DoConnectionClosedWorkAsync()
                Await DoDisconnectedWorkAsync()
            Catch ex As Exception
                ReportError("closing the connection", ex, True, False)
            End Try
        End Function

        Private Sub Connection_StateChanged(change As StateChange)
            If change.NewState = Microsoft.AspNet.SignalR.Client.ConnectionState.Reconnecting Then
                ConnectionState = ConnectionStateEnum.Retrying
            End If
        End Sub

        Private Async Sub Connection_Reconnected()
            ConnectionState = ConnectionStateEnum.Ready
            Try
                Await DoReconnectedWorkAsync()
            Catch ex As Exception
                ReportError("restoring the connection", ex, True, False)
            End Try
        End Sub

        ''' <summary>
        ''' The server has gone for good (SignalR's own retries are over): the client is closed and,
        ''' with AutoReconnect, connects again to the same address until it succeeds or is told to
        ''' disconnect.
        ''' </summary>
        Private Async Sub Connection_Closed()
            ReleaseConnection()
            ConnectionState = ConnectionStateEnum.Disconnected
            Await ClosedWorkAsync()

            Do While AutoReconnect AndAlso Not _DisconnectRequested
                Await Task.Delay(RECONNECT_DELAY_MILLISECONDS)
                If _DisconnectRequested OrElse _Connection IsNot Nothing Then Exit Do
                Dim result As EnumResult(Of ConnectResultEnum) = Await ConnectInternalAsync(_ServerAddress, True)
                If result.Result = ConnectResultEnum.Success OrElse result.Result = ConnectResultEnum.AlreadyConnected Then Exit Do
            Loop
        End Sub

        ''' <summary>
        ''' Each method of the callback interfaces this client implements (IPlayoutManagerCallback...)
        ''' is called when the server sends it by name.
        ''' </summary>
        Private Sub RegisterCallbacks(hubProxy As IHubProxy)
            For Each callbackInterface As Type In Me.GetType().GetInterfaces().Where(Function(i) i.Name.EndsWith("Callback", StringComparison.Ordinal))
                For Each callbackMethod As MethodInfo In callbackInterface.GetMethods()
                    Dim method As MethodInfo = callbackMethod
                    Dim subscription = hubProxy.Subscribe(method.Name)
                    AddHandler subscription.Received, Sub(args As IList(Of JToken)) InvokeCallback(hubProxy, method, args)
                Next
            Next
        End Sub

        Private Sub InvokeCallback(hubProxy As IHubProxy, method As MethodInfo, args As IList(Of JToken))
            Try
                Dim parameters As ParameterInfo() = method.GetParameters()
                Dim values(parameters.Length - 1) As Object
                For index As Integer = 0 To parameters.Length - 1
                    If index < args.Count AndAlso args(index) IsNot Nothing Then
                        values(index) = args(index).ToObject(parameters(index).ParameterType, hubProxy.JsonSerializer)
                    End If
                Next
                method.Invoke(Me, values)
            Catch ex As Exception
                ReportError(String.Format("handling the server call {0}", method.Name), ex, True, False)
            End Try
        End Sub

#End Region

        ''' <summary>
        ''' Binds the type names of a reply read with TypeNameHandling.Auto to the suite's own
        ''' types alone, with generic arguments that are the suite's own types or simple values.
        ''' </summary>
        Private Class SuiteTypesBinder
            Inherits Newtonsoft.Json.Serialization.DefaultSerializationBinder

            Public Overrides Function BindToType(assemblyName As String, typeName As String) As Type
                Dim boundType As Type = If(IsSuiteAssembly(assemblyName), MyBase.BindToType(assemblyName, typeName), Nothing)
                If boundType Is Nothing OrElse Not IsSuiteType(boundType) Then
                    Throw New Newtonsoft.Json.JsonSerializationException(String.Format("The type {0}, {1} is not one of the suite's own types.", typeName, assemblyName))
                End If
                Return boundType
            End Function

            Private Shared Function IsSuiteAssembly(assemblyName As String) As Boolean
                Return assemblyName IsNot Nothing AndAlso assemblyName.StartsWith("GaldeLio.", StringComparison.Ordinal)
            End Function

            Private Shared Function IsSuiteType(candidate As Type) As Boolean
                Return (IsSuiteAssembly(candidate.Assembly.GetName().Name) OrElse candidate.IsPrimitive OrElse candidate Is GetType(String)) AndAlso
                    candidate.GenericTypeArguments.All(AddressOf IsSuiteType)
            End Function
        End Class

    End Class

End Namespace
