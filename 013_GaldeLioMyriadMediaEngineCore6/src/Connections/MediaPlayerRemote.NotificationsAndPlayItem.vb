' Forwards position-notification and play-item requests for one player to a remote player engine,
' identified by its player reference. Each method checks for a hub proxy first, then falls back to
' a gRPC client, and returns False when neither is set. Every call waits on the shared
' _SendInProgressSlim semaphore so only one request is in flight at a time, and releases it in
' Finally on every exit path. Failures are logged and reported as False rather than thrown. On the
' gRPC path, complex arguments travel as Newtonsoft JSON strings inside the request messages.
Imports GaldeLio.Common6.BRTimeSpanExtensions
Imports GaldeLio.Common6
Imports GaldeLio.Common6.UI
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadCoreGrpc6
Imports GaldeLio.SmoothStream6
Imports GaldeLio.SmoothStream6.AudioPlayer
Imports GaldeLio.SmoothStream6.Types
Namespace Connections
    Partial Public Class MediaPlayerRemote

        Inherits MediaPlayerBase

#Region "Methods"
#Region "Notifications"

        ''' <summary>
        ''' Asks the remote engine to register a position notification and returns the engine's
        ''' Boolean answer, or False on any failure.
        ''' </summary>
        Public Overrides Async Function AddPositionNotificationAsync(ByVal position As PositionNotification) As Task(Of Boolean)
            ___BRDebug.EnterMethod2(DebugMode.ExitOnly, $"Player Reference {_Reference}, position: {position}")
            ' The semaphore is taken before the Try, so the Finally releases exactly the one slot
            ' acquired here, even when a return or exception leaves the method.
            Await _SendInProgressSlim.WaitAsync
            Dim msg As String = String.Format(My.Resources.MediaEngineResources.CallingRemotePlayerEngine0ToAddPositionNotificationColonText, _Reference, position?.ToString)

            Try
                ' The hub proxy wins when both transports are set, so the gRPC branch runs only
                ' when no hub connection exists.
                If _HubProxy IsNot Nothing Then
                    Dim result As BooleanResult = Await _HubProxy.Invoke(Of BooleanResult)("AddPositionNotificationAsync", Reference, position)
                    ' A missing reply from the hub counts as failure rather than an error.
                    If result Is Nothing Then
                        Return False
                    Else
                        Return result.Result
                    End If
                ElseIf _GrpcClient IsNot Nothing Then

                    ' A Nothing position is sent as a Nothing JSON field instead of being
                    ' serialized, so the request is still built and sent.
                    Dim PositionNotificationJson As String = Nothing
                    If position IsNot Nothing Then
                        PositionNotificationJson = Newtonsoft.Json.JsonConvert.SerializeObject(position)
                    End If

                    Dim data As New AddPositionNotificationRequest With {
                            .PlayerReference = Reference,
                            .PositionNotificationJson = PositionNotificationJson
                        }

                    Dim result = Await _GrpcClient.AddPositionNotificationAsync(data, GetDefaultCallOptions)
                    Return result?.Result
                Else
                    Return False
                End If

            Catch ex As Grpc.Core.RpcException
                ' The gRPC status code is prefixed to the logged message, and whether the call hit
                ' its deadline is passed to the reporter as a separate flag.
                ___BRDebug.ReportError($"(GRPC {ex.StatusCode.ToString}) " & msg, ex, True, ex.StatusCode = Grpc.Core.StatusCode.DeadlineExceeded)
                Return False
            Catch ex As Exception
                ___BRDebug.ReportError(msg, ex, True, False)
                Return False
            Finally
                _SendInProgressSlim.Release()
                ___BRDebug.ExitMethod2(DebugMode.ExitOnly, "")
            End Try
        End Function

        ''' <summary>
        ''' Removes a notification previously added on the remote engine, identified by
        ''' eventReference. userData travels with it on both transports.
        ''' </summary>
        Public Overrides Async Function RemovePositionNotificationAsync(ByVal eventReference As Long, ByVal userData As Long) As Task(Of Boolean)
            ___BRDebug.EnterMethod2(DebugMode.ExitOnly, $"Player Reference {_Reference}, eventReference:{eventReference}")
            Await _SendInProgressSlim.WaitAsync
            Dim msg As String = String.Format(My.Resources.MediaResources.CallingRemotePlayerEngine0ToRemovePositionNotificationColonText, _Reference, eventReference)
            Try
                If _HubProxy IsNot Nothing Then
                    Dim result As BooleanResult = Await _HubProxy.Invoke(Of BooleanResult)("RemovePositionNotificationAsync", Reference, eventReference, userData)
                    If result Is Nothing Then
                        Return False
                    Else
                        Return result.Result
                    End If
                ElseIf _GrpcClient IsNot Nothing Then

                    ' The gRPC request names the event reference NotifyReference.
                    Dim data As New RemovePositionNotificationRequest With {
                            .PlayerReference = Reference,
                            .NotifyReference = eventReference,
                            .UserData = userData
                        }

                    Dim result = Await _GrpcClient.RemovePositionNotificationAsync(data, GetDefaultCallOptions)
                    Return result?.Result
                Else
                    Return False
                End If

            Catch ex As Grpc.Core.RpcException
                ___BRDebug.ReportError($"(GRPC {ex.StatusCode.ToString}) " & msg, ex, True, ex.StatusCode = Grpc.Core.StatusCode.DeadlineExceeded)
                Return False
            Catch ex As Exception
                ___BRDebug.ReportError(msg, ex, True, False)
                Return False
            Finally
                _SendInProgressSlim.Release()
                ___BRDebug.ExitMethod2(DebugMode.ExitOnly, "")
            End Try
        End Function

