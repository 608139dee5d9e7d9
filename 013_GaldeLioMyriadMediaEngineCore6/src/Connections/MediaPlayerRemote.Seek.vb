Imports System.Threading.Tasks
Imports System.Timers
Imports GaldeLio.Common6
Imports GaldeLio.Common6.EnumHelper
Imports GaldeLio.Common6.Extensions
Imports GaldeLio.MyriadCoreGrpc6
Imports Grpc.Core

Namespace Connections
Partial Public Class MediaPlayerRemote
    Inherits MediaPlayerBase

    ''' <summary>
    ''' Alters the progress through the current media item to the specified percentage through the item
    ''' </summary>
    ''' <param name="seekPercentage">Must be a value between 0 and 100.  Values less than zero will be interpreted as zero; values greater than 100 will be interpreted as 100</param>
    ''' <param name="actionSource"></param>
    ''' <returns>Returns a Task(Of Boolean) as True if successful, False if not</returns>
    Public Overrides Async Function SeekPercentAsync(seekPercentage As Double, Optional actionSource As MediaPlayerState.PlayerEventArgs.ActionSourceEnum = MediaPlayerState.PlayerEventArgs.ActionSourceEnum.System) As Task(Of Boolean)
        ' Percent seeks wait on their own semaphore, not the one used by the other two seeks, so
        ' they are serialised only against each other. The wait sits outside Try so that Finally
        ' releases only a slot that was actually taken.
        Await _SeekInProgress.WaitAsync()
        ' The message is built before the call so that both Catch blocks can report it.
        Dim msg As String = String.Format(My.Resources.MediaResources.CallingRemotePlayerEngine0ToSeekpercentasyncText, _Reference)
        Try
            ' The hub connection takes precedence when both it and gRPC are set.
            If _HubProxy IsNot Nothing Then
                Dim result As Common6.BooleanResult = Await _HubProxy.Invoke(Of Common6.BooleanResult)("SeekPercentAsync", Reference, seekPercentage, actionSource)
                ' A missing reply counts as failure.
                Return result IsNot Nothing AndAlso result.Result
            ElseIf _GrpcClient IsNot Nothing Then
                ' No range check is done here; the percentage is sent as given.
                Dim request As New SeekPositionPercentageRequest With {.PlayerReference = Reference, .PositionPercentage = seekPercentage, .ActionSource = actionSource}
                Dim result = Await _GrpcClient.SeekPercentAsync(request, GetDefaultCallOptions)
                Return result?.Result
            Else
                ' With no connection the seek fails without reporting an error.
                Return False
            End If
        Catch ex As RpcException
            ' The last flag is True only when the call ran past its deadline.
            Call ReportError($"(GRPC {ex.StatusCode.ToString}) {msg}", ex, True, ex.StatusCode = StatusCode.DeadlineExceeded)
            Return False
        Catch ex As Exception
            Call ReportError(msg, ex, True, False)
            Return False
        Finally
            _SeekInProgress.Release()
        End Try
    End Function

    ''' <summary>
    ''' Alters progress through the current media item to the specified time
    ''' </summary>
    ''' <param name="newPosition">a TimeSpan value which the Position property will be set to</param>
    ''' <param name="actionSource"></param>
    ''' <returns>Returns a Task(Of Boolean) as True if successful, False if not</returns>
    Public Overrides Async Function SeekActualPositionAsync(ByVal newPosition As TimeSpan, Optional actionSource As MediaPlayerState.PlayerEventArgs.ActionSourceEnum = MediaPlayerState.PlayerEventArgs.ActionSourceEnum.System) As Task(Of Boolean)

        Await _SendInProgressSlim.WaitAsync()
        Dim msg As String = String.Format(My.Resources.MediaResources.CallingRemotePlayerEngine0ToSeekactualpositionText, _Reference)
        Try

            If _HubProxy IsNot Nothing Then
                Dim result As Common6.BooleanResult = Await _HubProxy.Invoke(Of Common6.BooleanResult)("SeekActualPositionAsync", Reference, newPosition, actionSource)
                Return result IsNot Nothing AndAlso result.Result
            ElseIf _GrpcClient IsNot Nothing Then
                ' Both time seeks send the same request type, and only the RPC method tells
                ' absolute from relative. TotalSeconds keeps fractions, so 1.5 s is sent as 1.5.
                Dim request As New SeekPositionRequest With {.PlayerReference = Reference, .PositionSeconds = newPosition.TotalSeconds, .ActionSource = actionSource}
                Dim result = Await _GrpcClient.SeekActualPositionAsync(request, GetDefaultCallOptions)
                Return result?.Result
            Else
                Return False
            End If
        Catch ex As RpcException
            Call ReportError($"(GRPC {ex.StatusCode.ToString}) {msg}", ex, True, ex.StatusCode = StatusCode.DeadlineExceeded)
            Return False
        Catch ex As Exception
            Call ReportError(msg, ex, True, False)
            Return False
        Finally
            _SendInProgressSlim.Release()
        End Try

    End Function

    ''' <summary>
    ''' Alters the progress through the current media item based on a TimeSpan which represents the amount 
    ''' of time to adjust the Position property by.  Positive values will increase the Position (moving 
    ''' forward in time) while negative values will move backward in time.
    ''' </summary>
    ''' <param name="newPosition">A TimeSpan object which represents the amount of time to skip</param>
    ''' <returns>A Task(Of boolean) to indicate success or failure</returns>
    Public Overrides Async Function SeekPositionAsync(ByVal newPosition As TimeSpan, Optional actionSource As MediaPlayerState.PlayerEventArgs.ActionSourceEnum = MediaPlayerState.PlayerEventArgs.ActionSourceEnum.System) As Task(Of Boolean)

        Await _SendInProgressSlim.WaitAsync()
        Dim msg As String = String.Format(My.Resources.MediaResources.CallingRemotePlayerEngine0ToSeekpositionText, _Reference)
        Try
            If _HubProxy IsNot Nothing Then
                Dim result As Common6.BooleanResult = Await _HubProxy.Invoke(Of Common6.BooleanResult)("SeekPositionAsync", Reference, newPosition, actionSource)
                Return result IsNot Nothing AndAlso result.Result
            ElseIf _GrpcClient IsNot Nothing Then
                ' A negative offset stays negative, so minus 5 s is sent as -5.
                Dim request As New SeekPositionRequest With {.PlayerReference = Reference, .PositionSeconds = newPosition.TotalSeconds, .ActionSource = actionSource}
                Dim result = Await _GrpcClient.SeekPositionAsync(request, GetDefaultCallOptions)
                Return result?.Result
            Else
                Return False
            End If
        Catch ex As RpcException
            Call ReportError($"(GRPC {ex.StatusCode.ToString}) {msg}", ex, True, ex.StatusCode = StatusCode.DeadlineExceeded)
            Return False
        Catch ex As Exception
            Call ReportError(msg, ex, True, False)
            Return False
        Finally
            _SendInProgressSlim.Release()
        End Try

    End Function



End Class
End Namespace
