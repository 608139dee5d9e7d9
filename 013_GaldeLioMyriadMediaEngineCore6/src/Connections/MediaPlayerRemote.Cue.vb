' Forwards cue requests to a remote player engine over one of two transports. The SignalR hub
' proxy is tried first, then the gRPC client, and if neither is set the call returns False. Every
' method waits on the shared `_SendInProgressSlim` semaphore, so only one send to the remote
' engine runs at a time. The semaphore is released in Finally, so an exception or early return
' cannot leave later sends blocked. The item cue methods first let an optional resolver hook
' update the media item and then validate it with CheckCanProceed before taking the semaphore;
' ReCue skips both steps. Failures of either transport are reported and returned as False.
Imports System.Threading.Tasks
Imports GaldeLio.BRLogError
Imports GaldeLio.BRLogError.BRDebug
Imports GaldeLio.Common6
Imports GaldeLio.MyriadCoreGrpc6
Imports GaldeLio.MyriadMediaEngineCore6.My.Resources
Imports GaldeLio.MyriadMediaEngineCore6.MediaPlayerState
Imports GaldeLio.MyriadMediaEngineCore6.MediaPlayerState.PlayerEventArgs
Imports Microsoft.AspNet.SignalR.Client
Imports Newtonsoft.Json

Namespace Connections

    Partial Public Class MediaPlayerRemote
        Inherits MediaPlayerBase

#Region " Cue Methods "

