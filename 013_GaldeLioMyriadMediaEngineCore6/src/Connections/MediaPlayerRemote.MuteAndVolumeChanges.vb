' Forwards mute, unmute and volume-change requests to a remote player engine over whichever
' transport is connected. The hub proxy is tried first, and the gRPC client is used only when no
' hub proxy is set. Each method sends the player Reference with its argument and turns the remote
' boolean result into its return value. It returns False when neither transport exists. Failures
' are passed to ReportError rather than thrown, with gRPC errors prefixed by their status code.
' Only the two volume-change methods take the shared _SendInProgressSlim semaphore, so those calls
' run one at a time.
Imports System.Runtime.CompilerServices

Imports GaldeLio.Common6
Imports GaldeLio.Common6.Enums
Imports Newtonsoft.Json

Namespace Connections
    Partial Public Class MediaPlayerRemote
        Inherits MediaPlayerBase

#Region "IPlayer - Output Mute/UnMute"

        ''' <summary>
        ''' The local PlayerIsMuted flag is set before the remote call is made. Only an exception
        ''' resets it to False; a remote reply of failure leaves it True.
        ''' </summary>
        Public Overrides Async Function MuteOutputAsync(fadeDuration As TimeSpan) As Task(Of Boolean)

            Dim methodName = String.Format(My.Resources.MediaResources.CallingRemotePlayerEngine0ToMuteOutputText, _Reference)
            PlayerIsMuted = True

            Try

                If _HubProxy IsNot Nothing Then

                    ' The hub receives the TimeSpan itself, while the gRPC request below carries
                    ' the duration as seconds.
                    Dim result = Await _HubProxy.Invoke(Of Common6.BooleanResult)("MuteAsync", Reference, fadeDuration)

                    Return Common6.CommonMethods.IsSuccess(result)

                End If

                If _GrpcClient IsNot Nothing Then

                    ' DurationSeconds comes from TotalSeconds, so a 2-second fade is sent as 2.
                    Dim request = New MyriadCoreGrpc6.MuteRequest With {
                        .PlayerReference = Reference,
                        .DurationSeconds = fadeDuration.TotalSeconds
                    }

                    Dim response As MyriadCoreGrpc6.GBooleanResult = Await _GrpcClient.MuteAsync(request, Me.GetDefaultCallOptions())
                    ' A null response makes the condition Nothing, which If treats as False, so
                    ' control falls through to Return False.
                    If response?.Result Then Return True

                End If

                Return False

            Catch ex As Grpc.Core.RpcException
                PlayerIsMuted = False
                ' The final argument to ReportError is True only for a DeadlineExceeded status,
                ' which keeps call timeouts apart from other gRPC failures.
                ReportError($"(GRPC {ex.StatusCode.ToString()}) " & methodName, ex, True, ex.StatusCode = Grpc.Core.StatusCode.DeadlineExceeded)
                Return False
            Catch ex As Exception
                PlayerIsMuted = False
                ReportError(methodName, ex, True, False)
                Return False
            Finally
                ExitMethod2(DebugMode.MethodTrace, "", NameOf(MuteOutputAsync))
            End Try

        End Function

        ''' <summary>
        ''' PlayerIsMuted is cleared before the call and is never restored, even when the call
        ''' throws.
        ''' </summary>
        Public Overrides Async Function UnMuteOutputAsync(fadeDuration As TimeSpan) As Task(Of Boolean)

            Dim methodName = String.Format(My.Resources.MediaResources.CallingRemotePlayerEngine0ToUnmuteOutputText, _Reference)

            PlayerIsMuted = False

            Try

                If _HubProxy IsNot Nothing Then

                    ' Success is decided by CommonMethods.IsSuccess on the hub result, the same
                    ' check the mute path uses.
                    Dim result = Await _HubProxy.Invoke(Of Common6.BooleanResult)("UnMuteAsync", Reference, fadeDuration)

                    Return Common6.CommonMethods.IsSuccess(result)

                End If

                If _GrpcClient IsNot Nothing Then

                    Dim request = New MyriadCoreGrpc6.UnMuteRequest With {
                        .PlayerReference = Reference,
                        .DurationSeconds = fadeDuration.TotalSeconds
                    }

                    Dim response As MyriadCoreGrpc6.GBooleanResult = Await _GrpcClient.UnMuteAsync(request, Me.GetDefaultCallOptions())
                    ' As in the mute path, a null or False response ends at Return False.
                    If response?.Result Then Return True

                End If

                Return False

            Catch ex As Grpc.Core.RpcException
                ReportError($"(GRPC {ex.StatusCode.ToString()}) " & methodName, ex, True, ex.StatusCode = Grpc.Core.StatusCode.DeadlineExceeded)
                Return False
            Catch ex As Exception
                ReportError(methodName, ex, True, False)
                Return False
            Finally
                ExitMethod2(DebugMode.MethodTrace, "", NameOf(UnMuteOutputAsync))
            End Try

        End Function

