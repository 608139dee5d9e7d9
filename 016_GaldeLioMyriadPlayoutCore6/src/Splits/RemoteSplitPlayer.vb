Imports GaldeLio.Common6
Imports GaldeLio.MyriadCore6.Connections
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadPlayoutCore6.Connections
Imports GaldeLio.MyriadPlayoutCore6.Connections.MyriadNetwork
Imports GaldeLio.MyriadPlayoutCore6.Connections.SignalR

Namespace Splits

    ''' <summary>
    ''' A playout on another computer that registered with this one as a split slave: the split
    ''' group and break commands go to it through its callback (IPlayoutManagerCallback), and its
    ''' notifications come back through the host that holds its connection.
    ''' </summary>
    Public Class RemoteSplitPlayer
        Inherits RemoteSplitPlayerBase

        ''' <summary>
        ''' The calls to the remote playout, handed in by the host that accepted its registration.
        ''' </summary>
        Public ReadOnly Callback As IPlayoutManagerCallback

        Public Sub New(database As MyriadDatabase, stationId As Integer, attributesStationId As Integer, settings As StationSettings.SplitSettingsClass, remoteConnectionId As String, callback As IPlayoutManagerCallback)
            MyBase.New(database, stationId, attributesStationId, settings)
            Me.RemoteConnectionId = remoteConnectionId
            Me.Callback = callback
            Status = If(callback Is Nothing, IMyriadConnection.StatusEnum.NotConnected, IMyriadConnection.StatusEnum.Connected)
        End Sub

        ''' <summary>
        ''' Passes a notification of the remote playout on as this player's.
        ''' </summary>
        Public Sub ReceiveSplitGroupNotification(e As SplitGroupNotificationEventArgs)
            TriggerSplitGroupNotification(Me, e)
        End Sub

        Public Sub ReceiveSplitBreakNotification(e As SplitBreakNotificationEventArgs)
            TriggerSplitBreakNotification(Me, e)
        End Sub

        Private Function SendGroupAction(params As SplitGroupActionEventArgs, actionType As SplitActionEventArgsBase.ActionTypeEnum) As Task(Of Boolean)
            If Callback Is Nothing OrElse params Is Nothing Then Return Task.FromResult(False)
            params.ActionType = actionType
            Try
                Callback.SplitGroupActionByCallback(params)
                Return Task.FromResult(True)
            Catch ex As Exception
                ConnectionStatusIssueCaption = ___BRDebug.ReportError(String.Format(My.Resources.PlayoutStringResources.CallingRemoteSplitPlayer0ToCueSplitGroupText, RemoteConnectionId), ex, True, False)
                Return Task.FromResult(False)
            End Try
        End Function

        Private Function SendBreakAction(breakDateUtc As Date, reference As Integer, actionType As SplitActionEventArgsBase.ActionTypeEnum) As Task(Of Boolean)
            If Callback Is Nothing Then Return Task.FromResult(False)
            Try
                Callback.SplitBreakActionByCallback(New SplitBreakActionEventArgs(StationId, actionType, breakDateUtc, reference))
                Return Task.FromResult(True)
            Catch ex As Exception
                ConnectionStatusIssueCaption = ___BRDebug.ReportError(String.Format(My.Resources.PlayoutStringResources.CallingRemoteSplitPlayer0ToCueSplitBreakText, RemoteConnectionId), ex, True, False)
                Return Task.FromResult(False)
            End Try
        End Function

        Public Overrides Function CueSplitGroupAsync(params As SplitGroupActionEventArgs) As Task(Of Boolean)
            Return SendGroupAction(params, SplitActionEventArgsBase.ActionTypeEnum.Cue)
        End Function

        Public Overrides Function PlaySplitGroupAsync(params As SplitGroupActionEventArgs) As Task(Of Boolean)
            Return SendGroupAction(params, SplitActionEventArgsBase.ActionTypeEnum.Play)
        End Function

        Public Overrides Function DumpSplitGroupAsync(params As SplitGroupActionEventArgs) As Task(Of Boolean)
            Return SendGroupAction(params, SplitActionEventArgsBase.ActionTypeEnum.Dump)
        End Function

        Public Overrides Function DumpAllSplitGroupsAsync() As Task(Of Boolean)
            Return SendGroupAction(New SplitGroupActionEventArgs With {.StationId = StationId}, SplitActionEventArgsBase.ActionTypeEnum.DumpAll)
        End Function

        Public Overrides Function CueSplitBreakAsync(breakDateUtc As Date, reference As Integer) As Task(Of Boolean)
            Return SendBreakAction(breakDateUtc, reference, SplitActionEventArgsBase.ActionTypeEnum.Cue)
        End Function

        Public Overrides Function PlaySplitBreakAsync(breakDateUtc As Date, reference As Integer) As Task(Of Boolean)
            Return SendBreakAction(breakDateUtc, reference, SplitActionEventArgsBase.ActionTypeEnum.Play)
        End Function

        Public Overrides Function DumpSplitBreakAsync(breakDateUtc As Date, reference As Integer) As Task(Of Boolean)
            Return SendBreakAction(breakDateUtc, reference, SplitActionEventArgsBase.ActionTypeEnum.Dump)
        End Function

        Public Overrides Function DumpAllSplitBreaksAsync() As Task(Of Boolean)
            Return SendBreakAction(Date.MinValue, 0, SplitActionEventArgsBase.ActionTypeEnum.DumpAll)
        End Function

        Public Overrides Function SendSocialMessageAsync(reference As String, message As String, source As SendSocialMessageSourceEnum) As Task
            Callback?.SendSocialMessageByCallback(New SocialMediaMessageEventArgs With {.Reference = reference, .Message = message, .Source = source})
            Return Task.CompletedTask
        End Function

        ''' <summary>
        ''' The remote playout reports its status itself (RemoteStatus); nothing is asked of it here.
        ''' </summary>
        Public Overrides Function GetNumberSplits() As Task(Of BooleanResult)
            Return Task.FromResult(New BooleanResult(RemoteStatus IsNot Nothing))
        End Function

        Public Overrides ReadOnly Property Summary As String
            Get
                Return $"{My.Resources.PlayoutStringResources.SplitStationText} {StationId} ({RemoteConnectionId})"
            End Get
        End Property

        Public Overrides Async Function SendCurrentAndNextLogItemsAsync() As Task
            For Each connection In ExternalConnections.ToList
                Await connection.SendCurrentAndNextLogItemsAsync()
            Next
        End Function

        Public Overrides Async Function SendCurrentShowInfoAsync() As Task
            For Each connection In ExternalConnections.ToList
                Await connection.SendCurrentShowInfoAsync()
            Next
        End Function

    End Class

End Namespace
