Imports System.Threading
Imports GaldeLio.Common6
Imports GaldeLio.MyriadCore6.Connections
Imports GaldeLio.MyriadCore6.Replication
Imports GaldeLio.MyriadDatabaseCore6

Namespace Replication

    ''' <summary>
    ''' Replicates a station between two databases (the local one and a remote one, each reached
    ''' through an IReplicationPartner): which parts, in which direction, for which stations,
    ''' media ids and log dates; and the log it keeps of what it did.
    ''' </summary>
    Partial Public Class ReplicationClient

        Private ReadOnly _Metrics As New Common6.Metrics.ObjectWatcher(Me)

        Public Sub New(localReplication As IReplicationPartner, remoteReplication As IReplicationPartner, localStationId As Integer)
            Me.LocalReplication = localReplication
            Me.RemoteReplication = remoteReplication
            Me.LocalStationId = localStationId
            Me.AttrStationId = localStationId
        End Sub

#Region "Properties"

        Public ReadOnly Property LocalReplication As IReplicationPartner
        Public ReadOnly Property RemoteReplication As IReplicationPartner
        Public Property LocalStationId As Integer

        ''' <summary>
        ''' The station whose attributes the local station's items are read with: its own unless set.
        ''' </summary>
        Public Property AttrStationId As Integer

        ''' <summary>
        ''' What to replicate and in which direction.
        ''' </summary>
        Public Property ReplicationActions As ReplicationActionsFlags

        ''' <summary>
        ''' Where each step is shown; Nothing shows none.
        ''' </summary>
        Public Property Progress As ProgressClass

        ''' <summary>
        ''' The name media replication is grouped under: empty for all media.
        ''' </summary>
        Public Property ReplicationGroupName As String

        Public Property MediaRangeStartId As Integer
        Public Property MediaRangeEndId As Integer
        Public Property LogStartDateUtc As Date
        Public Property LogEndDateUtc As Date

        ''' <summary>
        ''' The local stations to replicate; Nothing for all.
        ''' </summary>
        Public Property SpecificLocalStationIds As List(Of Integer)

#End Region

#Region "Log"

        Public Event LogEvent As LogEventEventHandler

        Private Sub RaiseLogEvent(eventText As String, level As LogEventLevelEnum)
            ___BRDebug.Append(eventText, If(level = LogEventLevelEnum.Healthy, DebugMode.Replication, DebugMode.Warning))
            RaiseEvent LogEvent(eventText, level)
        End Sub

#End Region

#Region "Stations"

        Private _RemoteStationIds As List(Of Integer)

        ''' <summary>
        ''' Reads which stations the remote database holds, for GetMatchingRemoteStationId.
        ''' </summary>
        Public Async Function ReadRemoteStationsAsync() As Task(Of Boolean)
            If RemoteReplication Is Nothing Then Return False
            Dim result As ObjectResult(Of List(Of StationInfo)) = Await RemoteReplication.ReadStationsAsync(Nothing)
            If result?.Result Is Nothing Then
                RaiseLogEvent(String.Format(My.Resources.PlayoutStringResources.FailedToReadStationInformationFromRemoteDatabaseText, result?.FailOrExceptionMessage), LogEventLevelEnum.FatalFailure)
                Return False
            End If
            _RemoteStationIds = result.Result.Where(Function(s) s.IsEnabled).Select(Function(s) s.StationId).ToList()
            Return True
        End Function

        ''' <summary>
        ''' The remote station that replicates the local one: the one with the same id; -1 when
        ''' the remote database has none (or its stations have not been read).
        ''' </summary>
        Public Function GetMatchingRemoteStationId(localStationId As Integer) As Integer
            If _RemoteStationIds Is Nothing OrElse Not _RemoteStationIds.Contains(localStationId) Then Return -1
            Return localStationId
        End Function

#End Region

#Region "Replicate"

        ''' <summary>
        ''' Which side must take the other's copy, by when each was last modified; times within the same
        ''' second count as the same, as the two databases may store them with different precision.
        ''' </summary>
        Private Shared Function GetChangeNeeded(localLastModifiedUtc As Date, remoteLastModifiedUtc As Date) As ChangeNeededEnum
            Dim difference As TimeSpan = localLastModifiedUtc - remoteLastModifiedUtc
            If difference >= TimeSpan.FromSeconds(1) Then Return ChangeNeededEnum.UploadRequired
            If difference <= TimeSpan.FromSeconds(-1) Then Return ChangeNeededEnum.DownloadRequired
            Return ChangeNeededEnum.NoChange
        End Function

        ''' <summary>
        ''' Runs the replication the actions ask for: stations first, then artist groups, then the
        ''' station's rules, clocks and clock assignments. Returns 0 when every step succeeded,
        ''' -1 when one failed or the run was cancelled.
        ''' </summary>
        Public Async Function ReplicateWithRemoteAsync(ct As CancellationToken) As Task(Of Integer)
            If LocalReplication Is Nothing OrElse RemoteReplication Is Nothing Then Return -1
            Dim result As Integer = 0
            Try
                If (ReplicationActions And ReplicationActionsFlags.ReplicateStationsFromRemoteServer) <> 0 Then
                    If Await DownloadStationsPre67Async(SpecificLocalStationIds) < 0 Then result = -1
                End If
                If ct.IsCancellationRequested Then Return -1
                If (ReplicationActions And ReplicationActionsFlags.ReplicateStationsToRemoteServer) <> 0 Then
                    If Await UploadStationsPre67Async(SpecificLocalStationIds) < 0 Then result = -1
                End If
                If ct.IsCancellationRequested Then Return -1
                If _RemoteStationIds Is Nothing OrElse (ReplicationActions And (ReplicationActionsFlags.ReplicateStationsFromRemoteServer Or ReplicationActionsFlags.ReplicateStationsToRemoteServer)) <> 0 Then
                    If Not Await ReadRemoteStationsAsync() Then Return -1
                End If
                If (ReplicationActions And (ReplicationActionsFlags.ReplicateArtistGroups Or ReplicationActionsFlags.ArtistGroups)) <> 0 Then
                    If Await CheckArtistGroupsAsync() < 0 Then result = -1
                End If
                If ct.IsCancellationRequested Then Return -1
                If (ReplicationActions And (ReplicationActionsFlags.ReplicateScheduled Or ReplicationActionsFlags.Scheduling)) <> 0 Then
                    If Await CheckStationSchedulingAsync(ct) < 0 Then result = -1
                End If
            Catch ex As OperationCanceledException
                Return -1
            Catch ex As Exception
                RaiseLogEvent(ex.Message, LogEventLevelEnum.FatalFailure)
                Return -1
            End Try
            Return result
        End Function

#End Region

    End Class

End Namespace