#End Region

#Region "Playout"

        ''' <summary>
        ''' Plays an item on the remote engine and returns its Boolean answer. A rejected item
        ''' returns False without ever taking the semaphore.
        ''' </summary>
        Public Overrides Async Function PlayItemAsync(ByVal newMediaItem As MediaItem, Optional ByVal params As ItemParams = Nothing) As Task(Of Boolean)
            ___BRDebug.EnterMethod2(DebugMode.ExitOnly, $"Player Reference {_Reference}")
            ' The optional resolver runs first, so CheckCanProceed and the remote call both see
            ' the item's location after resolution.
            If ResolveMediaLocationAsync IsNot Nothing Then
                Await ResolveMediaLocationAsync.Invoke(Me, newMediaItem)
            End If

            ' This check happens before the semaphore wait, so an item that cannot proceed never
            ' blocks other senders.
            If Not CheckCanProceed(newMediaItem) Then
                ___BRDebug.ExitMethod("Can't proceed")
                Return False
            End If

            Await _SendInProgressSlim.WaitAsync

            Dim msg = String.Format(My.Resources.MediaResources.CallingRemotePlayerEngine0ToPlayAnItemText, _Reference)

            Try
                ' Set inside the Try and cleared in Finally, so the flag covers only the remote
                ' call and is reset even when the call fails.
                IsSlowAsyncActionActive = True
                If _HubProxy IsNot Nothing Then
                    Dim result As BooleanResult = Await _HubProxy.Invoke(Of BooleanResult)("PlayItemAsync", Reference, newMediaItem, params)
                    If result Is Nothing Then
                        Return False
                    Else
                        Return result.Result
                    End If
                ElseIf _GrpcClient IsNot Nothing Then

                    ' Both the item and the optional params are sent as JSON. A Nothing params
                    ' serializes to the JSON literal null rather than being omitted.
                    Dim data As New PlayerItemRequest With {
                            .PlayerReference = Reference,
                            .MediaItemJson = Newtonsoft.Json.JsonConvert.SerializeObject(newMediaItem),
                            .ItemParamsJson = Newtonsoft.Json.JsonConvert.SerializeObject(params)
                        }

                    Dim result = Await _GrpcClient.PlayItemAsync(data, GetDefaultCallOptions)
                    Return result?.Result
                Else
                    Return False
                End If

            Catch ex As Grpc.Core.RpcException
                ___BRDebug.ReportError($"(GRPC {ex.StatusCode.ToString}) " & msg, ex, True, ex.StatusCode = Grpc.Core.StatusCode.DeadlineExceeded)
                Return False
            Catch ex As Exception
                ___BRDebug.ReportError(msg, ex, True, False)
                Return False
            Finally
                ' The flag is cleared before the semaphore is released, so the next sender never
                ' sees the flag still set from this call.
                IsSlowAsyncActionActive = False
                _SendInProgressSlim.Release()
                ___BRDebug.ExitMethod2(DebugMode.ExitOnly, "")
            End Try
        End Function

#End Region
#End Region

    End Class

End Namespace
