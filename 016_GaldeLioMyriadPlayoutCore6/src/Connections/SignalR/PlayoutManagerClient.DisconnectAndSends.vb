' Manages the playout manager hub client's connection lifecycle and sends now-playing, show and
' social messages through the hub proxy. While disconnecting, it stops requesting QAE events and
' drops any split roles. Once disconnected, it disables each remote media player, clears them on
' the dispatcher and resets the remote state to Nothing. On reconnect, a split slave registers
' again with its saved information; closing the connection clears only the split controller flag.
' The send methods never throw: they return a failed BooleanResult when there is no hub proxy or
' when the call raises.
#Region "Imports statements"

Imports System.Drawing
Imports System.Windows.Forms
Imports GaldeLio.Common6
Imports GaldeLio.Common6.Audio.Format
Imports GaldeLio.Directory6
Imports GaldeLio.HardCoreClient6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.LogItem
Imports GaldeLio.MyriadDatabaseCore6.NowPlaying
Imports GaldeLio.MyriadDatabaseCore6.OnAirControl
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadMediaEngineCore6.Connections
Imports GaldeLio.MyriadMediaEngineCore6.MediaEngineState
Imports GaldeLio.MyriadMediaEngineCore6.MediaPlayerState
Imports GaldeLio.MyriadPlayoutCore6.Connections.SignalR
Imports GaldeLio.MyriadPlayoutCore6.Modules.HubInfo
Imports GaldeLio.MyriadPublicData.Core
Imports GaldeLio.SmoothStream6
Imports Dropbox.Api
Imports Microsoft.AspNet.SignalR.Client
Imports Newtonsoft.Json

#End Region

Namespace Connections.SignalR

Partial Public Class PlayoutManagerClient
    Inherits RemoteClientConnectionBase
    Implements IPlayoutManagerCallback

    Protected Overrides Async Function DoDisconnectingWorkAsync() As Task

        ' The backing field is set directly, so the change is raised by hand for listeners of
        ' RequestQaeEvents.
        Me._RequestQaeEvents = False
        NotifyPropertyChanged(NameOf(RequestQaeEvents))

        ' Both roles are checked on their own, so a client holding both unregisters from each,
        ' slave first.
        If _IsSplitSlave Then Await UnRegisterAsSplitSlaveAsync()
        If _IsSplitController Then Await UnRegisterAsSplitControllerAsync()

    End Function

    Protected Overrides Async Function DoDisconnectedWorkAsync() As Task

        ' disable audio players
        If Me.MediaEngineRemote IsNot Nothing Then
            Me.MediaEngineRemote.HubProxy = Nothing
            Dim MediaPlayers As MediaPlayers = Me.MediaEngineRemote?.RemoteMediaPlayers
            If MediaPlayers IsNot Nothing Then
                Try
                    ' ToList takes a snapshot so the loop does not walk the live collection. The
                    ' inner Try lets one failing player, or one that fails the cast to
                    ' MediaPlayerRemote, leave the others to be disabled.
                    For Each Player As MediaPlayerBase In MediaPlayers.Players.Values.ToList
                        Try
                            CType(Player, MediaPlayerRemote).Action(New PlayerEventArgs With {.Action = PlayerEventArgs.ActionEnum.Disable, .ActionSource = PlayerEventArgs.ActionSourceEnum.Local})
                        Catch ex As Exception
                        End Try
                    Next
                Catch ex As Exception
                End Try
                ' The remote players are cleared through DispatchService only after every player
                ' has been sent a Disable action.
                Await DispatchService.InvokeAsyncFn(AddressOf ClearRemoteMediaPlayers)
            End If
        End If

        SetQaeCurrentItems(New QaeItems(False))
        Try

            ' One Try covers all these setters, so an exception in an earlier setter skips the
            ' later resets without failing the disconnect.
            Me.OnAirStatus = Nothing
            Me.QaeState = Nothing

            Me.CurrentUser = Nothing
            Me.RemoteStationEnablerCodeInformation = Nothing
            Me.RemoteSettings = Nothing
            Me.RemoteDatabaseInformation = Nothing
            Me.RemoteStationInformation = Nothing

        Catch ex As Exception

        End Try

    End Function

#Region "SetNowPlayingInfo"

    Public Async Function SendCurrentAndNextLogItemsAsync(ByVal currentItems As List(Of MyriadDatabaseCore6.LogItem)) As Task(Of BooleanResult)

        Dim BooleanResult As BooleanResult

        ' With no proxy the caller gets a failed result carrying the not-connected text instead of
        ' an exception.
        If _HubProxy Is Nothing Then
            BooleanResult = New BooleanResult With {.FailMessage = My.Resources.GeneralResources.NotConnectedText}
            Return BooleanResult
        End If

        Try
            ' NameOf ties the hub method name to the IPlayoutManager member, and the extra True is
            ' passed to that hub method as its last argument.
            BooleanResult = Await _HubProxy.Invoke(Of BooleanResult)(NameOf(IPlayoutManager.SetCurrentAndNextLogItems), currentItems, True)
            Return BooleanResult
        Catch ex As Exception
            ' A failed call is reported, then turned into a failed result holding both the
            ' exception and the message returned by ReportError.
            Dim FailMessage As String = ___BRDebug.ReportError("Sending now playing information", ex, True, False)
            Return New BooleanResult(ex) With {.FailMessage = FailMessage}
        End Try

    End Function

    Public Async Function SendCurrentShowInformationAsync(ByVal info As MyriadCore6.NowPlaying.ShowInformation) As Task(Of BooleanResult)

        Dim BooleanResult As BooleanResult

        If _HubProxy Is Nothing Then
            BooleanResult = New BooleanResult With {.FailMessage = My.Resources.GeneralResources.NotConnectedText}
            Return BooleanResult
        End If

        Try
            BooleanResult = Await _HubProxy.Invoke(Of BooleanResult)(NameOf(IPlayoutManager.SetCurrentShowInformation), info)
            Return BooleanResult
        Catch ex As Exception
            Dim FailMessage As String = ___BRDebug.ReportError("Sending show information", ex, True, False)
            Return New BooleanResult(ex) With {.FailMessage = FailMessage}
        End Try
    End Function

#End Region

#Region "Social Media"

    Public Async Function SendSocialMessageAsync(reference As String, message As String, source As SendSocialMessageSourceEnum) As Task(Of BooleanResult)

        Dim BooleanResult As BooleanResult

        If _HubProxy Is Nothing Then
            BooleanResult = New BooleanResult With {.FailMessage = My.Resources.GeneralResources.NotConnectedText}
            Return BooleanResult
        End If

        Try
            BooleanResult = Await _HubProxy.Invoke(Of BooleanResult)(NameOf(IPlayoutManager.SendSocialMessage), reference, message, source)
            Return BooleanResult
        Catch ex As Exception
            Dim FailMessage As String = ___BRDebug.ReportError("Sending Social Media Message", ex, True, False)
            Return New BooleanResult(ex) With {.FailMessage = FailMessage}
        End Try

    End Function

#End Region

    Protected Overrides Async Function DoReconnectedWorkAsync() As Task

        ' A slave registers again with the information stored in _SplitSlaveRegisterInformation. A
        ' split controller is not registered again here.
        If _IsSplitSlave Then Await RegisterAsSplitSlaveAsync(_SplitSlaveRegisterInformation)

    End Function

    Protected Overrides Async Function DoConnectionClosedWorkAsync() As Task

        ' Only the controller flag is cleared, so _IsSplitSlave keeps its value after the
        ' connection closes.
        _IsSplitController = False
        Await Task.CompletedTask

    End Function

End Class

End Namespace
