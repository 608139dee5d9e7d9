' Queries a remote media engine for its instance GUID, application information and machine name,
' and opens the connection to it. Each step branches on _EngineType between the gRPC client and
' the SignalR hub proxy. ConnectAsync stores _ServerAddress and _SilentMode, builds
' _ResolvedServerPath, then hands off to the start method for that transport. The reconnect
' handler reuses the stored _SilentMode when it sets up the media players again. The three query
' methods catch every exception and report failure only as False.
Imports System.ComponentModel
Imports System.Windows
Imports GaldeLio.Common6
Imports GaldeLio.MyriadCore6.Connections.Responses
Imports GaldeLio.MyriadCoreGrpc6
Imports Grpc.Core
Imports Microsoft.AspNet.SignalR.Client
Imports NodaTime

Partial Public Class MediaEngineRemote
    Implements INotifyPropertyChanged

#Region "Methods"

    Public Async Function GetRemoteMediaEngineInstanceGuidAsync() As Task(Of Boolean)
        Try
            Select Case _EngineType

                Case EngineTypeEnum.Grpc
                    Dim response = Await _GrpcClient.GetMediaEngineInstanceGuidAsync(New NoArgs())
                    ' Only a non-empty result is parsed. A failed TryParse writes Guid.Empty back
                    ' into InstanceGuid, while an empty result leaves the previous value in place.
                    If (response?.Result > "") Then Guid.TryParse(response.Result, InstanceGuid)

                Case EngineTypeEnum.SignalR
                    Dim response = Await _HubProxy.Invoke(Of ObjectResult(Of Guid))("GetMediaEngineInstanceGuid")
                    InstanceGuid = response?.Result

                Case Else
                    'invalid value
            End Select

            ' Success means InstanceGuid is non-empty, which may be a value kept from an earlier
            ' call.
            If Not Guid.Empty.Equals(InstanceGuid) Then Return True

            Return False
        Catch ex As Exception
            Return False
        End Try
    End Function

    Public Async Function GetRemoteMediaEngineInformationAsync() As Task(Of Boolean)
        Try
            Select Case _EngineType

                Case EngineTypeEnum.Grpc
                    Dim response = Await _GrpcClient.GetApplicationInformationAsync(New NoArgs())
                    RemoteApplicationInformation = response
                    Return True

                Case EngineTypeEnum.SignalR
                Case Else
            End Select
        Catch
        End Try

        ' Reached for SignalR, any other engine type or an exception, so stale information is
        ' cleared before False is returned.
        RemoteApplicationInformation = Nothing

        Return False
    End Function

    Public Async Function GetRemoteMediaEngineMachineNameAsync() As Task(Of Boolean)
        Try
            Select Case _EngineType
                Case EngineTypeEnum.Grpc
                    Dim response = Await _GrpcClient.GetMachineNameAsync(New NoArgs())
                    ' RemoteMachineName is overwritten only with a non-empty answer, so the check
                    ' below reflects whatever name is currently held.
                    If (response?.Result > "") Then RemoteMachineName = response?.Result

                Case EngineTypeEnum.SignalR

                Case Else
            End Select

            Return Not String.IsNullOrWhiteSpace(RemoteMachineName)
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Marks the connection as connected again and reruns media player setup in the silent mode
    ''' that ConnectAsync saved. Being an Async Sub, any failure in setup is not returned to a
    ''' caller.
    ''' </summary>
    Private Async Sub _Connection_Reconnected()
        ConnectionState = ConnectionStateEnum.Connected
        Await SetupMediaPlayersAsync(True, _SilentMode)

    End Sub

    ''' <summary>
    ''' Connect to Myriad Media Engine using server address.
    ''' </summary>
    Public Async Function ConnectAsync(serverAddress As String, silentMode As Boolean) As Task(Of EnumResult(Of ConnectResultEnum))
        ___BRDebug.EnterMethod2(DebugMode.Entrance Or DebugMode.Exit, $"serverAddress: '{serverAddress}'")

        ' An empty or whitespace address returns at once, before ConnectionState or any stored
        ' field changes.
        If String.IsNullOrWhiteSpace(serverAddress) Then
            ___BRDebug.ExitMethod2(DebugMode.Entrance Or DebugMode.Exit, "invalid parameter")
            Return New EnumResult(Of ConnectResultEnum)(ConnectResultEnum.InvalidParameter)
        End If

        CancelConnect = False
        Me.ConnectionState = ConnectionStateEnum.Connecting
        _ServerAddress = serverAddress
        _SilentMode = silentMode

        Dim port As Integer = 9181
        Dim machineName As String
        Dim colonPos As Integer

        machineName = ParseLine(_ServerAddress, 0, ":", colonPos, True, True)
        ' The name localhost is replaced by the IPv4 loopback address before it is used in the
        ' target path.
        If machineName.Equals("localhost", StringComparison.InvariantCultureIgnoreCase) Then machineName = "127.0.0.1"

        ' The port is read only when colonPos lies between 1 and one less than the address length;
        ' otherwise the default 9181 stays. A parsed 9180 is then mapped to 9181 as well.
        If (IsInRange(colonPos, 1, _ServerAddress.Length - 1)) Then port = CInt(Val(_ServerAddress.Substring(colonPos)))
        If (port = 9180) Then port = 9181

        ' The gRPC target uses the dns scheme with the resolved host and the port in invariant
        ' format.
        _ResolvedServerPath = $"dns:///{machineName}:{ToInvariantString(port)}"

        Select Case _EngineType
            Case EngineTypeEnum.SignalR
                Dim result As ConnectResultEnum = Await StartSignalRConnectionAsync(silentMode)
                ___BRDebug.ExitMethod2(DebugMode.Entrance Or DebugMode.Exit, "Result:" & result.ToString())
                Return New EnumResult(Of ConnectResultEnum)(result)

            Case EngineTypeEnum.Grpc
                Dim result As EnumResult(Of ConnectResultEnum) = Await StartGrpcConnectionAsync()
                If result Is Nothing Then
                    ___BRDebug.ExitMethod2(DebugMode.Entrance Or DebugMode.Exit, "no response")
                    Return New EnumResult(Of ConnectResultEnum)(ConnectResultEnum.NoResponse)
                End If

                Select Case result.Result
                    ' Connected and AlreadyConnected show nothing. Any other result shows a dialog
                    ' only when it carries a failure message and silentMode is off.
                    Case ConnectResultEnum.Connected, ConnectResultEnum.AlreadyConnected
                    Case Else
                        If result?.FailOrExceptionMessage() > "" AndAlso Not silentMode Then
                            MessageBox.Show($"{result.ToString}",
                                            ___BRGeneral.GetApplicationTitle(),
                                            MessageBoxButton.OK,
                                            MessageBoxImage.Exclamation)
                        End If
                End Select

                ___BRDebug.ExitMethod2(DebugMode.Entrance Or DebugMode.Exit, "Result:" & result.ToString())
                Return result

            Case Else
                ___BRDebug.ExitMethod2(DebugMode.Entrance Or DebugMode.Exit, "Invalid EngineType")
                ' An unrecognised engine type is reported as AccessError.
                Return New EnumResult(Of ConnectResultEnum)(ConnectResultEnum.AccessError)
        End Select
    End Function

#End Region

End Class