#Region " Cue Item "

        ''' <summary>
        ''' Post the item reference to be Cued. 
        ''' </summary>
        ''' <param name="newMediaItem">The Cue Media Reference</param>
        ''' <param name="params">Item Player Parameters</param>
        ''' <returns>Success of this action.</returns>
        Public Overrides Async Function CueItemAsync(ByVal newMediaItem As MediaItem, Optional params As ItemParams = Nothing) As Task(Of Boolean)
            Dim debugInfo As String

            BRDebug.EnterMethod2(DebugMode.Remote, $"Player Reference {_Reference}")

            ' The resolver hook is optional and runs before the check, so CheckCanProceed sees the
            ' item after any location change the hook makes.
            If ResolveMediaLocationAsync IsNot Nothing Then
                Await ResolveMediaLocationAsync(Me, newMediaItem)
            End If

            ' This return happens before the semaphore is acquired, so there is nothing to release
            ' on this path.
            If Not CheckCanProceed(newMediaItem) Then
                BRDebug.ExitMethod("Failed CheckCanProceed")
                Return False
            End If

            ' The wait sits outside Try because the Finally always calls Release, which must only
            ' follow a successful wait.
            Await _SendInProgressSlim.WaitAsync

            debugInfo = String.Format(MediaResources.CallingRemotePlayerEngine0ToCueAnItemText, _Reference)
            Try
                ' The flag stays set for the whole remote round trip and is cleared in Finally on
                ' every exit path.
                IsSlowAsyncActionActive = True

                If _HubProxy IsNot Nothing Then
                    'Invoke the server method. This will hang until returned.
                    Dim result As BooleanResult = Await _HubProxy.Invoke(Of BooleanResult)("CueItemAsync", Reference, newMediaItem, params)
                    ' In a Boolean function Nothing converts to False, so a missing SignalR reply
                    ' counts as failure.
                    If result Is Nothing Then Return Nothing
                    Return result.Result

                ElseIf _GrpcClient IsNot Nothing Then
                    ' Over gRPC the item and params travel as JSON text. A params value of Nothing
                    ' serializes as the JSON literal null.
                    Dim request As New PlayerItemRequest With
                        {
                            .PlayerReference = Reference,
                            .MediaItemJson = JsonConvert.SerializeObject(newMediaItem),
                            .ItemParamsJson = JsonConvert.SerializeObject(params)
                        }

                    Dim result As GBooleanResult = Await _GrpcClient.CueItemAsync(request, GetDefaultCallOptions)
                    ' A null reply makes the null-conditional yield Nothing, which converts to
                    ' False.
                    Return result?.Result
                Else
                    Return False
                End If

            Catch ex As Grpc.Core.RpcException
                ' The final argument is True only for DeadlineExceeded, so timeouts are reported
                ' apart from other gRPC status codes.
                BRDebug.ReportError($"(GRPC {ex.StatusCode.ToString()}) " & debugInfo, ex, True, ex.StatusCode = Grpc.Core.StatusCode.DeadlineExceeded)
                Return False

            Catch ex As Exception
                ' Any other exception, including SignalR invocation errors, is reported with the
                ' timeout flag False.
                BRDebug.ReportError(debugInfo, ex, True, False)
                Return False

            Finally
                IsSlowAsyncActionActive = False
                _SendInProgressSlim.Release()
                BRDebug.ExitMethod2(DebugMode.Remote, "")
            End Try
        End Function

        ''' <summary>
        ''' Post the item reference to be Cued. 
        ''' </summary>
        ''' <param name="newMediaItem">The Cue Media Reference</param>
        ''' <param name="params">Item Player Parameters</param>
        Public Overrides Async Function CueItemSegmentAsync(ByVal newMediaItem As MediaItem, ByVal segment As MediaTiming, ByVal segmentType As MediaPlayerState.SegmentTypeEnum, Optional params As ItemParams = Nothing) As Task(Of Boolean)
            Dim debugInfo As String

            BRDebug.EnterMethod2(DebugMode.Remote, $"Player Reference {_Reference}")

            If ResolveMediaLocationAsync IsNot Nothing Then
                Await ResolveMediaLocationAsync(Me, newMediaItem)
            End If

            If Not CheckCanProceed(newMediaItem) Then
                BRDebug.ExitMethod("Can't proceed")
                Return False
            End If

            Await _SendInProgressSlim.WaitAsync

            ' The message includes the item and segment text and is built before Try, so both
            ' Catch blocks can use it.
            debugInfo = String.Format(MediaResources.CallingRemotePlayerEngine0ToCueAnItemSegment12Text, _Reference, newMediaItem.ToString, segment.ToString)
            Try
                IsSlowAsyncActionActive = True

                If _HubProxy IsNot Nothing Then
                    'Invoke the server method. This will hang until returned.
                    Dim result As BooleanResult = Await _HubProxy.Invoke(Of BooleanResult)("CueItemSegmentAsync", Reference, newMediaItem, segment, segmentType, params)
                    ' As with the plain cue, a null reply converts to False.
                    If result Is Nothing Then Return Nothing
                    Return result.Result

                ElseIf _GrpcClient IsNot Nothing Then
                    ' The segment timing and params are serialized to JSON, while the segment type
                    ' enum is assigned directly to the message field.
                    Dim request As New PlayerItemSegmentRequest With
                    {
                        .PlayerReference = Reference,
                        .MediaItemJson = JsonConvert.SerializeObject(newMediaItem),
                        .SegmentMediaTimingJson = JsonConvert.SerializeObject(segment),
                        .SegmentType = segmentType,
                        .ItemParamsJson = JsonConvert.SerializeObject(params)
                    }


                    Dim result As GBooleanResult = Await _GrpcClient.CueItemSegmentAsync(request, GetDefaultCallOptions)
                    ' A null reply yields Nothing here, which becomes False.
                    Return result?.Result

                Else
                    Return False
                End If

            Catch ex As Grpc.Core.RpcException
                BRDebug.ReportError($"(GRPC {ex.StatusCode.ToString()}) " & debugInfo, ex, True, ex.StatusCode = Grpc.Core.StatusCode.DeadlineExceeded)
                Return False

            Catch ex As Exception
                BRDebug.ReportError(debugInfo, ex, True, False)
                Return False

            Finally
                IsSlowAsyncActionActive = False
                _SendInProgressSlim.Release()
                BRDebug.ExitMethod2(DebugMode.Remote, "")
            End Try
        End Function

        ''' <summary>
        ''' Post the current Queued Item to be Recued. 
        ''' </summary>
        ''' <returns>Success of this action.</returns>
        Public Overrides Async Function ReCueAsync(Optional actionSource As MediaPlayerState.PlayerEventArgs.ActionSourceEnum = MediaPlayerState.PlayerEventArgs.ActionSourceEnum.System) As Task(Of Boolean)
            ' ReCue acts on the item already queued on the remote player. It therefore runs no
            ' resolver and no CheckCanProceed, and it leaves IsSlowAsyncActionActive untouched.
            Dim debugInfo As String

            BRDebug.EnterMethod2(DebugMode.Remote, $"Player Reference {_Reference}")

            ' ReCue shares the same semaphore as the cue calls, so a recue waits for any cue send
            ' that is still in flight.
            Await _SendInProgressSlim.WaitAsync
            debugInfo = String.Format(MediaResources.CallingRemotePlayerEngine0ToRecueText, _Reference)
            Try
                If _HubProxy IsNot Nothing Then
                    Dim result As BooleanResult = Await _HubProxy.Invoke(Of BooleanResult)("ReCueAsync", Reference, actionSource)
                    If result Is Nothing Then Return Nothing
                    Return result.Result

                ElseIf _GrpcClient IsNot Nothing Then
                    ' Only the player reference and the action source are sent; callers that omit
                    ' the action source send System.
                    Dim request As New PlayerBasicRequest With
                        {
                            .PlayerReference = Reference,
                            .ActionSource = actionSource
                        }

                    Dim result As GBooleanResult = Await _GrpcClient.ReCueAsync(request, GetDefaultCallOptions)
                    Return result?.Result
                Else
                    Return False
                End If

            Catch ex As Grpc.Core.RpcException
                ' Timeouts are flagged here the same way as in the cue methods.
                BRDebug.ReportError($"(GRPC {ex.StatusCode.ToString()}) " & debugInfo, ex, True, ex.StatusCode = Grpc.Core.StatusCode.DeadlineExceeded)
                Return False

            Catch ex As Exception
                BRDebug.ReportError(debugInfo, ex, True, False)
                Return False

            Finally
                ' Release runs for every path through Try, including the early Returns inside both
                ' transport branches.
                _SendInProgressSlim.Release()
                BRDebug.ExitMethod2(DebugMode.Remote, "")
            End Try
        End Function

#End Region

#End Region

    End Class

End Namespace
