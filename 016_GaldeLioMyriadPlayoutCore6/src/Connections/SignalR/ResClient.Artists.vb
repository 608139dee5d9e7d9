' Client-side wrappers that send artist operations to a SignalR hub through _HubProxy, plus one
' entry point that sets single-station state before connecting. Every wrapper follows the same
' path. With no proxy, it returns a failed result carrying the not-connected text and never
' contacts the server. Otherwise it awaits the hub method named by string and returns the server's
' result as it comes back. Any exception from the invoke goes to ___BRDebug.ReportError, whose
' message becomes the FailMessage of a new failed result, so callers inspect results instead of
' catching exceptions.
Imports GaldeLio.Common6
Imports GaldeLio.Localisation
Imports GaldeLio.MyriadPlayoutCore6.My.Resources
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadMediaEngineCore6
Imports Microsoft.AspNet.SignalR.Client

Namespace Connections.SignalR

    Partial Public Class ResClient
        Inherits RemoteClientConnectionBase

#Region "Artists"

        ''' <summary>
        ''' Calls the same hub method, ReadOrInsertArtist, as ReadOrInsertArtistNameAsync. The two
        ''' differ only in the reported wording and in building the failure result from 0 plus the
        ''' exception.
        ''' </summary>
        Public Async Function ReadOrInsertArtistAsync(artistName As String) As Task(Of IntegerResult)
            ' The guard sits outside the Try, so a missing connection is returned as a plain
            ' failure and is never passed to ReportError.
            If _HubProxy Is Nothing Then Return New IntegerResult With {.FailMessage = GeneralResources.NotConnectedText}
            Try
                Return Await _HubProxy.Invoke(Of IntegerResult)("ReadOrInsertArtist",
                                        artistName)
            Catch ex As Exception
                ' The text returned by ReportError is reused as FailMessage, so what is reported
                ' and what the caller sees match.
                Dim msg As String = ___BRDebug.ReportError("checking/creating the Artist name", ex, True, False)
                Return New IntegerResult(0, ex) With {.FailMessage = msg}
            End Try
        End Function

        ''' <summary>
        ''' The isInUse value is passed to the server unchanged as the hub argument.
        ''' </summary>
        Public Async Function ReadAllArtistsAsync(isInUse As MyriadMedia.MediaFieldInUseEnum) As Task(Of ObjectResult(Of List(Of ArtistInfo)))
            If _HubProxy Is Nothing Then Return New ObjectResult(Of List(Of ArtistInfo)) With {.FailMessage = GeneralResources.NotConnectedText}
            Try
                Return Await _HubProxy.Invoke(Of ObjectResult(Of List(Of ArtistInfo)))("ReadAllArtists",
                                                                                       isInUse)
            Catch ex As Exception
                Dim msg As String = ___BRDebug.ReportError("reading all Artists", ex, True, False)
                ' On failure the result holds only the message and exception, so callers must
                ' check it before reading the list.
                Return New ObjectResult(Of List(Of ArtistInfo))(msg,
                                                                ex)
            End Try
        End Function

#End Region

#Region "singleStationConnect"

        ''' <summary>
        ''' Both fields are assigned before ConnectInternalAsync is awaited, so they already hold
        ''' the new values when the connection attempt starts. _SplitExternalReference is reset to
        ''' Nothing on this single-station path.
        ''' </summary>
        Public Async Function ConnectAsync(serverAddress As String, multiStationId As Integer, silentMode As Boolean) As Task(Of EnumResult(Of GaldeLio.MyriadCore6.Connections.Responses.ConnectResultEnum))
            _MultiStationId = multiStationId
            _SplitExternalReference = Nothing
            Return Await ConnectInternalAsync(serverAddress, silentMode)
        End Function

#End Region

#Region "Users"

        ''' <summary>
        ''' Asks the server whether the given artist id is in use, via the hub method
        ''' ReadIsArtistInUse.
        ''' </summary>
        Public Async Function ReadIsArtistInUse(artistId As Integer) As Task(Of BooleanResult)
            If _HubProxy Is Nothing Then Return New BooleanResult With {.FailMessage = GeneralResources.NotConnectedText}
            Try
                Return Await _HubProxy.Invoke(Of BooleanResult)("ReadIsArtistInUse",
                                                                artistId)
            Catch ex As Exception
                Dim msg As String = ___BRDebug.ReportError("checking if the Artist name is in use", ex, True, False)
                Return New BooleanResult(msg, ex)
            End Try
        End Function

#End Region

#Region "Artists"

        ''' <summary>
        ''' Invokes ReadOrInsertArtist, the same hub method as ReadOrInsertArtistAsync.
        ''' </summary>
        Public Async Function ReadOrInsertArtistNameAsync(artistName As String) As Task(Of IntegerResult)
            If _HubProxy Is Nothing Then Return New IntegerResult With {.FailMessage = GeneralResources.NotConnectedText}
            Try
                Return Await _HubProxy.Invoke(Of IntegerResult)("ReadOrInsertArtist",
                                                                artistName)
            Catch ex As Exception
                Dim msg As String = ___BRDebug.ReportError("reading or creating the Artist", ex, True, False)
                Return New IntegerResult(msg, ex)
            End Try
        End Function

        ''' <summary>
        ''' Sends the whole ArtistInfo object as the single hub argument.
        ''' </summary>
        Public Async Function RenameArtistAsync(info As ArtistInfo) As Task(Of BooleanResult)
            If _HubProxy Is Nothing Then Return New BooleanResult With {.FailMessage = GeneralResources.NotConnectedText}
            Try
                Return Await _HubProxy.Invoke(Of BooleanResult)("RenameArtist",
                                                                info)
            Catch ex As Exception
                Dim msg As String = ___BRDebug.ReportError("renaming the Artist", ex, True, False)
                Return New BooleanResult(msg, ex)
            End Try
        End Function

        ''' <summary>
        ''' The id and name are sent as two positional hub arguments in this order, which must match
        ''' the server method's parameter order.
        ''' </summary>
        Public Async Function DeleteArtistAsync(artistId As Integer, artistName As String) As Task(Of BooleanResult)
            If _HubProxy Is Nothing Then Return New BooleanResult With {.FailMessage = GeneralResources.NotConnectedText}
            Try
                Return Await _HubProxy.Invoke(Of BooleanResult)("DeleteArtist",
                                                                artistId, artistName)
            Catch ex As Exception
                Dim msg As String = ___BRDebug.ReportError("deleting the Artist", ex, True, False)
                Return New BooleanResult(msg, ex)
            End Try
        End Function

#End Region

    End Class

End Namespace
