' Forwards close and seek commands to a remote player engine, over a hub proxy when one is set and
' otherwise over a gRPC client; if neither is set the call returns False. CloseAsync and
' SeekItemAsync both hold _SendInProgressSlim, so they run one at a time. SeekActualPercentAsync
' waits on _SeekInProgress instead, so a percentage seek does not wait for them. Every path
' reports exceptions, returns False on failure and releases its semaphore in Finally.
Imports GaldeLio.Common6
Imports GaldeLio.Localisation
Imports GaldeLio.Multimedia6
Imports GaldeLio.MyriadCoreGrpc6
Imports Google.Protobuf
Imports Grpc.Core
Imports Newtonsoft
Imports Newtonsoft.Json


Namespace Connections
Partial Public Class MediaPlayerRemote
    Inherits MediaPlayerBase

#Region "Methods"

    ''' <summary>
    ''' The hub method name here is the literal "ClosePlayerAsync", while the other methods use
    ''' NameOf of the local method, so it must be kept in step with the remote side by hand.
    ''' </summary>
    Public Overrides Async Function CloseAsync(Optional actionSource As MediaPlayerState.PlayerEventArgs.ActionSourceEnum = MediaPlayerState.PlayerEventArgs.ActionSourceEnum.System) As Task(Of Boolean)
        ___BRDebug.EnterMethod2(DebugMode.Normal, $"Player Reference {_Reference}")
        Await _SendInProgressSlim.WaitAsync()
        Dim errorText As String = String.Format(My.Resources.MediaResources.CallingRemotePlayerEngine0ToCloseText, _Reference)
        Try
            If _HubProxy IsNot Nothing Then
                Dim result = Await _HubProxy.Invoke(Of BooleanResult)("ClosePlayerAsync", Reference, actionSource)

                ' A missing reply gives a Nothing result.
                Return result?.Result
            ElseIf _GrpcClient IsNot Nothing Then
                Dim request = New PlayerBasicRequest() With {.PlayerReference = Reference, .ActionSource = actionSource}
                Dim result = Await _GrpcClient.CloseAsync(request, GetDefaultCallOptions)

                Return result?.Result
            Else
                ' In a function returning Boolean, Nothing becomes False, so having no connection
                ' looks the same as a refused command.
                Return Nothing
            End If
        Catch exGRPC As RpcException
            ' The last argument is True only for a gRPC deadline timeout; every other status code
            ' passes False.
            ___BRDebug.ReportError($"(GRPC {exGRPC.StatusCode.ToString}) " & errorText, exGRPC, True, exGRPC.StatusCode = StatusCode.DeadlineExceeded)
            Return False
        Catch ex As Exception
            ___BRDebug.ReportError(errorText, ex, True, False)
            Return False
        Finally
            ' Release happens here so that early returns and caught exceptions cannot leave the
            ' semaphore held and block later sends.
            _SendInProgressSlim.Release()
            ___BRDebug.ExitMethod2(DebugMode.Normal, "")
        End Try
    End Function

    Public Overrides Async Function SeekItemAsync(newMediaItem As MediaItem, newPosition As TimeSpan, Optional params As ItemParams = Nothing) As Task(Of Boolean)
        ___BRDebug.EnterMethod2(DebugMode.Normal, $"Player Reference {_Reference}, {NameOf(newPosition)}:{newPosition}")

        ' The location hook runs before CheckCanProceed, so the check sees the resolved media
        ' item.
        If ResolveMediaLocationAsync IsNot Nothing Then
            Await ResolveMediaLocationAsync.Invoke(Me, newMediaItem)
        End If

        ' A rejected item returns before the semaphore is taken, so this path has nothing to
        ' release.
        If Not CheckCanProceed(newMediaItem) Then
            ___BRDebug.ExitMethod("Can't proceed")
            Return False
        End If
        Await _SendInProgressSlim.WaitAsync()
        Dim errorText As String = String.Format(My.Resources.MediaResources.CallingRemotePlayerEngine0ToSeekAnItemToText, _Reference, newMediaItem.ToString(), newPosition.ToString())
        Try
            ' The flag stays True for the whole remote call and is cleared in Finally whatever the
            ' result.
            IsSlowAsyncActionActive = True
            If _HubProxy IsNot Nothing Then
                Dim result = Await _HubProxy.Invoke(Of BooleanResult)(NameOf(SeekItemAsync), Reference, newMediaItem, newPosition, params)

                Return result?.Result
            ElseIf _GrpcClient IsNot Nothing Then
                ' gRPC carries the item and params as JSON text and the position as whole seconds
                ' with fraction. For example, 1 minute 30.5 seconds is sent as 90.5. Params of
                ' Nothing are serialised by Json.NET as the text null.
                Dim request = New SeekItemRequest() With {.PlayerReference = Reference,
                                                          .MediaItemJson = Json.JsonConvert.SerializeObject(newMediaItem),
                                                          .PositionSeconds = newPosition.TotalSeconds,
                                                          .ItemParamsJson = Json.JsonConvert.SerializeObject(params)}
                Dim result = Await _GrpcClient.SeekItemAsync(request, GetDefaultCallOptions)

                Return result?.Result
            Else
                Return Nothing
            End If
        Catch exGRPC As RpcException
            ___BRDebug.ReportError($"(GRPC {exGRPC.StatusCode.ToString}) " & errorText, exGRPC, True, exGRPC.StatusCode = StatusCode.DeadlineExceeded)
            Return False
        Catch ex As Exception
            ___BRDebug.ReportError(errorText, ex, True, False)
            Return False
        Finally
            IsSlowAsyncActionActive = False
            _SendInProgressSlim.Release()
            ___BRDebug.ExitMethod2(DebugMode.Normal, "")
        End Try
    End Function

    Public Overrides Async Function SeekActualPercentAsync(seekPercentage As Double, Optional actionSource As MediaPlayerState.PlayerEventArgs.ActionSourceEnum = MediaPlayerState.PlayerEventArgs.ActionSourceEnum.System) As Task(Of Boolean)
        ' This uses the separate seek semaphore, not the send lock, so a percentage seek can
        ' overlap a close or an item seek.
        Await _SeekInProgress.WaitAsync()
        Dim errorText As String = String.Format(My.Resources.MediaResources.CallingRemotePlayerEngine0ToSeekactualpercentasyncText, _Reference)
        Try
            If _HubProxy IsNot Nothing Then
                Dim result = Await _HubProxy.Invoke(Of BooleanResult)(NameOf(SeekActualPercentAsync), Reference, seekPercentage, actionSource)

                Return result?.Result
            ElseIf _GrpcClient IsNot Nothing Then
                Dim request = New SeekPositionPercentageRequest() With {.PlayerReference = Reference, .PositionPercentage = seekPercentage, .ActionSource = actionSource}
                Dim result = Await _GrpcClient.SeekActualPercentAsync(request, GetDefaultCallOptions)

                Return result?.Result
            Else
                Return Nothing
            End If
        Catch exGRPC As RpcException
            ___BRDebug.ReportError($"(GRPC {exGRPC.StatusCode.ToString}) " & errorText, exGRPC, True, exGRPC.StatusCode = StatusCode.DeadlineExceeded)
            Return False
        Catch ex As Exception
            ___BRDebug.ReportError(errorText, ex, True, False)
            Return False
        Finally
            _SeekInProgress.Release()
        End Try
    End Function

#End Region 'Methods

End Class
End Namespace
