' Releases this split manager's connection and forwards show info, log items and social messages
' to each split player. ReleaseConnectionAsync holds the connection status semaphore while it
' clears the reconnect request, takes each player off air, unlinks local now-playing info and
' disconnects remote masters, and then marks the manager disconnected and refreshes split status.
' The send methods start each player's send without awaiting it and report success straight away.
Imports System.Data.SqlClient
Imports GaldeLio
Imports GaldeLio.Common6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadCore6.MyriadConstants
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.AdvertBreaks
Imports GaldeLio.MyriadDatabaseCore6.ServerManagement
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadPlayoutCore6.Connections
Imports GaldeLio.MyriadPlayoutCore6.Connections.MyriadNetwork
Imports GaldeLio.MyriadPlayoutCore6.Player
Imports GaldeLio.MyriadPlayoutCore6.Scheduler
Imports GaldeLio.MyriadPublicData.Core.Models
Imports GaldeLio.MyriadPublicData.Core.Models.ControlCommands

Namespace Splits

    Partial Public Class SplitManager
        Inherits MyriadConnectionBase
        Implements ISplitManager

#Region "Split Players"

#Region "Methods"

#Region "Connections"

        Public Overrides Async Function ReleaseConnectionAsync(reason As OnAirControl.ReleaseReasonEnum) As Task
            ___BRDebug.EnterMethod2(, $"Reason: {reason}")
            ' WaitAsync(2000) returns False after two seconds without the semaphore. The teardown
            ' still runs in that case, and the Finally releases only when the wait succeeded, so
            ' the count is never raised by a release that had no wait.
            Dim isSemaphoreHeld As Boolean = Await _ConnectionStatusSemaphore.WaitAsync(2000)
            Try

            ' to avoid reconnect loop
            IsConnectionRequested = False
            For Each t As SplitPlayerBase In _SplitPlayers
                ' release onair to avoid playing at next reconnect
                t.OnAir?.ReleaseOnAirControl(OnAirControl.ReleaseReasonEnum.ConnectionReleased, True)

                ' unlink local split players nowplaying info
                If TypeOf t Is LocalSplitPlayer Then
                    UnLinkStationNowPlayingInformation(t.StationId)
                End If
                ' Remote masters are disconnected one at a time, each awaited in list order before
                ' the next player is handled.
                If TypeOf t Is RemoteSplitMaster Then Await DirectCast(t, RemoteSplitMaster).DisconnectFromMasterAsync()
            Next
            ' remove connection status
            IsConnected = False
            ' This runs after IsConnected is set False, so the refreshed status shows the
            ' disconnect.
            UpdateSplitStatus()
            Finally
            If isSemaphoreHeld Then
                _ConnectionStatusSemaphore.Release()
            End If
            End Try
            ___BRDebug.ExitMethod2()
        End Function
#End Region

#Region "Sends"
        ''' <summary>
        ''' CurrenDirectoryItem, NextDirectoryItem & SplitControl
        ''' </summary>
        Public Overrides Async Function SendCurrentShowInfoAsync() As Task(Of Boolean)
            ___BRDebug.EnterMethod()
            For Each basePlayer In SplitPlayers
                ' The task is stored but not awaited, so no player's send is waited on, and its
                ' outcome never reaches this method.
                Dim dummy = basePlayer.SendCurrentShowInfoAsync
            Next
            ' This completes at once and only gives the Async method an Await.
            Await Task.CompletedTask
            ___BRDebug.ExitMethod()
            Return True
        End Function
        ''' <summary>
        ''' CurrentLogItem, NexLogItem, to the split players
        ''' </summary>
        Public Overrides Async Function SendCurrentAndNextLogItemsAsync() As Task
            ___BRDebug.EnterMethod()
            For Each basePlayer In SplitPlayers
                Dim dummy = basePlayer.SendCurrentAndNextLogItemsAsync
            Next
            Await Task.CompletedTask
            ___BRDebug.ExitMethod()
        End Function

        Public Overrides Async Function SendSocialMessageAsync(reference As String, message As String, source As SendSocialMessageSourceEnum) As Task(Of Boolean)
            ___BRDebug.EnterMethod()
            For Each basePlayer In SplitPlayers
                ' For a Nothing player the ?. check skips its connections, and both TypeOf tests
                ' below are False, so the entry is passed over.
                If basePlayer?.ExternalConnections IsNot Nothing Then
                    For Each connection In basePlayer.ExternalConnections
                        Dim unused = connection.SendSocialMessageAsync(reference, message, source)
                    Next
                End If
                If TypeOf basePlayer Is RemoteSplitMaster Then
                    ' Like the external sends above, these calls are started but not awaited.
                    DirectCast(basePlayer, RemoteSplitMaster).SendSocialMessageAsync(reference, message, source)
                End If
                If TypeOf basePlayer Is RemoteSplitPlayer Then
                    DirectCast(basePlayer, RemoteSplitPlayer).SendSocialMessageAsync(reference, message, source)
                End If
            Next
            Await Task.CompletedTask
            ___BRDebug.ExitMethod()
            ' Returns True whatever the individual sends later do.
            Return True
        End Function

#End Region

#End Region

#End Region

    End Class

End Namespace
