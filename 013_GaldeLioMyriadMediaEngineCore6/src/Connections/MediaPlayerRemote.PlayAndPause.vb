' Forwards play-segment, play and pause requests from this player to a remote player engine. Each
' request goes over the SignalR hub proxy when one is set, otherwise over the gRPC client, and
' otherwise the method returns False without sending anything. All three methods share
' `_sendInProgressSlim`, so only one request at a time is in flight through them. On the gRPC
' path, objects travel as JSON strings inside the request messages. Exceptions are reported
' through `___BRDebug` and turned into a False result rather than rethrown.
Imports GaldeLio.Common6
Imports GaldeLio.Common6.BRHelpers
Imports GaldeLio.MyriadCoreGrpc6
Imports Grpc.Core
Imports Microsoft.AspNet.SignalR.Client
Imports Newtonsoft.Json

Namespace Connections
Partial Public Class MediaPlayerRemote
    Inherits MediaPlayerBase


    ''' <summary>
    ''' Asks to play a segment of the given item.
    ''' </summary>
    Public Overrides Async Function PlayItemSegmentAsync(newMediaItem As MediaItem, segment As MediaTiming, segmentType As MediaPlayerState.SegmentTypeEnum, Optional params As ItemParams = Nothing) As Task(Of Boolean)
        ___BRDebug.EnterMethod2(DebugMode.Detailed, $"Player Reference {_Reference}")
        ' The optional resolver hook runs first, so it may update the item's location before
        ' `CheckCanProceed` inspects it.
        If ResolveMediaLocationAsync IsNot Nothing Then
            Await ResolveMediaLocationAsync(Me, newMediaItem)
        End If
        ' A refused item returns before the semaphore is taken, so nothing needs releasing on this
        ' path.
        If CheckCanProceed(newMediaItem) = False Then
            ___BRDebug.ExitMethod("Can't proceed")
            Return False
        End If

        ' The wait sits outside the Try, so the Release in Finally runs only after the semaphore
        ' has actually been acquired.
        Await _sendInProgressSlim.WaitAsync
        Dim debugText As String
        ' The message is built before the Try so both Catch blocks can report with the same text.
        debugText = String.Format(My.Resources.MediaResources.CallingRemotePlayerEngine0ToPlayAnItemSegment12Text, _Reference, newMediaItem.ToString, segment.ToString)
        Try
            ' Only this method raises the slow-action flag, and the Finally block clears it
            ' whether the call succeeds, fails or throws.
            IsSlowAsyncActionActive = True
            If _HubProxy IsNot Nothing Then
                ' The hub path wins when both transports are set. A Nothing reply from the hub
                ' counts as failure.
                Dim result = Await _HubProxy.Invoke(Of BooleanResult)("PlayItemSegmentAsync", Reference, newMediaItem, segment, segmentType, params)
                If result Is Nothing Then
                    Return False
                Else
                    Return result.Result
                End If
            ElseIf _GrpcClient IsNot Nothing Then
                ' The item, timing and params are sent as JSON. A Nothing `params` serialises to
                ' the JSON literal null rather than being left out.
                Dim request = New PlayerItemSegmentRequest With {.PlayerReference = Reference, .MediaItemJson = JsonConvert.SerializeObject(newMediaItem), .SegmentMediaTimingJson = JsonConvert.SerializeObject(segment), .SegmentType = segmentType, .ItemParamsJson = JsonConvert.SerializeObject(params)}
                Dim response = Await _GrpcClient.PlayItemSegmentAsync(request, GetDefaultCallOptions)
                Return response?.Result
            Else
                Return False
            End If
        Catch exRPC As RpcException
            ' The gRPC status code is prefixed to the message. The last argument is True only for
            ' DeadlineExceeded, so timeouts are reported differently from other RPC failures.
            ___BRDebug.ReportError($"(GRPC {exRPC.StatusCode.ToString}) " & debugText, exRPC, True, exRPC.StatusCode = StatusCode.DeadlineExceeded)
            Return False
        Catch ex As Exception
            ' Any other exception, including hub failures, is reported with False as the last
            ' argument, unlike the timeout case above.
            ___BRDebug.ReportError(debugText, ex, True, False)
            Return False
        Finally
            IsSlowAsyncActionActive = False
            _sendInProgressSlim.Release
            ___BRDebug.ExitMethod2(DebugMode.Detailed, "")
        End Try
    End Function

    ''' <summary>
    ''' Asks to play the current item.
    ''' </summary>
    Public Overrides Async Function PlayAsync(Optional actionSource As MediaPlayerState.PlayerEventArgs.ActionSourceEnum = MediaPlayerState.PlayerEventArgs.ActionSourceEnum.System) As Task(Of Boolean)
        ___BRDebug.EnterMethod2(DebugMode.Detailed, $"Player Reference {_Reference}")
        Await _sendInProgressSlim.WaitAsync
        Dim debugText As String
        debugText = String.Format(My.Resources.MediaResources.CallingRemotePlayerEngine0ToPlayText, _Reference)
        Try
            ' When the local status already reads Running, the method returns True without
            ' contacting the remote engine. The Finally block still releases the semaphore on this
            ' early return.
            If GetStatus() = MediaDeviceBase.StatusBaseEnum.Running Then
                ___BRDebug.Append("Already playing", DebugMode.Detailed, DebugIndent.None)
                Return True
            End If
            If _HubProxy IsNot Nothing Then
                ' `actionSource` is passed through unchanged and defaults to System when the
                ' caller omits it.
                Dim result = Await _HubProxy.Invoke(Of BooleanResult)("PlayAsync", Reference, actionSource)
                If result Is Nothing Then
                    Return False
                Else
                    Return result.Result
                End If
            ElseIf _GrpcClient IsNot Nothing Then
                Dim request = New PlayerBasicRequest With {.PlayerReference = Reference, .ActionSource = actionSource}
                Dim response = Await _GrpcClient.PlayAsync(request, GetDefaultCallOptions)
                Return response?.Result
            Else
                Return False
            End If
        Catch exRPC As RpcException
            ___BRDebug.ReportError($"(GRPC {exRPC.StatusCode.ToString}) " & debugText, exRPC, True, exRPC.StatusCode = StatusCode.DeadlineExceeded)
            Return False
        Catch ex As Exception
            ___BRDebug.ReportError(debugText, ex, True, False)
            Return False
        Finally
            _sendInProgressSlim.Release
            ___BRDebug.ExitMethod2(DebugMode.Detailed, "")
        End Try
    End Function

    ''' <summary>
    ''' Asks the player to pause.
    ''' </summary>
    Public Overrides Async Function PauseAsync(Optional actionSource As MediaPlayerState.PlayerEventArgs.ActionSourceEnum = MediaPlayerState.PlayerEventArgs.ActionSourceEnum.System) As Task(Of Boolean)
        ___BRDebug.EnterMethod2(DebugMode.Detailed, $"Player Reference {_Reference}")
        Await _sendInProgressSlim.WaitAsync
        Dim debugText As String
        debugText = String.Format(My.Resources.MediaResources.CallingRemotePlayerEngine0ToPauseText, _Reference)
        Try
            ' No local status check happens here, so a pause request is always forwarded, even if
            ' the player is not running.
            If _HubProxy IsNot Nothing Then
                Dim result = Await _HubProxy.Invoke(Of BooleanResult)("PauseAsync", Reference, actionSource)
                If result Is Nothing Then
                    Return False
                Else
                    Return result.Result
                End If
            ElseIf _GrpcClient IsNot Nothing Then
                Dim request = New PlayerBasicRequest With {.PlayerReference = Reference, .ActionSource = actionSource}
                Dim response = Await _GrpcClient.PauseAsync(request, GetDefaultCallOptions)
                Return response?.Result
            Else
                Return False
            End If
        Catch exRPC As RpcException
            ___BRDebug.ReportError($"(GRPC {exRPC.StatusCode.ToString}) " & debugText, exRPC, True, exRPC.StatusCode = StatusCode.DeadlineExceeded)
            Return False
        Catch ex As Exception
            ___BRDebug.ReportError(debugText, ex, True, False)
            Return False
        Finally
            ' Releasing here, after every Return path in the Try, keeps the semaphore count
            ' balanced for the next queued request.
            _sendInProgressSlim.Release
            ___BRDebug.ExitMethod2(DebugMode.Detailed, "")
        End Try
    End Function

End Class
End Namespace
