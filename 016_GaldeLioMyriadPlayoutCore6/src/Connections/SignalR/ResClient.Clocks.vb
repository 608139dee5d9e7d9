' Forwards clock reads, writes and deletes, and station attribute uploads, to a remote server hub
' through the shared _HubProxy, and returns each reply as a result object. Every method has the
' same shape: if _HubProxy is Nothing it returns a failure carrying the not-connected message
' without calling anything. Otherwise it awaits the named hub method with its arguments passed in
' order. Any exception is caught and turned into a failure result, so callers test the result
' rather than catch errors.
Imports GaldeLio.Common6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.Schedule
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadPlayoutCore6.Connections
Imports Microsoft.AspNet.SignalR.Client


Namespace Connections.SignalR
    Partial Public Class ResClient
        Inherits RemoteClientConnectionBase

#Region "Connection Actions - Start and Stop once the server connection has been achieved"

        ''' <summary>
        ''' Nothing extra is done once the connection starts; awaiting an already completed task
        ''' lets this Async override finish at once.
        ''' </summary>
        Protected Overrides Async Function DoStartingConnectionWorkAsync() As Task
            Await Task.CompletedTask
        End Function

#End Region

#Region "R&R ReadAllStationAttributes Property Notifier Updates on the Server - Upload Recalculated Data to Enable Server Updates to Connected Clients"

        Public Async Function WriteAllStationAttributes(stationId As Integer, allAttributes As List(Of StationAttribute), setLastModifiedDateUtc As Date) As Task(Of BooleanResult)
            Dim result As BooleanResult

            ' A missing proxy means no connection, so the caller gets a failed result instead of a
            ' null reference error.
            If _HubProxy Is Nothing Then
                result = New BooleanResult() With
                {
                    .FailMessage = My.Resources.GeneralResources.NotConnectedText
                }
                Return result
            End If

            Try
                ' The string must match the server's hub method name, and the three arguments are
                ' sent in this order.
                result = Await _HubProxy.Invoke(Of BooleanResult)("WriteAllStationAttributes", stationId, allAttributes, setLastModifiedDateUtc)
            Catch ex As Exception
                ' This failure is built straight from the exception, without going through
                ' ___BRDebug.ReportError as the clock methods below do.
                result = New BooleanResult(ex)
            End Try

            Return result
        End Function

#End Region

#Region "Clock"

        Public Async Function ReadClockInfosAsync(stationId As Integer, includeDeleted As Boolean) As Task(Of ObjectResult(Of List(Of ClockInfo)))
            Dim result As ObjectResult(Of List(Of ClockInfo))

            If _HubProxy Is Nothing Then
                result = New ObjectResult(Of List(Of ClockInfo)) With
                {
                    .FailMessage = My.Resources.GeneralResources.NotConnectedText
                }
                Return result
            End If

            Try
                ' The hub method here is ReadAllClockInfos, not the local method name.
                ' includeDeleted is passed through unchanged.
                result = Await _HubProxy.Invoke(Of ObjectResult(Of List(Of ClockInfo)))("ReadAllClockInfos", stationId, includeDeleted)
            Catch ex As Exception
                ' ReportError returns the text that becomes the result's failure message, so the
                ' reported and returned messages match.
                Dim failMessage As String = ___BRDebug.ReportError("reading the Clock information from the remote connection", ex, True, False)
                result = New ObjectResult(Of List(Of ClockInfo))(failMessage, ex)
            End Try

            Return result
        End Function

        Public Async Function ReadClockAsync(clockReference As Integer, attributesStationId As Integer, expandClockInClock As Boolean) As Task(Of ObjectResult(Of Clock))
            Dim result As ObjectResult(Of Clock)

            If _HubProxy Is Nothing Then
                result = New ObjectResult(Of Clock)() With
                {
                    .FailMessage = My.Resources.GeneralResources.NotConnectedText
                }
                Return result
            End If

            Try
                ' attributesStationId and expandClockInClock are only passed on to the server,
                ' which decides how to use them.
                result = Await _HubProxy.Invoke(Of ObjectResult(Of Clock))("ReadClock", clockReference, attributesStationId, expandClockInClock)
            Catch ex As Exception
                Dim failMessage As String = ___BRDebug.ReportError("reading the Clock from the remote connection", ex, True, False)
                result = New ObjectResult(Of Clock)(failMessage, ex)
            End Try

            Return result
        End Function

        Public Async Function WriteClockAsync(clock As Clock, flags As Storage.WriteFlags) As Task(Of IntegerResult)
            Dim result As IntegerResult

            If _HubProxy Is Nothing Then
                result = New IntegerResult() With
                {
                    .FailMessage = My.Resources.GeneralResources.NotConnectedText
                }
                Return result
            End If

            Try
                ' The server method taking the write flags is WriteClockWithFlags. The
                ' IntegerResult comes back exactly as the hub returns it.
                result = Await _HubProxy.Invoke(Of IntegerResult)("WriteClockWithFlags", clock, flags)
            Catch ex As Exception
                Dim failMessage As String = ___BRDebug.ReportError("writing the Clock to the remote connection", ex, True, False)
                ' On failure the integer value is 0. FailMessage is set after construction, so the
                ' reported text replaces whatever message the constructor built from the
                ' exception.
                result = New IntegerResult(0, ex) With {.FailMessage = failMessage}
            End Try

            Return result
        End Function

        Public Async Function DeleteClockAsync(stationId As Integer, clockReference As Integer) As Task(Of BooleanResult)
            Dim result As BooleanResult

            If _HubProxy Is Nothing Then
                result = New BooleanResult() With
                {
                    .FailMessage = My.Resources.GeneralResources.NotConnectedText
                }
                Return result
            End If

            Try
                ' Both the station and the clock reference go to the server's DeleteClock method,
                ' in that order.
                result = Await _HubProxy.Invoke(Of BooleanResult)("DeleteClock", stationId, clockReference)
            Catch ex As Exception
                Dim failMessage As String = ___BRDebug.ReportError("deleting the Clock over the remote connection", ex, True, False)
                result = New BooleanResult(failMessage, ex)
            End Try

            Return result
        End Function

#End Region


    End Class

End Namespace
