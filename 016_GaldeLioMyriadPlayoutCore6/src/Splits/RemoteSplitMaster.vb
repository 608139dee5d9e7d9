Imports GaldeLio.Common6
Imports GaldeLio.MyriadCore6.Connections
Imports GaldeLio.MyriadCore6.Connections.Responses
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadPlayoutCore6.Connections
Imports GaldeLio.MyriadPlayoutCore6.Connections.MyriadNetwork
Imports GaldeLio.MyriadPlayoutCore6.Connections.SignalR

Namespace Splits

    ''' <summary>
    ''' A split master on another computer (the split settings' MasterComputerAddress): this
    ''' computer connects to its playout as a split slave and passes the split group and break
    ''' commands on to it; its notifications and status come back through the same connection.
    ''' </summary>
    Public Class RemoteSplitMaster
        Inherits RemoteSplitPlayerBase

        Public Sub New(database As MyriadDatabase, stationId As Integer, attributesStationId As Integer, settings As StationSettings.SplitSettingsClass)
            MyBase.New(database, stationId, attributesStationId, settings)
        End Sub

        ''' <summary>
        ''' The split break lengths the master sent back.
        ''' </summary>
        Public Event SplitBreaksInformationReceived(sender As RemoteSplitMaster, e As SplitBreakInfoEventArgs)

        Private WithEvents _RemoteSplitMasterConnection As PlayoutManagerClient
        Public ReadOnly Property RemoteSplitMasterConnection As PlayoutManagerClient
            Get
                Return _RemoteSplitMasterConnection
            End Get
        End Property

#Region "Connection"

        ''' <summary>
        ''' Connects to the master's playout, selects the station by the split's external reference
        ''' and registers as its split slave.
        ''' </summary>
        Public Async Function ConnectToMasterAsync(silentMode As Boolean) As Task(Of Boolean)
            If _RemoteSplitMasterConnection IsNot Nothing Then Return True
            Status = IMyriadConnection.StatusEnum.ConnectionRequested
            Dim connection As New PlayoutManagerClient(ClientApplicationTypeEnum.SplitSlave)
            Dim result = Await connection.ConnectAsync(Settings?.MasterComputerAddress, Settings?.ExternalReference, silentMode)
            If result Is Nothing OrElse result.Result <> ConnectResultEnum.Success Then
                ConnectionStatusIssueCaption = String.Format(My.Resources.PlayoutStringResources.CouldNotConnectToRemoteSplitMasterColon0Text, If(result?.FailOrExceptionMessage, ""))
                Status = IMyriadConnection.StatusEnum.ConnectionFailed
                Return False
            End If
            _RemoteSplitMasterConnection = connection
            Dim registered = Await connection.RegisterAsSplitSlaveAsync(New ISplitManager.SplitsRegisterInformation With {.StationId = StationId, .ServerInformation = Environment.MachineName})
            If registered Is Nothing OrElse Not registered.Result Then
                ConnectionStatusIssueCaption = String.Format(My.Resources.PlayoutStringResources.CouldNotConnectToRemoteSplitMasterColon0Text, registered?.FailOrExceptionMessage)
                Await DisconnectFromMasterAsync()
                Status = IMyriadConnection.StatusEnum.ConnectionFailed
                Return False
            End If
            ConnectionStatusIssueCaption = Nothing
            Status = IMyriadConnection.StatusEnum.Connected
            Return True
        End Function

        Public Async Function DisconnectFromMasterAsync() As Task
            Dim connection = _RemoteSplitMasterConnection
            _RemoteSplitMasterConnection = Nothing
            If connection IsNot Nothing Then Await connection.DisconnectAsync()
            Status = IMyriadConnection.StatusEnum.NotConnected
        End Function

        Private Sub Connection_ConnectionStateChanged(sender As Object, e As RemoteClientConnectionBase.StateChangeEventArgs) Handles _RemoteSplitMasterConnection.ConnectionStateChanged
            Select Case e.NewState
                Case ConnectionStateEnum.Ready
                    Status = IMyriadConnection.StatusEnum.Connected
                Case ConnectionStateEnum.Disconnected, ConnectionStateEnum.Closed
                    Status = IMyriadConnection.StatusEnum.NotConnected
                Case ConnectionStateEnum.Faulted, ConnectionStateEnum.Broken
                    Status = IMyriadConnection.StatusEnum.ConnectionFailed
            End Select
        End Sub

        Private Sub Connection_SplitGroupNotificationReceived(sender As PlayoutManagerClient, stationId As Integer, e As SplitGroupNotificationEventArgs) Handles _RemoteSplitMasterConnection.SplitGroupNotificationReceived
            TriggerSplitGroupNotification(Me, e)
        End Sub

        Private Sub Connection_SplitBreakNotificationReceived(sender As PlayoutManagerClient, stationId As Integer, e As SplitBreakNotificationEventArgs) Handles _RemoteSplitMasterConnection.SplitBreakNotificationReceived
            TriggerSplitBreakNotification(Me, e)
        End Sub

        Private Sub Connection_SplitStatusReceived(sender As PlayoutManagerClient, stationId As Integer, splitStatus As SplitStatus) Handles _RemoteSplitMasterConnection.SplitStatusReceived
            RemoteStatus = splitStatus
        End Sub

        Private Sub Connection_SplitBreaksInformationReceived(sender As PlayoutManagerClient, e As SplitBreakInfoEventArgs) Handles _RemoteSplitMasterConnection.SplitBreaksInformationReceived
            RaiseEvent SplitBreaksInformationReceived(Me, e)
        End Sub

        Public Overrides Async Function GetNumberSplits() As Task(Of BooleanResult)
            If _RemoteSplitMasterConnection Is Nothing Then Return New BooleanResult(False) With {.FailMessage = My.Resources.PlayoutStringResources.NotConnectedToSplitManagerText}
            Dim result = Await _RemoteSplitMasterConnection.SplitsGetSplitStatus()
            If result?.Result Is Nothing Then Return New BooleanResult(False) With {.FailMessage = result?.FailOrExceptionMessage}
            RemoteStatus = result.Result
            Return New BooleanResult(True)
        End Function

#End Region

#Region "Commands"

        Private Async Function SendGroupActionAsync(params As SplitGroupActionEventArgs, actionType As SplitActionEventArgsBase.ActionTypeEnum) As Task(Of Boolean)
            If _RemoteSplitMasterConnection Is Nothing OrElse params Is Nothing Then Return False
            params.ActionType = actionType
            Dim result = Await _RemoteSplitMasterConnection.PerformSplitGroupActionAsync(params)
            Return result IsNot Nothing AndAlso result.Result
        End Function

        Private Async Function SendBreakActionAsync(breakDateUtc As Date, reference As Integer, actionType As SplitActionEventArgsBase.ActionTypeEnum) As Task(Of Boolean)
            If _RemoteSplitMasterConnection Is Nothing Then Return False
            Dim result = Await _RemoteSplitMasterConnection.PerformSplitBreakActionAsync(New SplitBreakActionEventArgs(StationId, actionType, breakDateUtc, reference))
            Return result IsNot Nothing AndAlso result.Result
        End Function

        Public Overrides Function CueSplitGroupAsync(params As SplitGroupActionEventArgs) As Task(Of Boolean)
            Return SendGroupActionAsync(params, SplitActionEventArgsBase.ActionTypeEnum.Cue)
        End Function

        Public Overrides Function PlaySplitGroupAsync(params As SplitGroupActionEventArgs) As Task(Of Boolean)
            Return SendGroupActionAsync(params, SplitActionEventArgsBase.ActionTypeEnum.Play)
        End Function

        Public Overrides Function DumpSplitGroupAsync(params As SplitGroupActionEventArgs) As Task(Of Boolean)
            Return SendGroupActionAsync(params, SplitActionEventArgsBase.ActionTypeEnum.Dump)
        End Function

        Public Overrides Function DumpAllSplitGroupsAsync() As Task(Of Boolean)
            Return SendGroupActionAsync(New SplitGroupActionEventArgs With {.StationId = StationId}, SplitActionEventArgsBase.ActionTypeEnum.DumpAll)
        End Function

        Public Overrides Function CueSplitBreakAsync(breakDateUtc As Date, reference As Integer) As Task(Of Boolean)
            Return SendBreakActionAsync(breakDateUtc, reference, SplitActionEventArgsBase.ActionTypeEnum.Cue)
        End Function

        Public Overrides Function PlaySplitBreakAsync(breakDateUtc As Date, reference As Integer) As Task(Of Boolean)
            Return SendBreakActionAsync(breakDateUtc, reference, SplitActionEventArgsBase.ActionTypeEnum.Play)
        End Function

        Public Overrides Function DumpSplitBreakAsync(breakDateUtc As Date, reference As Integer) As Task(Of Boolean)
            Return SendBreakActionAsync(breakDateUtc, reference, SplitActionEventArgsBase.ActionTypeEnum.Dump)
        End Function

        Public Overrides Function DumpAllSplitBreaksAsync() As Task(Of Boolean)
            Return SendBreakActionAsync(Date.MinValue, 0, SplitActionEventArgsBase.ActionTypeEnum.DumpAll)
        End Function

        Public Overrides Async Function SendSocialMessageAsync(reference As String, message As String, source As SendSocialMessageSourceEnum) As Task
            If _RemoteSplitMasterConnection Is Nothing Then Return
            Await _RemoteSplitMasterConnection.SendSocialMessageAsync(reference, message, source)
        End Function

#End Region

        Public Overrides ReadOnly Property Summary As String
            Get
                Return $"{My.Resources.PlayoutStringResources.SplitStationText} {StationId} ({Settings?.MasterComputerAddress})"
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
