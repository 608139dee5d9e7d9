' Wraps remote hub calls for clock assignment sets and for login in async methods that return
' result objects instead of throwing. Each method first checks the shared hub proxy and, if it is
' missing, returns a not-connected failure without contacting the server. Otherwise it invokes a
' named server method with its arguments and hands back the server's result unchanged. Any
' exception from the call is reported through the debug helper and turned into a failed result, so
' callers inspect the result rather than catch.
Imports System.Data.SqlClient
Imports Microsoft.AspNet.SignalR.Client
Imports GaldeLio.Common6
Imports GaldeLio.MyriadCore6.Connections
Imports GaldeLio.MyriadCore6.Connections.RES
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.Schedule
Imports GaldeLio.MyriadDatabaseCore6.Transmitter
Imports GaldeLio.MyriadPlayoutCore6.Connections.SignalR.MoveTo
Imports System.Security.Cryptography
Imports GaldeLio.MyriadMediaEngineCore6.Connections
Imports System.Net.Http

Namespace Connections.SignalR
Partial Public Class ResClient
    Inherits RemoteClientConnectionBase


    ''' <summary>
    ''' The includeDeleted flag is passed straight to the server, so deciding which infos count as
    ''' deleted happens remotely.
    ''' </summary>
    Public Async Function ReadClockAssignmentSetInfosAsync(stationId As Integer, includeDeleted As Boolean) As Task(Of ObjectResult(Of List(Of ClockAssignmentSetInfo)))
        If _HubProxy Is Nothing Then
            Return New ObjectResult(Of List(Of ClockAssignmentSetInfo)) With {.FailMessage = Global.GaldeLio.MyriadPlayoutCore6.My.Resources.GeneralResources.NotConnectedText}
        End If

        Try


            ' The string must match the hub method name on the server exactly. A mismatch shows up
            ' only at runtime as an exception, which the Catch below turns into a failed result.
            Dim result = Await _HubProxy.Invoke(Of ObjectResult(Of List(Of ClockAssignmentSetInfo)))("ReadClockAssignmentSetInfos", stationId, includeDeleted)

            Return result

        Catch ex As Exception
            ' The text returned by ReportError becomes the failed result's message, together with
            ' the exception.
            Dim msg = ___BRDebug.ReportError("reading the Clock Assignment set information from the remote connection", ex, True, False)

            Return New ObjectResult(Of List(Of ClockAssignmentSetInfo))(msg, ex)

        End Try
    End Function

    Public Async Function ReadClockAssignmentSetAsync(setReference As Integer, stationId As Integer) As Task(Of ObjectResult(Of ClockAssignmentSet))
        If _HubProxy Is Nothing Then
            Return New ObjectResult(Of ClockAssignmentSet) With {.FailMessage = Global.GaldeLio.MyriadPlayoutCore6.My.Resources.GeneralResources.NotConnectedText}
        End If

        Try

            ' Argument order is setReference then stationId, the reverse of the set-as-default and
            ' delete calls below, and it must match the server signature.
            Dim result = Await _HubProxy.Invoke(Of ObjectResult(Of ClockAssignmentSet))("ReadClockAssignmentSet", setReference, stationId)

            Return result


        Catch ex As Exception
            Dim msg = ___BRDebug.ReportError("reading the Clock Assignment set from the remote connection", ex, True, False)

            Return New ObjectResult(Of ClockAssignmentSet)(msg, ex)

        End Try
    End Function

    Public Async Function WriteClockAssignmentSetAsync(assignmentSet As ClockAssignmentSet, flags As GaldeLio.MyriadDatabaseCore6.Schedule.Storage.WriteFlags) As Task(Of IntegerResult)
        If _HubProxy Is Nothing Then
            Return New IntegerResult With {.FailMessage = Global.GaldeLio.MyriadPlayoutCore6.My.Resources.GeneralResources.NotConnectedText}
        End If


        ' The null check runs after the connection check, so a disconnected client reports
        ' not-connected even when the set is Nothing.
        If assignmentSet Is Nothing Then Return New IntegerResult With {.FailMessage = My.Resources.PlayoutStringResources.InvalidClockAssignmentSetText}

        Try

            ' The WithFlags hub method is called so the write flags reach the server. The integer
            ' in the result is whatever the server returns.
            Dim result = Await _HubProxy.Invoke(Of IntegerResult)("WriteClockAssignmentSetWithFlags", assignmentSet, flags)

            Return result
        Catch ex As Exception
            Dim msg = ___BRDebug.ReportError("writing the Clock Assignment set to the remote connection", ex, True, False)

            ' On failure the value is 0, with the exception attached and the reported text as
            ' FailMessage.
            Return New IntegerResult(0, ex) With {.FailMessage = msg}

        End Try
    End Function

    Public Async Function SetClockAssignmentSetAsDefaultAsync(stationId As Integer, setReference As Integer) As Task(Of BooleanResult)
        If _HubProxy Is Nothing Then
            Return New BooleanResult With {.FailMessage = Global.GaldeLio.MyriadPlayoutCore6.My.Resources.GeneralResources.NotConnectedText}
        End If


        ' A reference of 0 is rejected locally without a round trip. Any other value, negative
        ' included, is sent to the server.
        If setReference = 0 Then Return New BooleanResult With {.FailMessage = My.Resources.PlayoutStringResources.InvalidClockAssignmentSetText}

        Try

            Dim result = Await _HubProxy.Invoke(Of BooleanResult)("SetClockAssignmentSetAsDefault", stationId, setReference)

            Return result

        Catch ex As Exception
            Dim msg = ___BRDebug.ReportError("setting the remote Clock Assignment Set as the Default", ex, True, False)

            Return New BooleanResult(False, ex) With {.FailMessage = msg}

        End Try
    End Function

    Public Async Function DeleteClockAssignmentSetAsync(stationId As Integer, setReference As Integer) As Task(Of BooleanResult)
        If _HubProxy Is Nothing Then
            Return New BooleanResult With {.FailMessage = Global.GaldeLio.MyriadPlayoutCore6.My.Resources.GeneralResources.NotConnectedText}
        End If


        ' Same local rule as set-as-default: 0 fails at once and every other reference goes to the
        ' server.
        If setReference = 0 Then Return New BooleanResult With {.FailMessage = My.Resources.PlayoutStringResources.InvalidClockAssignmentSetText}

        Try

            Dim result = Await _HubProxy.Invoke(Of BooleanResult)("DeleteClockAssignmentSet", stationId, setReference)

            Return result

        Catch ex As Exception
            Dim msg = ___BRDebug.ReportError("deleting the Clock Assignment set from the remote connection", ex, True, False)

            Return New BooleanResult(False, ex) With {.FailMessage = msg}

        End Try
    End Function

    Public Async Function LoginAsync(userName As String, password As String, userCode As String, appType As ClientApplicationTypeEnum) As Task(Of IConnectionBase.LoginWithOTPCodeResult)
        If _HubProxy Is Nothing Then
            Return New IConnectionBase.LoginWithOTPCodeResult(False) With {.FailMessage = Global.GaldeLio.MyriadPlayoutCore6.My.Resources.GeneralResources.NotConnectedText}
        End If

        Try

            ' Username, password and user code go to the server in a single call.
            Dim result = Await _HubProxy.Invoke(Of IConnectionBase.LoginWithOTPCodeResult)("LoginWithOTPCode", userName, password, userCode, appType)

            Return result
        Catch ex As Exception
            ' Unlike the other methods, the reported text is discarded. The failed result carries
            ' only the exception and no FailMessage.
            ___BRDebug.ReportError("logging in", ex, True, False)

            Return New IConnectionBase.LoginWithOTPCodeResult(False, ex)
        End Try

    End Function


End Class
End Namespace