#End Region

#Region "IPlayer - Volume Change"

        ''' <summary>
        ''' The change is sent as an object to the hub but as JSON text over gRPC.
        ''' </summary>
        Public Overrides Async Function AddOrUpdateVolumeChangeAsync(change As SmoothStream6.VolumeChange) As Task(Of Boolean)

            EnterMethod2(DebugMode.MethodTrace, $"Player Reference {_Reference}", NameOf(AddOrUpdateVolumeChangeAsync))

            ' The wait sits before Try, so the Release in Finally runs only once the semaphore is
            ' actually held.
            Await _SendInProgressSlim.WaitAsync()

            Dim methodName = String.Format(My.Resources.MediaResources.CallingRemotePlayerEngine0ToAddVolumeChangeColonText, _Reference, change.Reference)

            Try

                If _HubProxy IsNot Nothing Then

                    Dim result = Await _HubProxy.Invoke(Of Common6.BooleanResult)("AddOrUpdateVolumeChangeAsync", Reference, change)

                    ' A null hub result counts as failure instead of raising a
                    ' NullReferenceException.
                    If result Is Nothing Then Return False

                    Return result.Result

                End If

                If _GrpcClient IsNot Nothing Then

                    ' JsonConvert turns the change into a JSON string because the gRPC request
                    ' carries it as text in ChangeJson.
                    Dim request = New MyriadCoreGrpc6.VolumeChangeRequest With {
                        .PlayerReference = Reference,
                        .ChangeJson = JsonConvert.SerializeObject(change)
                    }

                    Dim response = Await _GrpcClient.AddOrUpdateVolumeChangeAsync(request, Me.GetDefaultCallOptions())

                    ' If the response is null, the Nothing from response?.Result converts to False
                    ' for the Boolean return.
                    Return response?.Result

                End If

                Return False

            Catch ex As Grpc.Core.RpcException
                ReportError($"(GRPC {ex.StatusCode.ToString()}) " & methodName, ex, True, ex.StatusCode = Grpc.Core.StatusCode.DeadlineExceeded)
                Return False
            Catch ex As Exception
                ReportError(methodName, ex, True, False)
                Return False
            Finally
                _SendInProgressSlim.Release()
                ExitMethod2(DebugMode.MethodTrace, "", NameOf(AddOrUpdateVolumeChangeAsync))
            End Try

        End Function

        ''' <summary>
        ''' A change is identified by a VolumeChangeReasonEnum value, not by an object. The method
        ''' follows the same semaphore, hub-then-gRPC and error-reporting pattern as
        ''' AddOrUpdateVolumeChangeAsync.
        ''' </summary>
        Public Overrides Async Function RemoveVolumeChangeAsync(changeReference As MediaPlayerState.VolumeChangeReasonEnum) As Task(Of Boolean)

            EnterMethod2(DebugMode.MethodTrace, $"Player Reference {_Reference}, changeReference:{changeReference}", NameOf(RemoveVolumeChangeAsync))

            Await _SendInProgressSlim.WaitAsync()

            Dim methodName = String.Format(My.Resources.MediaResources.CallingRemotePlayerEngine0ToRemovePositionNotificationColonText, _Reference, changeReference)

            Try

                If _HubProxy IsNot Nothing Then

                    Dim result = Await _HubProxy.Invoke(Of Common6.BooleanResult)("RemoveVolumeChangeAsync", Reference, changeReference)

                    If result Is Nothing Then Return False

                    Return result.Result

                End If

                If _GrpcClient IsNot Nothing Then

                    ' The enum value is assigned directly to ChangeReference in the request.
                    Dim request = New MyriadCoreGrpc6.RemoveVolumeChangeRequest With {
                        .PlayerReference = Reference,
                        .ChangeReference = changeReference
                    }

                    Dim response = Await _GrpcClient.RemoveVolumeChangeAsync(request, Me.GetDefaultCallOptions())

                    Return response?.Result

                End If

                Return False

            Catch ex As Grpc.Core.RpcException
                ReportError($"(GRPC {ex.StatusCode.ToString()}) " & methodName, ex, True, ex.StatusCode = Grpc.Core.StatusCode.DeadlineExceeded)
                Return False
            Catch ex As Exception
                ReportError(methodName, ex, True, False)
                Return False
            Finally
                ' The semaphore is released on every exit path, including the early returns and
                ' the error paths, so the next volume-change call is not blocked.
                _SendInProgressSlim.Release()
                ExitMethod2(DebugMode.MethodTrace, "", NameOf(RemoveVolumeChangeAsync))
            End Try

        End Function

#End Region

    End Class
End Namespace
