' Sends fallback media list, play log, API key and now-playing requests to a media engine host
' over one of two transports, chosen by _EngineType: a SignalR hub proxy or a gRPC client. Each
' method branches on _EngineType. SignalR calls pass objects directly, while gRPC calls wrap JSON
' strings or plain fields in request messages. Most failures go to ReportError instead of being
' thrown, and the Boolean methods return False on failure or when no branch matches. Play logs
' come back through PlayLogsAvailableEvent, not a return value.
Imports System.Diagnostics.Eventing
Imports System.ComponentModel
Imports Microsoft.AspNet.SignalR.Client
Imports Newtonsoft.Json
Imports GaldeLio.Common6
Imports GaldeLio.Multimedia6
Imports GaldeLio.SmoothStream6
Imports Microsoft.AspNet.SignalR
Imports GaldeLio.MyriadCoreGrpc6
Imports Google.Protobuf.Collections
Imports Google.Protobuf.WellKnownTypes
Imports GaldeLio.Smx6

Partial Public Class MediaEngineRemote
    Implements INotifyPropertyChanged


#Region "Fallback media list"

    ''' <summary>
    ''' Sends a ClearFallbackMediaList request to the host.
    ''' </summary>
    Public Async Function ClearFallbackMediaListAsync() As Threading.Tasks.Task

        ' Any failure here is reported, and the caller gets no other indication of it.
        Try
            ' If _EngineType matches neither case, nothing is sent and the task completes without
            ' any report.
            Select Case _EngineType
                Case EngineTypeEnum.SignalR
                    Await _HubProxy.Invoke(Of VoidResult)("ClearFallbackMediaList")
                Case EngineTypeEnum.Grpc
                    Await _GrpcClient.ClearFallbackMediaListAsync(New NoArgs)
            End Select
        Catch ex As Exception
            ReportError("clearing the fallback list on the Media Engine Host", ex)

        End Try

    End Function


    ''' <summary>
    ''' Sends a SetFallbackMediaList request to the host with the contents of the given MediaList.
    ''' </summary>
    ''' <returns>True if successful.</returns>
    Public Async Function SetFallbackMediaListAsync(mediaList As MediaList) As Threading.Tasks.Task(Of Boolean)

        Try
            Select Case _EngineType
                Case EngineTypeEnum.SignalR
                    ' A Nothing reply is treated as failure.
                    Dim result = Await _HubProxy.Invoke(Of BooleanResult)("SetFallbackMediaList", mediaList)
                    If result Is Nothing Then Return False

                    ' The error is only reported. The host's Result is still returned, so a caller
                    ' can get True alongside a reported message.
                    If result.ExceptionMessage IsNot Nothing Then
                        ReportError("sending the fallback list to the Media Engine Host", result.FailOrExceptionMessage)
                    End If

                    Return result.Result
                Case EngineTypeEnum.Grpc
                    ' gRPC carries the list as a JSON string, so the host side must deserialize it
                    ' into the same MediaList shape.
                    Dim request As New MediaListRequest With {.MediaListJson = JsonConvert.SerializeObject(mediaList)}
                    Dim result As GBooleanResult = (Await _GrpcClient.SetFallbackMediaListAsync(request))
                    If result Is Nothing Then
                        Return False
                    End If

                    ' A non-empty message is reported. Result is returned either way.
                    If result.ExceptionMessage > "" Then
                        ReportError("sending the fallback list to the Media Engine Host", result.ExceptionMessage)
                    End If

                    Return result.Result
            End Select
            ' Reached only when _EngineType matches no case.
            Return False
        Catch ex As Exception
            ReportError("sending the fallback list to the Media Engine Host", ex)
            Return False
        End Try

    End Function


#End Region

#Region "PlayLogs"

    ''' <summary>
    ''' This is an Async Sub, so callers cannot await it or see its failures. Errors are caught and
    ''' reported here, and data reaches callers only through PlayLogsAvailableEvent. Both transports
    ''' send a clear-cache flag set to True.
    ''' </summary>
    Async Sub RetrievePlayLogsAsync()

        Try
            Select Case _EngineType
                Case EngineTypeEnum.SignalR
                    Dim response = Await _HubProxy.Invoke(Of ObjectResult(Of List(Of PlayHistory.PlayLogItem)))("GetPlayLogs", True)
                    ' The event is raised only for a non-empty list, so handlers never receive an
                    ' empty one.
                    If response?.Result IsNot Nothing AndAlso response?.Result.Count > 0 Then
                        RaiseEvent PlayLogsAvailableEvent(response.Result)
                    End If
                Case EngineTypeEnum.Grpc
                    If _GrpcClient Is Nothing Then Return

                    Dim response As GetPlayLogsResponse = Await _GrpcClient.GetPlayLogsAsync(New GetPlayLogsRequest With {.ClearPlayLogCache = True})
                    If response?.PlayLogItemJsons IsNot Nothing Then

                        ' Deserialize each json as a PlayLogItem.
                        Dim itemList As New List(Of PlayHistory.PlayLogItem)
                        For Each item As String In response.PlayLogItemJsons
                            ' The per-item Try drops a malformed entry silently so the rest still
                            ' get through. For example, three JSON strings with one unreadable one
                            ' raise the event with two items.
                            Try
                                Dim playLogItem As PlayHistory.PlayLogItem = JsonConvert.DeserializeObject(Of PlayHistory.PlayLogItem)(item)
                                If playLogItem IsNot Nothing Then
                                    itemList.Add(playLogItem)
                                End If
                            Catch ex As Exception

                            End Try
                        Next

                        ' If every entry fails to deserialize, no event is raised at all.
                        If itemList.Count > 0 Then
                            RaiseEvent PlayLogsAvailableEvent(itemList)
                        End If
                    End If
            End Select

        Catch ex As Exception
            ReportError("retrieving the play logs from the Media Engine Host", ex, True)

        End Try

    End Sub


