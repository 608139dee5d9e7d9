' Enrols this playout client in a split arrangement through hub calls, either as controller or as
' slave, and lets it ask the controller for the split's status. Each method first checks _HubProxy
' and returns a failed result carrying the not-connected message instead of throwing. Any
' exception from the remote call is passed to ___BRDebug.ReportError, and the returned text
' becomes the FailMessage of a failed result. The register methods record the role flag and the
' registration info only when the hub answers True. The unregister methods clear them whenever the
' call returns, whatever its result. ConnectAsync sets the station identity before connecting.
Imports System.Threading.Tasks
Imports GaldeLio.MyriadCore6.CallBacks
Imports GaldeLio.MyriadCore6.Connections
Imports GaldeLio.MyriadCore6.Connections.Responses
Imports GaldeLio.MyriadCore6.Directory
Imports GaldeLio.MyriadCore6.Entries
Imports GaldeLio.MyriadCore6.SmoothStreaming
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadPlayoutCore6.Connections.MyriadNetwork
Imports GaldeLio.MyriadPlayoutCore6.Entries
Imports GaldeLio.Common6

Namespace Connections.SignalR

    Partial Public Class PlayoutManagerClient
        Inherits RemoteClientConnectionBase
        Implements IPlayoutManagerCallback

#Region "ISplits"

        ''' <summary>
        ''' Register ourselves with the system as a Split Controller
        ''' <param name="info">Status information for other Slaves</param>
        ''' </summary>
        ''' <remarks></remarks>
        Public Async Function RegisterAsSplitControllerAsync(info As ISplitManager.SplitsRegisterInformation) As Task(Of BooleanResult)
            ' Without a hub proxy there is no connection to invoke on, so the caller gets a False
            ' result with the not-connected text rather than a null reference failure.
            If _HubProxy Is Nothing Then Return (New BooleanResult(False) With {.FailMessage = MyriadDatabaseCore6.My.Resources.RemoteResources.NotConnectedToRemoteSystemText})

            Try

                Dim result = Await _HubProxy.Invoke(Of BooleanResult)("SplitsRegisterAsController", info)

                ' result?.Result is Nothing when the hub returns no object, and If treats that as
                ' False, so no role is recorded. The Nothing result is still handed back to the
                ' caller unchanged.
                If result?.Result Then
                    _IsSplitController = True
                    ' The info is kept alongside the flag so the class holds both what role it
                    ' registered for and the details it sent.
                    _SplitControllerRegisterInformation = info
                End If

                Return result

            Catch ex As Exception
                ' The report's return value is reused as the failure text, so the caller sees the
                ' same message that was reported.
                Dim FailMessage = ___BRDebug.ReportError("Registering as the Split Controller", ex, True, False)
                Return (New BooleanResult(False) With {.FailMessage = FailMessage})
            End Try
        End Function

        ''' <summary>
        ''' Unregister ourselves with the system as a Split Controller
        ''' </summary>
        ''' <remarks></remarks>
        Public Async Function UnRegisterAsSplitControllerAsync() As Task(Of BooleanResult)
            If _HubProxy Is Nothing Then Return (New BooleanResult(False) With {.FailMessage = MyriadDatabaseCore6.My.Resources.RemoteResources.NotConnectedToRemoteSystemText})

            Try

                Dim result = Await _HubProxy.Invoke(Of BooleanResult)("SplitsUnRegisterAsController")

                ' Local state is cleared even if the hub answers False or Nothing. Only an
                ' exception, which skips these lines, leaves the controller flag and info as they
                ' were.
                _IsSplitController = False
                _SplitControllerRegisterInformation = Nothing

                Return result

            Catch ex As Exception
                Dim FailMessage = ___BRDebug.ReportError("Unregistering as the Split Controller", ex, True, False)
                Return (New BooleanResult(False) With {.FailMessage = FailMessage})
            End Try
        End Function

        ''' <summary>
        ''' We pass our Server Address and our MultiStation ID to the remote end
        ''' to indentify where the request came from.
        ''' </summary>
        ''' <param name="serverAddress"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Async Function ConnectAsync(serverAddress As String, multiStationId As Int32, silentMode As Boolean) As Task(Of EnumResult(Of ConnectResultEnum))
            ' Both fields are set before ConnectInternalAsync runs so they are in place during the
            ' connection. Setting _SplitExternalReference to Nothing discards any value left from
            ' an earlier connection.
            _MultiStationId = multiStationId
            _SplitExternalReference = Nothing
            Return Await ConnectInternalAsync(serverAddress, silentMode)
        End Function

        ''' <summary>
        ''' Register ourselves with the system as a Split Slave
        ''' </summary>
        ''' <remarks></remarks>
        Public Async Function RegisterAsSplitSlaveAsync(info As ISplitManager.SplitsRegisterInformation) As Task(Of BooleanResult)
            If _HubProxy Is Nothing Then Return (New BooleanResult(False) With {.FailMessage = MyriadDatabaseCore6.My.Resources.RemoteResources.NotConnectedToRemoteSystemText})

            Try

                Dim result = Await _HubProxy.Invoke(Of BooleanResult)("SplitsRegisterAsSlave", info)

                ' Slave state lives in fields separate from the controller ones, so registering as
                ' a slave does not change _IsSplitController.
                If result?.Result Then
                    _IsSplitSlave = True
                    _SplitSlaveRegisterInformation = info
                End If

                Return result

            Catch ex As Exception
                Dim FailMessage = ___BRDebug.ReportError("Registering as a Split Slave", ex, True, False)
                Return (New BooleanResult(False) With {.FailMessage = FailMessage})
            End Try
        End Function

        ''' <summary>
        ''' Unregister ourselves with the system as a Split Slave
        ''' </summary>
        ''' <remarks></remarks>
        Public Async Function UnRegisterAsSplitSlaveAsync() As Task(Of BooleanResult)
            If _HubProxy Is Nothing Then Return (New BooleanResult(False) With {.FailMessage = MyriadDatabaseCore6.My.Resources.RemoteResources.NotConnectedToRemoteSystemText})

            Try

                Dim result = Await _HubProxy.Invoke(Of BooleanResult)("SplitsUnRegisterAsSlave")

                ' As with the controller, the slave flag and info are cleared whenever the hub
                ' call returns, regardless of its result.
                _IsSplitSlave = False
                _SplitSlaveRegisterInformation = Nothing

                Return result

            Catch ex As Exception
                Dim FailMessage = ___BRDebug.ReportError("Unregistering as a Split Slave", ex, True, False)
                Return (New BooleanResult(False) With {.FailMessage = FailMessage})
            End Try
        End Function

        ''' <summary>
        ''' Request all information about the Split from the Controller
        ''' </summary>
        ''' <remarks></remarks>
        Public Async Function SplitsGetSplitStatus() As Task(Of ObjectResult(Of MyriadCore6.Connections.SplitStatus))
            ' The failed result is built by setting only FailMessage, with no status object
            ' attached.
            If _HubProxy Is Nothing Then Return (New ObjectResult(Of MyriadCore6.Connections.SplitStatus) With {.FailMessage = MyriadDatabaseCore6.My.Resources.RemoteResources.NotConnectedToRemoteSystemText})

            Try

                ' The status object is passed back exactly as the hub delivers it, and no local
                ' split state is read or changed here.
                Dim result = Await _HubProxy.Invoke(Of ObjectResult(Of MyriadCore6.Connections.SplitStatus))("SplitsGetSplitStatus")

                Return result

            Catch ex As Exception
                Dim FailMessage = ___BRDebug.ReportError("Registering as the Split Controller", ex, True, False)
                Return (New ObjectResult(Of MyriadCore6.Connections.SplitStatus) With {.FailMessage = FailMessage})
            End Try
        End Function

#End Region

    End Class

End Namespace
