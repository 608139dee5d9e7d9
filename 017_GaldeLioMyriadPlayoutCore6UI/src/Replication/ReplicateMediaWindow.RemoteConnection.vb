' Connects the replication window to a remote database and tears that connection down again.
' LoadInformationAsync resolves attribute pairings and new attributes against both databases,
' decides whether Schedule Plus features show, and reads the remote database description. It also
' stores the replication client, the database wrapper and, for Res partners, a ResClient in
' fields. DisconnectFromRemoteAsync cancels any running progress, closes the remote database and
' ResClient, and clears those same fields, so it only has something to close after a load.
Imports System.ComponentModel
Imports System.Data.Common
Imports System.Windows.Threading
Imports GaldeLio.Common6
Imports GaldeLio.MyriadPlayoutCore6.UI.My.Resources
Imports GaldeLio.MyriadCore6.Connections.Responses
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.Stations
Imports GaldeLio.MyriadDatabaseCore6.Stations.Settings.Connections
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadPlayoutCore6.Connections
Imports GaldeLio.MyriadPlayoutCore6.Connections.Res
Imports GaldeLio.MyriadPlayoutCore6.Replication
Imports GaldeLio.MyriadPlayoutCore6.UI.Control_Room
Imports GaldeLio.MyriadPublicData.Core

Namespace Replication
Partial Public Class ReplicateMediaWindow
    Inherits System.Windows.Window

#Region "Methods"
    ''' <summary>
    ''' The remote lookup uses remoteStationId and the local lookup uses LocalStationId, each with
    ''' its own item type, attribute type and number.
    ''' </summary>
    Async Function LoadInformationAsync(replicationClient As ReplicationClient, remoteDatabaseWrapper As MyriadDatabaseReplicationWrapper, remoteDbSettings As RemoteDatabaseSettings, remoteStationId As Integer) As Threading.Tasks.Task
        RemotePlayoutServerDetails = remoteDbSettings
        If remoteDbSettings?.MatchedAttributes?.HasItems() Then
            Dim attributes As New List(Of MatchedAttribute)
            For Each kvp In remoteDbSettings.MatchedAttributes
                Dim remote = kvp.RemoteAttr
                Dim local = kvp.LocalAttr

                Dim remoteAttribute = remoteDatabaseWrapper.GetStationAttribute(remoteStationId, remote.ItemType, remote.AttributeType, remote.AttributeNumber)
                Dim localAttribute = MyriadDatabase.GetStationAttribute(LocalStationId, local.ItemType, local.AttributeType, local.AttributeNumber)

                ' A pairing is kept only when both lookups return an attribute, so a pair that is
                ' missing on either side is dropped without notice.
                If remoteAttribute IsNot Nothing AndAlso localAttribute IsNot Nothing Then
                    Dim ma = New MatchedAttribute With {
                        .RemoteAttribute = remoteAttribute,
                        .LocalAttribute = localAttribute
                    }
                    attributes.Add(ma)
                End If
            Next
            ' The collection is replaced as a whole; when the settings have no matched attributes
            ' it keeps its previous contents.
            MatchedAttributes = New ObjectModel.ObservableCollection(Of MatchedAttribute)(attributes)
        End If

        ' -- Remote Attributes which should be created locally
        If remoteDbSettings?.NewAttributes.HasItems Then
            Dim mediaEngineAttributes As New List(Of StationAttribute)
            For Each attribute In remoteDbSettings.NewAttributes
                ' Each attribute is looked up in the local database by its identifiers, and only
                ' those already found locally are added to the list.
                Dim mediaEngineAttribute = MyriadDatabase.GetStationAttribute(LocalStationId, attribute.ItemType, attribute.AttributeType, attribute.AttributeNumber)
                If mediaEngineAttribute IsNot Nothing Then
                    mediaEngineAttributes.Add(mediaEngineAttribute)
                End If
            Next
            NewAttributes = New ObjectModel.ObservableCollection(Of StationAttribute)(mediaEngineAttributes)
        End If

        ' -- Whether schedule plus features should be shows. For example not visible if ResPros has EnableScheduling disabled
        Dim stationsResult = Await _MyriadDatabase.ReadAnyFeaturesEnabledStationsAsync(StationInfo.StationTypeEnum.All, EnablerCodeFeaturesFlags.SchedulePlus)
        ' This is true when at least one station of any type has Schedule Plus enabled; a null
        ' result or an empty list counts as false.
        ShowSchedulePlusFeatures = stationsResult?.Result?.FirstOrDefault() IsNot Nothing

        ' -- Determine ResClient
        Dim resPartner = TryCast(replicationClient.RemoteReplication, ResReplicationPartner)
        ' Only a Res partner supplies a ResClient; for other partners _ResClient keeps whatever
        ' value it had before.
        If resPartner IsNot Nothing Then _ResClient = resPartner?.GetResClient()

        _ReplicationClient = replicationClient
        _RemoteDatabaseWrapper = remoteDatabaseWrapper

        Dim result2 = Await _ReplicationClient.RemoteReplication.GetDatabaseDescriptionAsync()
        ' When the call fails, the description carries formatted failure text instead of being
        ' left empty.
        If result2?.FailOrExceptionMessage() > "" Then
            RemoteDatabaseDescription = New DatabaseDescription With {.Description = String.Format(GeneralResources.FailedValueText, result2.FailOrExceptionMessage())}
        Else
            RemoteDatabaseDescription = result2?.Result
        End If

        Me.RemoteStationId = remoteStationId
        ' This runs last, so command availability reflects the newly stored client, wrapper and
        ' station id.
        RaiseAllDelegateCommandCanExecutes(Me)
    End Function

    Async Function DisconnectFromRemoteAsync() As Threading.Tasks.Task
        Try
            ' Cancelling first stops any token-driven work before its progress window closes;
            ' errors are swallowed, and the Finally block clears the state regardless.
            _Cts?.Cancel()
            Progress = Nothing
            _ProgressBarWindow?.Close()
        Catch ex As Exception
        Finally
            Progress = Nothing
            _ProgressBarWindow = Nothing
            _Cts = Nothing
        End Try
        Try
            If _ReplicationClient?.RemoteReplication IsNot Nothing Then
                Try
                    ' A close failure is ignored so that the ResClient below is still
                    ' disconnected.
                    Await _ReplicationClient.RemoteReplication.CloseDatabaseAsync()
                Catch ex As Exception
                End Try
            End If
            If _ResClient IsNot Nothing AndAlso _ResClient.ConnectionState <> ConnectionStateEnum.Closed Then
                Await _ResClient.DisconnectAsync()
            End If
        Catch ex As Exception
        Finally
            ' -- Remove reference
            _ReplicationClient = Nothing
            ' References are cleared even when disconnecting throws, so no stale connection stays
            ' held; a later load assigns them again.
            _ResClient = Nothing
            _RemoteDatabaseWrapper = Nothing
        End Try
    End Function
#End Region

End Class
End Namespace
