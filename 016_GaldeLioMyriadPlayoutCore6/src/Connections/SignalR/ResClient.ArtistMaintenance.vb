' Wraps artist and item-title maintenance calls to a remote server over a SignalR hub proxy, and
' shapes each reply into a result object. Each public method follows the same path: it checks that
' _HubProxy exists, invokes a hub method by its string name with its arguments, and awaits a typed
' result from the server. Any exception is caught and passed to ___BRDebug.ReportError, and the
' returned text becomes the FailMessage of a failed result. Callers therefore get a result object
' back instead of an exception.
Imports System.Threading.Tasks
Imports GaldeLio.Common6
Imports GaldeLio.MyriadMediaEngineCore6
Imports Microsoft.AspNet.SignalR.Client
Imports Microsoft.AspNet.SignalR.Client.Hubs

Namespace Connections.SignalR

    Partial Public Class ResClient
        Inherits RemoteClientConnectionBase

        ''' <summary>
        ''' On success the server's IntegerResult is returned as received, so its count and any
        ''' failure details come entirely from the server.
        ''' </summary>
        Public Async Function DeleteAllUnusedArtistsAsync() As Task(Of IntegerResult)
            ' A missing proxy means no connection. The method returns a failed result with the
            ' not-connected message and never contacts the server.
            If _HubProxy Is Nothing Then Return New IntegerResult With {.FailMessage = My.Resources.GeneralResources.NotConnectedText}

            Try
                Return Await _HubProxy.Invoke(Of IntegerResult)("DeleteAllUnusedArtists")
            Catch ex As Exception
                ' The text returned by ReportError becomes the FailMessage in the next line, so
                ' the user sees the report produced here.
                Dim errorReport As String = ___BRDebug.ReportError("deleting unused Artists", ex, True, False)
                ' The failed result carries 0 as its value together with the caught exception.
                Return New IntegerResult(0, ex) With {.FailMessage = errorReport}
            End Try
        End Function
        ''' <summary>
        ''' Both arguments are sent in this order, so the server's MergeArtists method must take the
        ''' artist list first and the destination second.
        ''' </summary>
        Public Async Function MergeArtistsAsync(artistIds As List(Of ArtistInfo), destinationArtistInfo As ArtistInfo) As Task(Of IntegerResult)
            If _HubProxy Is Nothing Then Return New IntegerResult With {.FailMessage = My.Resources.GeneralResources.NotConnectedText}

            Try
                Return Await _HubProxy.Invoke(Of IntegerResult)("MergeArtists", artistIds, destinationArtistInfo)
            Catch ex As Exception
                Dim errorReport As String = ___BRDebug.ReportError("merging the Artists", ex, True, False)
                Return New IntegerResult(0, ex) With {.FailMessage = errorReport}
            End Try
        End Function
        ''' <summary>
        ''' The list of ids is sent as a single hub argument. An empty list is still sent, and the
        ''' server decides what it means.
        ''' </summary>
        Public Async Function TitleCaseArtistsAsync(artistIds As List(Of Integer)) As Task(Of IntegerResult)
            If _HubProxy Is Nothing Then Return New IntegerResult With {.FailMessage = My.Resources.GeneralResources.NotConnectedText}

            Try
                Return Await _HubProxy.Invoke(Of IntegerResult)("TitleCaseArtists", artistIds)
            Catch ex As Exception
                Dim errorReport As String = ___BRDebug.ReportError("updating the Title casing of the Artists", ex, True, False)
                Return New IntegerResult(0, ex) With {.FailMessage = errorReport}
            End Try
        End Function

        ''' <summary>
        ''' Works the same way as TitleCaseArtistsAsync, but acts on item-title ids.
        ''' </summary>
        Public Async Function TitleCaseItemTitlesAsync(ItemTitleIds As List(Of Integer)) As Task(Of IntegerResult)
            If _HubProxy Is Nothing Then Return New IntegerResult With {.FailMessage = My.Resources.GeneralResources.NotConnectedText}

            Try
                Return Await _HubProxy.Invoke(Of IntegerResult)("TitleCaseItemTitles", ItemTitleIds)
            Catch ex As Exception
                Dim errorReport As String = ___BRDebug.ReportError("updating the Title casing of the ItemTitles", ex, True, False)
                Return New IntegerResult(0, ex) With {.FailMessage = errorReport}
            End Try
        End Function
        Public Async Function ReadItemsByArtistAsync(artistId As Integer) As Task(Of ObjectResult(Of MediaItems))
            ' Here the failure message is set through an initializer on the parameterless
            ' constructor.
            If _HubProxy Is Nothing Then Return New ObjectResult(Of MediaItems)() With {.FailMessage = My.Resources.GeneralResources.NotConnectedText}

            Try
                Return Await _HubProxy.Invoke(Of ObjectResult(Of MediaItems))("ReadItemsByArtist", artistId)
            Catch ex As Exception
                Dim errorReport As String = ___BRDebug.ReportError("reading items by the artist", ex, True, False)
                ' The catch path uses the constructor that takes a message and an exception,
                ' unlike the IntegerResult pattern.
                Return New ObjectResult(Of MediaItems)(errorReport, ex)
            End Try
        End Function

        Public Async Function ReadArtistExternalInfoAsync(artistId As Integer) As Task(Of ObjectResult(Of List(Of ArtistExternalInfo)))
            If _HubProxy Is Nothing Then Return New ObjectResult(Of List(Of ArtistExternalInfo))() With {.FailMessage = My.Resources.GeneralResources.NotConnectedText}

            Try
                Return Await _HubProxy.Invoke(Of ObjectResult(Of List(Of ArtistExternalInfo)))("ReadArtistExternalInfo", artistId)
            Catch ex As Exception
                Dim errorReport As String = ___BRDebug.ReportError("reading the external information for the artist", ex, True, False)
                Return New ObjectResult(Of List(Of ArtistExternalInfo))(errorReport, ex)
            End Try
        End Function
        ''' <summary>
        ''' Nothing needs releasing when disconnecting, so this override finishes at once.
        ''' </summary>
        Protected Overrides Async Function DoDisconnectingWorkAsync() As Task
            Await Task.CompletedTask
        End Function
    End Class
End Namespace
