' Forwards media operations (search, save, delete, and import from staging) to a remote hub
' through the connection's hub proxy, and wraps each outcome in a result object. Every method
' first checks that the proxy exists and that its arguments are usable. If a check fails, it
' returns a failed result with a resource message and does not contact the hub. Otherwise it
' awaits one named hub invocation and returns the hub's result unchanged. An exception from that
' invocation is reported through the debug helper and turned into a failed result that carries
' both the message and the exception.
Imports GaldeLio.Common6
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadDatabaseCore6.Media
Imports GaldeLio.Common6.Database
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadCore6

Imports GaldeLio.MyriadPlayoutCore6.My.Resources
Imports SearchMediaResults = GaldeLio.MyriadDatabaseCore6.Media.IMedia.SearchMediaResults
Imports ImportMediaFileParams = GaldeLio.MyriadDatabaseCore6.MyriadMedia.ImportMediaFileParams
Imports ImportTransportFileParams = GaldeLio.MyriadDatabaseCore6.MyriadMedia.ImportTransportFileParams
Imports WriteMediaItemFlags = GaldeLio.MyriadDatabaseCore6.MyriadMedia.WriteMediaItemFlags

Namespace Connections.SignalR
Partial Public Class ResClient
    Inherits RemoteClientConnectionBase

    Public Async Function SearchMediaAsync(params As SearchMediaParams) As Task(Of ObjectResult(Of SearchMediaResults))
        ' A proxy of Nothing means no hub connection exists, so the call is refused with the
        ' not-connected message and no request is sent.
        If _HubProxy Is Nothing Then Return New ObjectResult(Of SearchMediaResults) With {.FailMessage = GeneralResources.NotConnectedText}
        If params Is Nothing Then Return New ObjectResult(Of SearchMediaResults)() With {.FailMessage = GeneralResources.InvalidSearchParametersText}

        Try
            ' The string must match the method name exposed by the remote hub. Any failure the hub
            ' itself reports arrives inside the returned result rather than as an exception.
            Dim _Result = Await _HubProxy.Invoke(Of ObjectResult(Of SearchMediaResults))("SearchMediaAsync", params)

            Return _Result
        Catch _Ex As Exception
            ' The text passed here describes the action, and the message that ReportError returns
            ' becomes the failed result's message.
            Dim _Message = ___BRDebug.ReportError("searching Media", _Ex, True, False)

            Return New ObjectResult(Of SearchMediaResults)(_Message, _Ex)
        End Try
    End Function

    Public Async Function WriteMediaItemAsync(mediaItem As MediaItem, additionalInfo As MediaItemAdditionalInfoEnum, flags As WriteMediaItemFlags) As Task(Of BooleanResult)
        If _HubProxy Is Nothing Then Return New BooleanResult() With {.FailMessage = GeneralResources.NotConnectedText}
        ' A missing item is rejected locally, since there is nothing to send.
        If mediaItem Is Nothing Then Return New BooleanResult() With {.FailMessage = PlayoutStringResources.NoMediaItemText}

        Try
            Dim _Result = Await _HubProxy.Invoke(Of BooleanResult)("WriteMediaItem", mediaItem, additionalInfo, flags)

            Return _Result
        Catch _Ex As Exception
            ' mediaItem cannot be Nothing here because of the guard above, so reading MediaId for
            ' the message cannot fail.
            Dim _Message = ___BRDebug.ReportError(String.Format("saving Media Item {0}", mediaItem.MediaId), _Ex, True, False)

            Return New BooleanResult(_Message, _Ex)
        End Try
    End Function

    Public Async Function DeleteMediaItemAsync(mediaId As Integer, params As DeleteItemParams, callerReference As Double) As Task(Of BooleanResult)
        If _HubProxy Is Nothing Then Return New BooleanResult() With {.FailMessage = GeneralResources.NotConnectedText}
        ' Media ids start at 1, so zero or any negative id is rejected before the hub is called.
        If mediaId < 1 Then Return New BooleanResult() With {.FailMessage = PlayoutStringResources.InvalidMediaIdSpecifiedText}

        Try
            ' Only a remote version strictly above 6.7.25001 receives the whole params object;
            ' 6.7.25002 takes this path, while 6.7.25001 does not. When the remote version is
            ' unknown, the null-conditional yields Nothing, and Version compares Nothing as not
            ' greater, so the older call is used.
            If RemoteApplicationVersion?.AssemblyVersion > New Version(6, 7, 25001) Then
                Dim _Result = Await _HubProxy.Invoke(Of BooleanResult)("DeleteMediaItemWithParams", mediaId, params, callerReference)

                Return _Result
            End If

            ' The older hub method takes only the flags, so a default params object supplies them
            ' when the caller passed none. The newer path forwards params as given, even if it is
            ' Nothing.
            If params Is Nothing Then
                params = New DeleteItemParams()
            End If

            Dim _Result2 = Await _HubProxy.Invoke(Of BooleanResult)("DeleteMediaItem", mediaId, params.Flags, callerReference)

            Return _Result2
        Catch _Ex As Exception
            Dim _Message = ___BRDebug.ReportError(String.Format("deleting Media Item {0}", mediaId), _Ex, True, False)

            Return New BooleanResult(_Message, _Ex)
        End Try
    End Function

    Public Async Function ImportMediaFileFromStagingAsync(filename As String, mediaId As Integer, params As ImportMediaFileParams) As Task(Of ObjectResult(Of MediaItem))
        If _HubProxy Is Nothing Then Return New ObjectResult(Of MediaItem)() With {.FailMessage = GeneralResources.NotConnectedText}
        ' Import requires a filename that is not blank, a positive media id and params, all
        ' checked in that order before the hub is contacted.
        If String.IsNullOrWhiteSpace(filename) Then Return New ObjectResult(Of MediaItem)() With {.FailMessage = PlayoutStringResources.InvalidFilenameSpecifiedText}
        If mediaId < 1 Then Return New ObjectResult(Of MediaItem)() With {.FailMessage = PlayoutStringResources.InvalidMediaIdSpecifiedText}
        If params Is Nothing Then Return New ObjectResult(Of MediaItem)() With {.FailMessage = RemoteResources.InvalidRESTParamsSpecifiedText}

        Try
            ' On success the hub returns the resulting MediaItem inside the result.
            Dim _Result = Await _HubProxy.Invoke(Of ObjectResult(Of MediaItem))("ImportMediaFileFromStaging", filename, mediaId, params)

            Return _Result
        Catch _Ex As Exception
            Dim _Message = ___BRDebug.ReportError(String.Format("importing the Media file {0}", filename), _Ex, True, False)

            Return New ObjectResult(Of MediaItem)(_Message, _Ex)
        End Try
    End Function

    ''' <summary>
    ''' Follows the same checks as the media-file import above, but targets the transport-file hub
    ''' method and its own params type.
    ''' </summary>
    Public Async Function ImportTransportFileFromStagingAsync(filename As String, mediaId As Integer, params As ImportTransportFileParams) As Task(Of ObjectResult(Of MediaItem))
        If _HubProxy Is Nothing Then Return New ObjectResult(Of MediaItem)() With {.FailMessage = GeneralResources.NotConnectedText}
        If String.IsNullOrWhiteSpace(filename) Then Return New ObjectResult(Of MediaItem)() With {.FailMessage = PlayoutStringResources.InvalidFilenameSpecifiedText}
        If mediaId < 1 Then Return New ObjectResult(Of MediaItem)() With {.FailMessage = PlayoutStringResources.InvalidMediaIdSpecifiedText}
        If params Is Nothing Then Return New ObjectResult(Of MediaItem)() With {.FailMessage = RemoteResources.InvalidRESTParamsSpecifiedText}

        Try
            Dim _Result = Await _HubProxy.Invoke(Of ObjectResult(Of MediaItem))("ImportTransportFileFromStaging", filename, mediaId, params)

            Return _Result
        Catch _Ex As Exception
            ' The filename, not the media id, identifies the failed import in the reported
            ' message.
            Dim _Message = ___BRDebug.ReportError(String.Format("importing Transport File {0}", filename), _Ex, True, False)

            Return New ObjectResult(Of MediaItem)(_Message, _Ex)
        End Try
    End Function

End Class
End Namespace
