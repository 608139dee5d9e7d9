' Client connection to the GaldeLio Hardware Service ("HardCore"), a SignalR hub that drives studio
' hardware lines. The hub calls are those of IHardcoreSRHub; the service calls back through the
' IHardwareCallbackHttp methods below.
Imports Microsoft.AspNet.SignalR.Client

Public Class Connection
    Implements IHardwareCallbackHttp

    ''' <summary>
    ''' The hub's name on the service, that of its IHardcoreSRHub contract.
    ''' </summary>
    Friend Const HubName As String = "HardcoreSRHub"

    Private _HubConnection As HubConnection
    Private _HubProxy As IHubProxy
    Private _State As HardwareCommunicationState = HardwareCommunicationState.Created
    Private ReadOnly _ClientIdKey As String
    Private ReadOnly _ClientIp As String

    Public Property Server As ServerInfo

    ''' <summary>
    ''' The name this client registers under; the service hands it back as the client key of its
    ''' callbacks.
    ''' </summary>
    Public ReadOnly Property ClientReference As String

    Public Property ClientHandle As Integer = CInt(HardwareShared.InvalidClientHandle)

    Public Event Connected(sender As Object, e As EventArgs)
    Public Event Disconnected(sender As Object, e As EventArgs)
    Public Event DeviceUnavailable(sender As Object, e As HardwareServerEventArgs)
    Public Event OnServiceTerminating(sender As Object, e As HardwareServerEventArgs)
    Public Event HardwareEventsReceived(sender As Object, e As HardwareEventArgs)
    Public Event ConfigurationChanged(sender As Object, e As HardwareConfigEventArgs)

    Public Sub New(server As ServerInfo, clientReference As String, clientIdKey As String, clientIp As String)
        Me.Server = server
        Me.ClientReference = clientReference
        _ClientIdKey = clientIdKey
        _ClientIp = clientIp
    End Sub

    Public ReadOnly Property ConnectionState As HardwareCommunicationState
        Get
            Return _State
        End Get
    End Property

    ''' <summary>
    ''' Opens the hub and registers this client. Returns ConnectionSuccessful, or the service's
    ''' refusal, TimedOut or CommunicationError.
    ''' </summary>
    Public Async Function ConnectAsync() As Task(Of HardwareReturnCodeEnum)
        ___BRDebug.EnterMethod()
        Try
            Dim address As String = GetServiceAddressv6(Server?.Address, Server.Port, False)
            If address Is Nothing Then Return HardwareReturnCodeEnum.InvalidParameter

            _State = HardwareCommunicationState.Opening
            _HubConnection = New HubConnection(address)
            _HubProxy = _HubConnection.CreateHubProxy(HubName)
            _HubProxy.On(Of String, List(Of HardwareEvent))("HardwareEvents", AddressOf HardwareEvents)
            _HubProxy.On("ServiceTerminating", AddressOf ServiceTerminating)
            _HubProxy.On(Of List(Of HardwareDeviceInformation))("HardwareConfigurationChanged", AddressOf HardwareConfigurationChanged)
            AddHandler _HubConnection.Closed, AddressOf HubConnection_Closed

            Dim startTask As Task = _HubConnection.Start()
            If Await Task.WhenAny(startTask, Task.Delay(Server.OpenTimeout)) IsNot startTask Then
                _HubConnection.Stop()
                _State = HardwareCommunicationState.Faulted
                Return HardwareReturnCodeEnum.TimedOut
            End If
            Await startTask

            Dim registration = Await _HubProxy.Invoke(Of Common6.ObjectResult(Of ClientRegistrationResult))("RegisterHttp", RegistrationKey, ClientReference, _ClientIdKey, _ClientIp)
            If registration?.Result Is Nothing Then
                _HubConnection.Stop()
                _State = HardwareCommunicationState.Faulted
                Return HardwareReturnCodeEnum.CommunicationError
            End If
            If registration.Result.Result <> HardwareReturnCodeEnum.OK Then
                _HubConnection.Stop()
                _State = HardwareCommunicationState.Faulted
                Return registration.Result.Result
            End If

            ClientHandle = registration.Result.ClientHandle
            _State = HardwareCommunicationState.Connected
            RaiseEvent Connected(Me, EventArgs.Empty)
            Return HardwareReturnCodeEnum.ConnectionSuccessful

        Catch ex As Exception
            ___BRDebug.ReportError("Connecting to the Hardware Service", ex, True)
            _State = HardwareCommunicationState.Faulted
            Return HardwareReturnCodeEnum.CommunicationError
        Finally
            ___BRDebug.ExitMethod()
        End Try
    End Function

    ''' <summary>
    ''' Unregisters this client and closes the hub.
    ''' </summary>
    Public Async Function DisconnectAsync() As Task
        If _HubConnection Is Nothing Then Return
        _State = HardwareCommunicationState.Closing
        Try
            If _HubConnection.State = Microsoft.AspNet.SignalR.Client.ConnectionState.Connected Then
                Await _HubProxy.Invoke(Of Common6.ObjectResult(Of HardwareReturnCodeEnum))("UnregisterHttp", ClientReference)
            End If
        Catch ex As Exception
            ___BRDebug.ReportError("Unregistering from the Hardware Service", ex, True)
        End Try
        RemoveHandler _HubConnection.Closed, AddressOf HubConnection_Closed
        _HubConnection.Stop(Server.CloseTimeout)
        _HubConnection = Nothing
        _HubProxy = Nothing
        ClientHandle = CInt(HardwareShared.InvalidClientHandle)
        _State = HardwareCommunicationState.Closed
        RaiseEvent Disconnected(Me, EventArgs.Empty)
    End Function

    ''' <summary>
    ''' The devices the service offers, with their lines; an empty list when it can't be read.
    ''' </summary>
    Public Async Function GetDevicesAsync() As Task(Of List(Of HardwareDeviceInformation))
        If _HubProxy Is Nothing Then Return New List(Of HardwareDeviceInformation)
        Dim devices = Await _HubProxy.Invoke(Of Common6.ObjectResult(Of List(Of HardwareDeviceInformation)))("GetDevices")
        Return If(devices?.Result, New List(Of HardwareDeviceInformation))
    End Function

    ''' <summary>
    ''' Subscribes this client to the events of a device. A device the service reports as not
    ''' available raises DeviceUnavailable.
    ''' </summary>
    Public Async Function SubscribeToDeviceAsync(deviceReference As Integer) As Task(Of HardwareReturnCodeEnum)
        If _HubProxy Is Nothing Then Return HardwareReturnCodeEnum.NotRegistered
        Dim result = Await _HubProxy.Invoke(Of Common6.ObjectResult(Of HardwareReturnCodeEnum))("SubscribeToDevice", ClientReference, deviceReference)
        If result Is Nothing Then Return HardwareReturnCodeEnum.CommunicationError
        If result.Result = HardwareReturnCodeEnum.DeviceNotAvailable Then
            RaiseEvent DeviceUnavailable(Me, New HardwareServerEventArgs(ClientReference, Server))
        End If
        Return result.Result
    End Function

    ''' <summary>
    ''' Subscribes to a device, then reads the line's state and hands it on as a hardware event,
    ''' with currentLineState as the state the caller last knew.
    ''' </summary>
    Public Async Function SubscribeWithStateReturnAsync(deviceReference As Integer, lineIndex As Integer, currentLineState As Boolean) As Task(Of HardwareReturnCodeEnum)
        Dim resultCode As HardwareReturnCodeEnum = Await SubscribeToDeviceAsync(deviceReference)
        If resultCode <> HardwareReturnCodeEnum.OK AndAlso resultCode <> HardwareReturnCodeEnum.AlreadySubscribed Then Return resultCode

        Dim state = Await _HubProxy.Invoke(Of Common6.ObjectResult(Of HardwareLineStateEnum))("ReadLineState", ClientReference, deviceReference, lineIndex)
        If state Is Nothing Then Return HardwareReturnCodeEnum.CommunicationError
        If state.Exception IsNot Nothing OrElse Not String.IsNullOrEmpty(state.FailMessage) Then Return HardwareReturnCodeEnum.LineNotAvailable

        Dim isOn As Boolean = state.Result <> HardwareLineStateEnum.Clear AndAlso state.Result <> HardwareLineStateEnum.Invalid
        Dim previousState As HardwareLineStateEnum = If(currentLineState, HardwareLineStateEnum.Set, HardwareLineStateEnum.Clear)
        HardwareEvents(ClientReference, New List(Of HardwareEvent) From {
            New HardwareEvent(deviceReference, lineIndex, state.Result, previousState, isOn, currentLineState, Date.Now, Server)})
        Return HardwareReturnCodeEnum.OK
    End Function

    ''' <summary>
    ''' The state of a device's line as the service reads it; Invalid when it can't be read.
    ''' </summary>
    Public Async Function ReadLineStateAsync(deviceReference As Integer, lineIndex As Integer) As Task(Of HardwareLineStateEnum)
        If _HubProxy Is Nothing Then Return HardwareLineStateEnum.Invalid
        Dim state = Await _HubProxy.Invoke(Of Common6.ObjectResult(Of HardwareLineStateEnum))("ReadLineState", ClientReference, deviceReference, lineIndex)
        If state Is Nothing OrElse state.Exception IsNot Nothing OrElse Not String.IsNullOrEmpty(state.FailMessage) Then Return HardwareLineStateEnum.Invalid
        Return state.Result
    End Function

    ''' <summary>
    ''' Sets a device's line; a Pulse state lasts pulseDuration. Returns the service's code, or
    ''' NotRegistered or CommunicationError.
    ''' </summary>
    Public Async Function WriteLineStateAsync(deviceReference As Integer, lineIndex As Integer, newState As HardwareLineStateEnum, pulseDuration As TimeSpan) As Task(Of HardwareReturnCodeEnum)
        If _HubProxy Is Nothing Then Return HardwareReturnCodeEnum.NotRegistered
        Dim result = Await _HubProxy.Invoke(Of Common6.ObjectResult(Of HardwareReturnCodeEnum))("WriteLineState", ClientReference, deviceReference, lineIndex, newState, pulseDuration)
        If result Is Nothing Then Return HardwareReturnCodeEnum.CommunicationError
        Return result.Result
    End Function

    Public Sub HardwareEvents(ClientKey As String, Events As List(Of HardwareEvent)) Implements IHardwareCallbackHttp.HardwareEvents
        RaiseEvent HardwareEventsReceived(Me, New HardwareEventArgs(ClientKey, Events))
    End Sub

    Public Sub ServiceTerminating() Implements IHardwareCallbackHttp.ServiceTerminating
        _State = HardwareCommunicationState.Closed
        RaiseEvent OnServiceTerminating(Me, New HardwareServerEventArgs(ClientReference, Server))
    End Sub

    Public Sub HardwareConfigurationChanged(devices As List(Of HardwareDeviceInformation)) Implements IHardwareCallbackHttp.HardwareConfigurationChanged
        RaiseEvent ConfigurationChanged(Me, New HardwareConfigEventArgs(devices))
    End Sub

    Private Sub HubConnection_Closed()
        If _State = HardwareCommunicationState.Closing OrElse _State = HardwareCommunicationState.Closed Then Return
        _State = HardwareCommunicationState.Unavailable
        RaiseEvent Disconnected(Me, EventArgs.Empty)
    End Sub

End Class
