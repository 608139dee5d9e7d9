' Forwards fade and loop-completion commands to a remote player engine and turns its reply into a
' Boolean. The SignalR hub proxy is used when it is set; otherwise the gRPC client is used; with
' neither, the result is False. Each command first waits on _SendInProgressSlim, so only one
' command is in flight at a time, and the Finally block releases it again. Errors are passed to
' ReportError and give False. Termination sends nothing to the remote side.
Option Strict Off
Option Explicit On

Imports System.Windows
Imports System.Xml.Serialization
Imports GaldeLio.Common6
Imports GaldeLio.Common6.Audio
Imports GaldeLio.Common6.Diagnostics.Packet
Imports GaldeLio.Common6.Diagnostics.Ping
Imports GaldeLio.Common6.Mutation
Imports GaldeLio.Common6.Remoting
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadCore6.Playout2.Portability
Imports GaldeLio.MyriadCore6.Remoting
Imports GaldeLio.MyriadCoreGrpc6
Imports GaldeLio.MyriadCoreGrpc6.Remoting
Imports Microsoft.AspNet.SignalR.Client
Imports GaldeLio.MyriadMediaEngineCore6.My
Imports NodaTime
Imports MediaResources = GaldeLio.MyriadMediaEngineCore6.My.Resources.MediaResources


Namespace Connections

    ''' <summary>
    ''' Holds information about a remote media player instance and manages communication with it.
    ''' </summary>
    Partial Public Class MediaPlayerRemote
        Inherits MediaPlayerBase


        ''' <summary>
        ''' Schedules a volume fade on the remote player. The result is the remote engine's answer,
        ''' or False when there is no transport or the call throws.
        ''' </summary>
        Public Overrides Async Function FadeToAsync(startTime As TimeSpan, duration As TimeSpan, toVolume As Single,
                                                    changeReference As MediaPlayerState.VolumeChangeReasonEnum) _
            As Task(Of Boolean)

            Dim errorMessage As String

            EnterMethod2(DebugMode.TraceInfoMode,
                         $"Player Reference {_Reference}, startTime:{startTime.ToString()}, duration:{duration.ToString()}, toVolume:{toVolume}, changeReference:{changeReference.ToString()}")
            ' The wait is taken before the Try. Every path that enters the Try then reaches the
            ' Release in Finally, which keeps the semaphore count balanced for the next command.
            Await _SendInProgressSlim.WaitAsync()

            ' The message is built before the call so that both Catch blocks can report the same
            ' context. It leaves out toVolume.
            errorMessage =
                String.Format(MediaResources.CallingRemotePlayerEngine0ToAddFadetoInstructionStartAt1Over2ReferenceText,
                              _Reference,
                              startTime.ToString(),
                              duration.ToString(), changeReference.ToString())

            Try

                ' When both transports are set, the hub proxy wins and the gRPC client is not
                ' used.
                If _HubProxy IsNot Nothing Then
                    Dim b As BooleanResult =
                            Await _HubProxy _
                                .Invoke(Of BooleanResult)("FadeToAsync", Reference, startTime, duration, toVolume,
                                                          changeReference)
                    ' A missing reply object counts as failure, not success.
                    Return If(b?.Result, False)

                ElseIf _GrpcClient IsNot Nothing Then

                    ' gRPC takes the times as fractional seconds. For example, a duration of 1.5
                    ' seconds gives DurationSeconds 1.5, because TotalSeconds keeps the fraction.
                    Dim request = New FadeToRequest With _
                        {
                            .PlayerReference = Reference,
                            .StartTimeSeconds = startTime.TotalSeconds,
                            .DurationSeconds = duration.TotalSeconds,
                            .ToVolume = toVolume,
                            .ChangeReference = changeReference
                        }

                    Dim b As GBooleanResult =
                            Await _GrpcClient _
                                .FadeToAsync(request, GetDefaultCallOptions())

                    Return b?.Result

                Else
                    Return False
                End If


            Catch ex As Grpc.Core.RpcException
                ' The text gets the gRPC status code as a prefix. The last argument is True only
                ' for DeadlineExceeded, so ReportError can tell timeouts apart from other RPC
                ' failures.
                ReportError(String.Format("(GRPC {0}) ", ex.StatusCode.ToString()) & errorMessage,
                            ex,
                            True,
                            ex.StatusCode = Grpc.Core.StatusCode.DeadlineExceeded)
                Return False

            Catch ex As Exception
                ReportError(errorMessage, ex, True, False)
                Return False

            Finally
                _SendInProgressSlim.Release()
                ExitMethod2(DebugMode.TraceInfoMode, "")

            End Try

        End Function


        ''' <summary>
        ''' Asks the remote player to finish its active loop. jumpToLoopEnd is passed through
        ''' unchanged on both transports, and the serialising, fallback and error rules match
        ''' FadeToAsync.
        ''' </summary>
        Public Overrides Async Function CompleteActiveLoopAsync(jumpToLoopEnd As Boolean) As Task(Of Boolean)

            Dim errorMessage As String

            EnterMethod2(DebugMode.TraceInfoMode, $"Player Reference {_Reference}")
            Await _SendInProgressSlim.WaitAsync()

            errorMessage =
                String.Format(MediaResources.CallingRemotePlayerEngine0ToExitCurrentLoopText, _Reference)


            Try

                If _HubProxy IsNot Nothing Then
                    Dim b As BooleanResult =
                            Await _HubProxy _
                                .Invoke(Of BooleanResult)("CompleteActiveLoopAsync", Reference, jumpToLoopEnd)
                    Return If(b?.Result, False)

                ElseIf _GrpcClient IsNot Nothing Then

                    Dim request = New CompleteActiveLoopRequest With _
                        {
                            .PlayerReference = Reference,
                            .JumpToLoopEnd = jumpToLoopEnd
                        }

                    Dim b As GBooleanResult =
                            Await _GrpcClient _
                                .CompleteActiveLoopAsync(request, GetDefaultCallOptions())

                    Return b?.Result

                Else
                    Return False
                End If


            Catch ex As Grpc.Core.RpcException
                ' As in FadeToAsync, only a DeadlineExceeded status sets the final flag.
                ReportError(String.Format("(GRPC {0}) ", ex.StatusCode.ToString()) & errorMessage,
                            ex,
                            True,
                            ex.StatusCode = Grpc.Core.StatusCode.DeadlineExceeded)
                Return False

            Catch ex As Exception
                ReportError(errorMessage, ex, True, False)
                Return False

            Finally
                _SendInProgressSlim.Release()
                ExitMethod2(DebugMode.TraceInfoMode, "")

            End Try

        End Function


        ''' <summary>
        ''' Contacts no remote engine. Awaiting a completed task gives the Async override a result
        ''' without doing any work.
        ''' </summary>
        Public Overrides Async Function TerminatePlayerAsync() As Task

            Await Task.CompletedTask

            'Prevent further commands
            _Initialised = False

        End Function

    End Class

End Namespace
