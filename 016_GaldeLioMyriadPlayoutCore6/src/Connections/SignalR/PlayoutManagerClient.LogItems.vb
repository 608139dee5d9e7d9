' Forwards log-item operations to a remote playout server through a SignalR hub proxy: changing an
' item's chain type, deleting and restoring items, and reading display items by sequence range or
' by hour range. Every method first checks _HubProxy and returns False or Nothing when it is
' absent, so calls do nothing until a connection has set the proxy. Server replies arrive wrapped
' in BooleanResult or ObjectResult, and a missing wrapper maps to the same failure value.
' Exceptions are reported through ___BRDebug and also turn into that failure value, so callers
' cannot tell a failed call from a missing connection or a negative answer.
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.Common6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadCore6.Connections.Responses
Imports Microsoft.AspNet.SignalR.Client
Imports Newtonsoft.Json
Imports System.Threading
Imports Telerik.Windows.Controls
Imports GaldeLio.MyriadPublicData.Core

Namespace Connections.SignalR
    Partial Public Class PlayoutManagerClient
        Inherits RemoteClientConnectionBase
        Implements IPlayoutManagerCallback

#Region "ILogWithServer Implementation"

        Public Async Function LogSetItemChainTypeAsync(itemSequence As LogItemSequence,
                                                       newChainType As LogItemChainTypeEnum) As Task(Of Boolean)

            If _HubProxy Is Nothing Then
                Return False
            End If

            ' Atomic increment because overlapping async calls may update the counter together; it
            ' is counted before the invoke, so failed attempts are included too.
            Interlocked.Increment(_LogSetChainTypeCount)
            Try
                'Begin Code
                Dim result = Await _HubProxy.Invoke(Of BooleanResult)("LogSetItemChainType", itemSequence, newChainType)
                ' A null wrapper from the hub is treated as failure rather than dereferenced.
                If result Is Nothing Then Return False
                Return result.Result
                'End Code
            Catch ex As Exception
                ' The report names both the sequence and the requested chain type, and the error
                ' is swallowed after reporting.
                ___BRDebug.ReportError($"Setting Log Item Chain Type { itemSequence.ToString} to { newChainType }", ex, True, False)
                Return False
            End Try

        End Function

#End Region

        ''' <summary>
        ''' Passes the EnumResult from ConnectInternalAsync back unchanged.
        ''' </summary>
        Public Async Function ConnectAsync(serverAddress As String, silentMode As Boolean) As Task(Of EnumResult(Of ConnectResultEnum))
            Return Await ConnectInternalAsync(serverAddress, silentMode)
        End Function

#Region "ILogWithServer Implementation"

        ''' <summary>
        ''' Both flags are sent to the server as given; this client does not interpret them.
        ''' </summary>
        Public Async Function LogDeleteLogItemAsync(reference As Integer,
                                                    softDelete As Boolean,
                                                    deleteVoiceLink As Boolean) As Task(Of Boolean)

            If _HubProxy Is Nothing Then
                Return False
            End If

            Try
                'Begin Code
                Dim result = Await _HubProxy.Invoke(Of BooleanResult)("LogDeleteLogItem", reference, softDelete, deleteVoiceLink)
                If result Is Nothing Then Return False
                Return result.Result
                'End Code
            Catch ex As Exception
                ' The message gains a "Soft" prefix only for soft deletes, e.g. a soft delete of
                ' reference 42 reports soft deleting log item 42.
                ___BRDebug.ReportError($"{If(softDelete, "Soft ", "")} Deleting Log Item {reference.ToString}", ex, True, False)
                Return False
            End Try

        End Function

#End Region

#Region "ILogWithServer Implementation"

        ''' <summary>
        ''' Follows the same proxy check, null mapping and error handling as the delete call.
        ''' </summary>
        Public Async Function LogRestoreLogItem(reference As Integer) As Task(Of Boolean)

            If _HubProxy Is Nothing Then
                Return False
            End If

            Try
                'Begin Code
                Dim result = Await _HubProxy.Invoke(Of BooleanResult)("LogRestoreLogItem", reference)
                If result Is Nothing Then Return False
                Return result.Result
                'End Code
            Catch ex As Exception
                ___BRDebug.ReportError($"Restoring Log Item {reference.ToString}", ex, True, False)
                Return False
            End Try

        End Function

#End Region

#Region "ILogWithServer Implementation"

        ''' <summary>
        ''' Returns Nothing when there is no proxy, on an exception, and when the server sends no
        ''' wrapper, so callers must null-check.
        ''' </summary>
        Public Async Function LogReadDisplayItemsAsync(startSequence As LogItemSequence, endSequence As LogItemSequence) As Task(Of ILog.ReadItemsResult)

            If _HubProxy Is Nothing Then
                Return Nothing
            End If

            Try
                Dim result = Await _HubProxy.Invoke(Of ObjectResult(Of ILog.ReadItemsResult))("LogReadDisplayItems", startSequence, endSequence)

                ' The null-conditional returns Nothing for a missing wrapper instead of throwing.
                Return result?.Result

            Catch ex As Exception
                ___BRDebug.ReportError($"Reading Log Item DisplayItems from { startSequence.ToString } to { endSequence.ToString }", ex, True, False)
                Return Nothing
            End Try

        End Function

#End Region

#Region "ILogWithServer Implementation"

        ''' <summary>
        ''' Takes plain integer sequence bases rather than LogItemSequence values, and forwards
        ''' populateMissingSequences untouched.
        ''' </summary>
        Public Async Function LogReadDisplayItemsForHoursAsync(startSequenceBase As Integer, endSequenceBase As Integer, populateMissingSequences As Boolean) As Task(Of LogItems)

            If _HubProxy Is Nothing Then
                Return Nothing
            End If

            Try
                Dim result = Await _HubProxy.Invoke(Of ObjectResult(Of LogItems))("LogReadDisplayItemsForHours", startSequenceBase, endSequenceBase, populateMissingSequences)

                Return result?.Result

            Catch ex As Exception
                ' Logs the requested range and returns Nothing, matching the other read method.
                ___BRDebug.ReportError($"Reading Log Item DisplayItems for hours from { startSequenceBase } to { endSequenceBase }", ex, True, False)
                Return Nothing
            End Try

        End Function

#End Region

    End Class
End Namespace
