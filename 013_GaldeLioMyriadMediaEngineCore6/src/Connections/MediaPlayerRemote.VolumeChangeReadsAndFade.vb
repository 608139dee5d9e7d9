' Forwards volume-change queries and fade instructions for one player, identified by Reference, to
' a remote engine over either a SignalR hub proxy or a gRPC client. Each method first awaits the
' shared _SendInProgressSlim semaphore, so calls that share it are sent one at a time, and each
' method releases it in its Finally block. The hub proxy is tried first. The gRPC client is used
' only when no hub proxy is set, and with neither the methods return Nothing or False. Failures go
' to ReportError and come back as that same empty result instead of being thrown.
Imports Newtonsoft.Json
Imports System.Runtime.Serialization.Json
Imports System.Windows.Threading
Imports Grpc.Core
Imports Microsoft.AspNet.SignalR.Client
Imports GaldeLio.Common6
Imports GaldeLio.SmoothStream6
Imports GaldeLio.MyriadCoreGrpc6
Imports GaldeLio.Multimedia6

Namespace Connections

Partial Public Class MediaPlayerRemote
    Inherits MediaPlayerBase

    Public Overrides Async Function GetVolumeChangeReferencesAsync() As Task(Of List(Of Integer))

        ___BRDebug.EnterMethod2(DebugMode.Remote, $"Player Reference {_Reference}")

            ' The wait is taken before the Try and released in the Finally, so any other caller
            ' waiting on this semaphore is held until this request completes.
            Await _SendInProgressSlim.WaitAsync

            Dim sMessage As String = String.Format(My.Resources.MediaResources.CallingRemotePlayerEngine0ToGetVolumeChangeReferencesText, _Reference)

            Try

                If _HubProxy IsNot Nothing Then

                    ' The hub method is invoked by name with the player reference as its only
                    ' argument. A null result wrapper falls through to the final Return Nothing.
                    Dim oResult As ObjectResult(Of List(Of Integer)) = Await _HubProxy.Invoke(Of ObjectResult(Of List(Of Integer)))("GetVolumeChangeReferencesAsync", Reference)

                    If oResult IsNot Nothing Then

                        Append($"Result:{If(oResult Is Nothing, "none", oResult.Result?.Count)} items")

                        Return oResult.Result

                    End If

                ElseIf _GrpcClient IsNot Nothing Then

                    Dim oRequest As New GetVolumeChangeReferencesRequest With {.PlayerReference = Reference}

                    Dim oResponse As GetVolumeChangeReferencesResponse = Await _GrpcClient.GetVolumeChangeReferencesAsync(oRequest, GetDefaultCallOptions)

                    ' The repeated References field is copied into a new list. A missing response
                    ' gives Nothing.
                    Return If(oResponse Is Nothing, Nothing, oResponse.References.ToList)

                End If

                Return Nothing

            Catch oEx As RpcException

                ' The last argument is True only for DeadlineExceeded, which marks timeouts apart
                ' from other gRPC status codes.
                ReportError($"(GRPC {oEx.StatusCode.ToString}) {sMessage}", oEx, True, oEx.StatusCode = StatusCode.DeadlineExceeded)

                Return Nothing

            Catch oEx As Exception

                ReportError(sMessage, oEx, True, False)

                Return Nothing

            Finally

                _SendInProgressSlim.Release()
                ___BRDebug.ExitMethod2(DebugMode.Remote, "")

            End Try

    End Function

    Public Overrides Async Function GetVolumeChangesAsync() As Task(Of List(Of VolumeChange))

        ___BRDebug.EnterMethod2(DebugMode.Remote, $"Player Reference {_Reference}")

            Await _SendInProgressSlim.WaitAsync

            Dim sMessage As String = String.Format(My.Resources.MediaResources.CallingRemotePlayerEngine0ToGetVolumeChangesText, _Reference)

            Try

                If _HubProxy IsNot Nothing Then

                    Dim oResult As ObjectResult(Of List(Of VolumeChange)) = Await _HubProxy.Invoke(Of ObjectResult(Of List(Of VolumeChange)))("GetVolumeChangesAsync", Reference)

                    If oResult IsNot Nothing Then

                        Append($"Result:{If(oResult Is Nothing, "none", oResult.Result?.Count)} items")

                        Return oResult.Result

                    End If

                ElseIf _GrpcClient IsNot Nothing Then

                    Dim oRequest As New GetVolumeChangesRequest With {.PlayerReference = Reference}

                    Dim oResponse As GetVolumeChangesResponse = Await _GrpcClient.GetVolumeChangesAsync(oRequest, GetDefaultCallOptions)

                    ' Unlike the hub path, this path returns an empty list rather than Nothing
                    ' when the response or its JSON list is missing.
                    Dim oResult As New List(Of VolumeChange)

                    If oResponse?.VolumeChangesJsons IsNot Nothing Then

                        Try

                            ' Each entry is a separate JSON document read by Json.NET, and entries
                            ' that deserialize to null are skipped. An exception on any entry ends
                            ' the loop through the empty Catch, but items parsed so far are kept.
                            ' For example, five strings with the third malformed yield two items.
                            For Each sJson In oResponse.VolumeChangesJsons

                                Dim oState As VolumeChange = JsonConvert.DeserializeObject(Of VolumeChange)(sJson)

                                If oState IsNot Nothing Then oResult.Add(oState)

                            Next

                        Catch ex As Exception

                        End Try

                    End If

                    ' The count logged here is the number of entries that deserialized, not the
                    ' number received.
                    Append($"Result:{If(oResult Is Nothing, "none", oResult.Count)} items")

                    Return oResult

                End If

                Return Nothing

            Catch oEx As RpcException

                ReportError($"(GRPC {oEx.StatusCode.ToString}) {sMessage}", oEx, True, oEx.StatusCode = StatusCode.DeadlineExceeded)

                Return Nothing

            Catch oEx As Exception

                ReportError(sMessage, oEx, True, False)

                Return Nothing

            Finally

                _SendInProgressSlim.Release()
                ___BRDebug.ExitMethod2(DebugMode.Remote, "")

            End Try

    End Function

    Public Overrides Async Function FadeAsync(startTime As TimeSpan, duration As TimeSpan, notifyVolume As Single, changeReference As MediaPlayerState.VolumeChangeReasonEnum) As Task(Of Boolean)

        ___BRDebug.EnterMethod2(DebugMode.Remote, $"Player Reference {_Reference}, startTime:{startTime}, duration:{duration}, changeReference:{changeReference}")

            Await _SendInProgressSlim.WaitAsync

            Dim sMessage As String = String.Format(My.Resources.MediaResources.CallingRemotePlayerEngine0ToAddFadeInstructionStartAt1Over2ReferenceText, _Reference, startTime.ToString, duration.ToString, changeReference.ToString)

            Try

                If _HubProxy IsNot Nothing Then

                    Dim oResult As BooleanResult = Await _HubProxy.Invoke(Of BooleanResult)("FadeAsync", Reference, startTime, duration, notifyVolume, changeReference)

                    ' Nothing converted to the Boolean return type is False, so a missing result
                    ' reads as a failed fade.
                    Return If(oResult Is Nothing, Nothing, oResult.Result)

                ElseIf _GrpcClient IsNot Nothing Then

                    ' The TimeSpans are sent as TotalSeconds, so a duration of 00:00:02.5 goes out
                    ' as 2.5. The enum is passed as it stands.
                    Dim oRequest As New FadeRequest With {.PlayerReference = Reference,
                                                      .StartTimeSeconds = startTime.TotalSeconds,
                                                      .DurationSeconds = duration.TotalSeconds,
                                                      .NotifyVolume = notifyVolume,
                                                      .ChangeReference = changeReference}

                    Dim oResponse As GBooleanResult = Await _GrpcClient.FadeAsync(oRequest, GetDefaultCallOptions)

                    ' A null response makes this a null Boolean?, which the Boolean return turns
                    ' into False.
                    Return oResponse?.Result

                End If

                Return False

            Catch oEx As RpcException

                ReportError($"(GRPC {oEx.StatusCode.ToString}) {sMessage}", oEx, True, oEx.StatusCode = StatusCode.DeadlineExceeded)

                Return False

            Catch oEx As Exception

                ReportError(sMessage, oEx, True, False)

                Return False

            Finally

                ' This runs on every path, including the error returns, so a failed fade does not
                ' leave later calls blocked on the semaphore.
                _SendInProgressSlim.Release()
                ___BRDebug.ExitMethod2(DebugMode.Remote, "")

            End Try

    End Function

End Class

End Namespace
