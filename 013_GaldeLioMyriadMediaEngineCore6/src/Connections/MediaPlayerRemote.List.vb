' Forwards list commands (cueing a media list, clearing the list, starting the next list item) to
' a remote player engine identified by Reference. Each call uses the SignalR hub proxy when one is
' set, otherwise the gRPC client, and otherwise reports failure without calling anything. All
' three methods await the shared _SendInProgressSlim semaphore before sending and release it in
' Finally, so only one call is in flight at a time. Transport exceptions are reported and turned
' into a False result instead of being rethrown.
Imports System.Threading.Tasks
Imports GaldeLio.Common6
Imports GaldeLio.Common6.ClientModels
Imports GaldeLio.Common6.ErrorHandling
Imports GaldeLio.Common6.Logging
Imports GaldeLio.Common6.OperationResultCodeExtensions
Imports GaldeLio.Common6.Smx
Imports GaldeLio.MyriadCore6.Connections
Imports GaldeLio.MyriadMediaEngineCore6.Items
Imports Grpc.Core
Imports Microsoft.AspNet.SignalR.Client
Imports Newtonsoft.Json

Namespace Connections
    Partial Public Class MediaPlayerRemote
        Inherits MediaPlayerBase

        ''' <summary>
        ''' Returns True only when the remote engine answers with a true result; a missing
        ''' transport, a null reply or any exception yields False.
        ''' </summary>
        Public Overrides Async Function CueListAsync(mediaList As MediaList, Optional params As MediaPlayerBase.ItemParams = Nothing) As Task(Of Boolean)
            Dim success As Boolean
            ___BRDebug.EnterMethod2(DebugMode.Experimental, $"Player Reference {Me._Reference}")
            ' The semaphore is acquired before the Try, so the Release in Finally only runs once a
            ' slot is actually held.
            Await Me._SendInProgressSlim.WaitAsync
            ' This flag stays set for the whole round trip and is cleared in Finally; the other
            ' list methods here leave it untouched.
            Me.IsSlowAsyncActionActive = True
            Dim notes As String = String.Format(My.Resources.MediaResources.CallingRemotePlayerEngine0ToCueListText, _Reference, mediaList.ToString)
            Try
                If Me._HubProxy IsNot Nothing Then
                    Dim d As BooleanResult = Await Me._HubProxy.Invoke(Of BooleanResult)("CueListAsync", Me.Reference, mediaList, params)
                    ' AndAlso short-circuits, so a null reply counts as failure instead of
                    ' throwing.
                    success = d IsNot Nothing AndAlso d.Result
                ElseIf Me._GrpcClient IsNot Nothing Then
                    ' The gRPC request carries the list and params as JSON text rather than typed
                    ' fields; a Nothing params serializes to the JSON literal null.
                    Dim request As New MyriadCoreGrpc6.CueListRequest With {
                        .PlayerReference = Me.Reference,
                        .MediaListJson = JsonConvert.SerializeObject(mediaList),
                        .ItemParamsJson = JsonConvert.SerializeObject(params)
                    }
                    ' Logging the full JSON is gated on the FINEST level, so the message string is
                    ' only built when that detail is wanted.
                    If ___BRDebug.DebugMode >= DebugMode.FINEST Then ___BRDebug.Append($"Calling GRPC.CueListAsync MediaListJson:'{request.MediaListJson}' ItemParamsJson:{request.ItemParamsJson}", DebugMode.FINEST, DebugIndent.None)
                    Dim d As MyriadCoreGrpc6.GBooleanResult = Await Me._GrpcClient.CueListAsync(request, Me.GetDefaultCallOptions)
                    ' When d is Nothing, d?.Result is Nothing, which converts to False for the
                    ' Boolean.
                    success = d?.Result
                Else
                    success = False
                End If
            Catch ex As Grpc.Core.RpcException
                ' The last argument is True only for a DeadlineExceeded status, so timeouts are
                ' reported differently from other gRPC failures.
                ___BRDebug.ReportError($"(GRPC {ex.StatusCode.ToString}) " & notes, ex, True, ex.StatusCode = StatusCode.DeadlineExceeded)
                success = False
            Catch ex As Exception
                ___BRDebug.ReportError(notes, ex, True, False)
                success = False
            Finally
                Me._SendInProgressSlim.Release()
                Me.IsSlowAsyncActionActive = False
                ___BRDebug.ExitMethod2(DebugMode.Experimental, "")
            End Try
            Return success
        End Function

        ''' <summary>
        ''' Completes without a result: the reply from either transport is ignored, and failures are
        ''' only reported, never rethrown.
        ''' </summary>
        Public Overrides Async Function ListClearItemsAsync() As Task
            ___BRDebug.EnterMethod2(DebugMode.Experimental, $"Player Reference {Me._Reference}")
            Await Me._SendInProgressSlim.WaitAsync
            Dim notes As String = String.Format(My.Resources.MediaResources.CallingRemotePlayerEngine0ToClearListText, _Reference)
            Try
                If Me._HubProxy IsNot Nothing Then
                    ' The BooleanResult is awaited only so the call finishes before the semaphore
                    ' is released; its value is discarded.
                    Await Me._HubProxy.Invoke(Of Common6.BooleanResult)("ListClearItemsAsync", Me.Reference)
                ElseIf Me._GrpcClient IsNot Nothing Then
                    Dim request As New MyriadCoreGrpc6.PlayerBasicRequest With {
                        .PlayerReference = Me.Reference
                    }
                    Dim d As MyriadCoreGrpc6.GBooleanResult = Await Me._GrpcClient.ListClearItemsAsync(request, Me.GetDefaultCallOptions)
                End If
            Catch ex As Grpc.Core.RpcException
                ___BRDebug.ReportError($"(GRPC {ex.StatusCode.ToString}) " & notes, ex, True, ex.StatusCode = StatusCode.DeadlineExceeded)
            Catch ex As Exception
                ___BRDebug.ReportError(notes, ex, True, False)
            Finally
                Me._SendInProgressSlim.Release()
                ___BRDebug.ExitMethod2(DebugMode.Experimental, "")
            End Try
        End Function

        Public Overrides Async Function PlayNextListItemAsync(fadeOutPreviousDuration As TimeSpan) As Task(Of Boolean)
            Dim success As Boolean
            ___BRDebug.EnterMethod2(DebugMode.Experimental, $"Player Reference {Me._Reference}")
            Await Me._SendInProgressSlim.WaitAsync
            Dim notes As String = String.Format(My.Resources.MediaResources.CallingRemotePlayerEngine0ToRequestToStartNextItemText, _Reference)
            Try
                If Me._HubProxy IsNot Nothing Then
                    Dim d As BooleanResult = Await Me._HubProxy.Invoke(Of BooleanResult)("PlayNextListItemAsync", Me.Reference, fadeOutPreviousDuration)
                    success = CommonMethods.IsSuccess(d)
                ElseIf Me._GrpcClient IsNot Nothing Then
                    Dim request As New MyriadCoreGrpc6.PlayNextListItemRequest With {
                        .PlayerReference = Me.Reference,
                        .FadeOutPreviousDurationSeconds = fadeOutPreviousDuration.TotalSeconds
                    }
                    Dim d As MyriadCoreGrpc6.GBooleanResult = Await Me._GrpcClient.PlayNextListItemAsync(request, Me.GetDefaultCallOptions)
                    ' A null gRPC reply gives False here, the same as on the cue path.
                    success = d?.Result
                Else
                    success = False
                End If
            Catch ex As Grpc.Core.RpcException
                ___BRDebug.ReportError($"(GRPC {ex.StatusCode.ToString}) " & notes, ex, True, ex.StatusCode = StatusCode.DeadlineExceeded)
                success = False
            Catch ex As Exception
                ___BRDebug.ReportError(notes, ex, True, False)
                success = False
            Finally
                ' Releasing in Finally keeps the semaphore from staying held after an exception,
                ' which would otherwise block every later call.
                Me._SendInProgressSlim.Release()
                ___BRDebug.ExitMethod2(DebugMode.Experimental, "")
            End Try
            Return success
        End Function

    End Class
End Namespace
