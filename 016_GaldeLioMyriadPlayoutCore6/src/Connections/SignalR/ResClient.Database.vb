' Wraps remote database operations on a SignalR hub proxy so that each returns a result object
' instead of throwing. Every method invokes a named hub method and turns any exception into a
' failed result carrying the message from ReportError. The three read methods refuse to call the
' hub when there is no proxy, and two of them also refuse when the media id is not positive. The
' open and close methods bracket their work with EnterMethod and ExitMethod.
Imports System.Net.Http
Imports System.Runtime.CompilerServices
Imports GaldeLio.Common6
Imports GaldeLio.Common6.Events
Imports GaldeLio.Common6.MessageHelpers
Imports GaldeLio.Common6.Messages.RES
Imports GaldeLio.Common6.Messages.Requests
Imports GaldeLio.Common6.Messages.Responses
Imports GaldeLio.Common6.Messaging
Imports GaldeLio.Common6.SignalR
Imports GaldeLio.Common6.Streams
Imports GaldeLio.Directory6
Imports GaldeLio.HardCoreClient6
Imports GaldeLio.Licensing6
Imports GaldeLio.Localisation
Imports GaldeLio.MyriadPlayoutCore6.My.Resources
Imports GaldeLio.Multimedia6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.Adverts
Imports GaldeLio.MyriadDatabaseCore6.Categories
Imports GaldeLio.MyriadDatabaseCore6.FutureMoves
Imports GaldeLio.MyriadDatabaseCore6.GoodFit
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadPlayoutCore6.Connections.OSC
Imports GaldeLio.MyriadPublicData.Core
Imports GaldeLio.SmoothStream6

Namespace Connections.SignalR
Partial Public Class ResClient
    Inherits RemoteClientConnectionBase

    Public Async Function ReadItemsByItemTitleAsync(itemTitleId As Integer) As Task(Of ObjectResult(Of MediaItems))
        ' With no proxy there is no connection, so a failed result with the not-connected text is
        ' returned and the hub is never tried.
        If _HubProxy Is Nothing Then
            Return New ObjectResult(Of MediaItems) With {.FailMessage = GeneralResources.NotConnectedText}
        End If
        Try
            ' The hub method name must match the server's exactly, and the server's ObjectResult
            ' is handed back unchanged.
            Return Await _HubProxy.Invoke(Of ObjectResult(Of MediaItems))("ReadItemsByItemTitle", itemTitleId)
        Catch ex As Exception
            ' The message returned by ReportError becomes the failure text, and the exception is
            ' kept in the result.
            Dim msg As String = ReportError("reading items by the ItemTitle", ex, True, False)
            Return New ObjectResult(Of MediaItems)(msg, ex)
        End Try
    End Function
    Public Async Function ReadAllAdvertLinesAsync(mediaId As Integer, stationId As Integer?) As Task(Of ObjectResult(Of List(Of AdvertLine)))
        If _HubProxy Is Nothing Then
            Return New ObjectResult(Of List(Of AdvertLine)) With {.FailMessage = GeneralResources.NotConnectedText}
        End If

        ' Ids of zero or below are rejected locally. For example, mediaId 0 returns the invalid-id
        ' message with no round trip. The proxy check runs first, so the not-connected text takes
        ' priority.
        If mediaId <= 0 Then
            Return New ObjectResult(Of List(Of AdvertLine)) With {.FailMessage = My.Resources.PlayoutStringResources.InvalidMediaIdSpecifiedText}
        End If

        Try
            ' stationId may be Nothing and is passed to the hub as it is.
            Return Await _HubProxy.Invoke(Of ObjectResult(Of List(Of AdvertLine)))("ReadAllAdvertLines", mediaId, stationId)
        Catch ex As Exception
            ' The media id is formatted with invariant culture, so id 42 gives "reading Media Item
            ' 42".
            Dim msg As String = ReportError($"reading Media Item {mediaId.ToInvariantString}", ex, True, False)
            Return New ObjectResult(Of List(Of AdvertLine))(msg, ex)
        End Try
    End Function
    Public Async Function ReadMediaItemFutureMovesAsync(mediaId As Integer, attributesStationId As Integer?) As Task(Of ObjectResult(Of List(Of MediaItemFutureMove)))
        If _HubProxy Is Nothing Then
            Return New ObjectResult(Of List(Of MediaItemFutureMove)) With {.FailMessage = GeneralResources.NotConnectedText}
        End If

        ' Same local rejection of ids of zero or below as in ReadAllAdvertLinesAsync.
        If mediaId <= 0 Then
            Return New ObjectResult(Of List(Of MediaItemFutureMove)) With {.FailMessage = My.Resources.PlayoutStringResources.InvalidMediaIdSpecifiedText}
        End If

        Try
            Return Await _HubProxy.Invoke(Of ObjectResult(Of List(Of MediaItemFutureMove)))("ReadMediaItemFutureMoves", mediaId, attributesStationId)
        Catch ex As Exception
            Dim msg As String = ReportError($"reading Media Item {mediaId.ToInvariantString}", ex, True, False)
            Return New ObjectResult(Of List(Of MediaItemFutureMove))(msg, ex)
        End Try
    End Function

    Public Async Function OpenDatabaseAsync() As Task(Of BooleanResult)
        EnterMethod()
        ' An empty string is sent as the only argument to the hub's OpenDatabase.
        Dim p1 As String = ""
        Try
            Dim result As BooleanResult = Await _HubProxy.Invoke(Of BooleanResult)("OpenDatabase", p1)
            ' A Nothing reply is converted into a failed BooleanResult, so callers never receive
            ' Nothing from this method.
            If result Is Nothing Then
                Dim msg As String = ReportError("selecting the database", "no information was received", True)
                ' Every return path calls ExitMethod to pair with the EnterMethod above.
                ExitMethod("OpenDatabase failed - no result")
                Return New BooleanResult(False) With {.FailMessage = msg}
            Else
                ExitMethod(result?.ToString)
                Return result
            End If
        Catch ex As Exception
            Dim msg As String = ReportError("opening the remote database", ex, True, False)
            ExitMethod("Failed")
            Return New BooleanResult(ex) With {.FailMessage = msg}
        End Try
    End Function

    Public Async Function CloseDatabaseAsync() As Task(Of VoidResult)
        EnterMethod()
        Dim p1 As String = ""
        Try
            ' The untyped Invoke only awaits completion, so success here means no exception was
            ' raised.
            Await _HubProxy.Invoke("CloseDatabase", p1)
            ExitMethod("")
            Return New VoidResult
        Catch ex As Exception
            Dim msg As String = ReportError("closing the remote database", ex, True, False)
            ExitMethod("Failed")
            Return New VoidResult(ex) With {.FailMessage = msg}
        End Try
    End Function
End Class
End Namespace