#End Region

#Region "BR API Key"

    Public Async Function SetBRAPIKeyAsync(apiKey As String) As Threading.Tasks.Task(Of Boolean)
        Try
            ' Nothing becomes an empty string because protobuf string fields in C# throw on null
            ' assignment.
            If apiKey Is Nothing Then apiKey = ""

            ' Only gRPC is handled. For SignalR, execution falls through to return False.
            Select Case _EngineType
                Case EngineTypeEnum.Grpc
                    If _GrpcClient Is Nothing Then Return False

                    Dim request As New SetBRAPIKeyRequest With {.ApiKey = apiKey}
                    Dim result As GBooleanResult = Await _GrpcClient.SetBRAPIKeyAsync(request)
                    If result Is Nothing Then
                        Return False
                    End If

                    If result.ExceptionMessage > "" Then
                        ReportError("sending the GaldeLio API key to the Media Engine Host", result.ExceptionMessage)
                    End If

                    Return result.Result
            End Select
            Return False
        Catch ex As Exception
            ' Exceptions here are swallowed without ReportError, so the caller sees only False.
            Return False
        End Try
    End Function

#End Region

#Region "Now Playing Information"


    Public Async Function SetNowPlayingAsync(logItemsJson As String) As Threading.Tasks.Task(Of Boolean)
        ' EnterMethod2 is paired with ExitMethod2 in Finally, so the exit trace runs on every
        ' path, including early returns.
        EnterMethod2(DebugMode.MediaEngine, logItemsJson)
        Try
            Select Case _EngineType
                Case EngineTypeEnum.Grpc
                    ' The JSON is forwarded unchanged, with no validation on this side.
                    Dim request As New NowPlayingInfoRequest With {.NowPlayingInfoJson = logItemsJson}
                    Dim result As GBooleanResult = (Await _GrpcClient.SetNowPlayingInformationAsync(request))
                    If result Is Nothing Then
                        Return False
                    End If

                    If result.ExceptionMessage > "" Then
                        ReportError("sending the now playing information to the Media Engine Host", result.ExceptionMessage)
                    End If

                    Return result.Result
            End Select
            Return False
        Catch ex As Exception
            ' Only the gRPC branch sends anything, so this catch covers that call, including a
            ' Nothing _GrpcClient, which is not checked here as it is in the other gRPC methods.
            ReportError("sending the Now Playing information to the Remote MediaEngine", ex)
            Return False
        Finally
            ExitMethod2(DebugMode.MediaEngine, "")
        End Try

    End Function

#End Region


End Class
