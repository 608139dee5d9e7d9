' Replicates artist groups in both directions between the local replication endpoint and the
' remote partner, as one part of the ReplicationClient class. CheckArtistGroupsAsync first loads
' the artist groups and artists from both sides. It then makes two passes, one over the local
' groups and one over the remote groups. Each pass pairs a group with its counterpart by name, or
' else by StationGuid, and GetChangeNeeded's verdict on the two last-modified times decides
' whether to download, upload or do nothing. Any side written to in the first pass is re-read
' before the second pass, and the method returns 0 on completion or -1 on a failed read or an
' exception.
Imports System.Net.Http
Imports System.Threading
Imports GaldeLio.Common6
Imports GaldeLio.Common6.UI
Imports GaldeLio.Directory6
Imports GaldeLio.Licensing6
Imports GaldeLio.Licensing6.UI
Imports GaldeLio.Multimedia6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadCore6.Replication
Imports GaldeLio.MyriadDatabaseCore6.MyriadMedia
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadPlayoutCore6.My.Resources
Imports GaldeLio.MyriadPublicData.Core
Imports GaldeLio.SmoothStream6
Imports Newtonsoft.Json
Imports Prism.Commands

Namespace Replication

    Partial Public Class ReplicationClient

        ''' <summary>
        ''' Returns 0 once both passes finish and -1 when a required list cannot be read or an
        ''' exception escapes. The early returns before the Try call ExitMethod with a message,
        ''' while every return inside the Try reaches ExitMethod2 through the Finally.
        ''' </summary>
        Private Async Function CheckArtistGroupsAsync() As Threading.Tasks.Task(Of Integer)
            EnterMethod2(DebugMode.Replication, "")

            Dim remoteArtistGroups As List(Of MyriadMediaEngineCore6.ArtistGroupInfo)
            Dim localArtistGroups As List(Of MyriadMediaEngineCore6.ArtistGroupInfo)
            Dim localArtists As List(Of MyriadMediaEngineCore6.ArtistInfo)
            Dim remoteArtists As List(Of MyriadMediaEngineCore6.ArtistInfo)

            Dim remotePartner As IReplicationPartner = Me.RemoteReplication

            RaiseLogEvent(PlayoutStringResources.CheckingForChangesToRemoteArtistGroupsText, LogEventLevelEnum.Healthy)

            ' Both remote reads start before either is awaited, so they run concurrently. Remote
            ' artists are read with the NoneButCanEditTobOnlyShowTitle field set, whereas local
            ' artists are read with All.
            Dim taskArtistGroupsRead As Threading.Tasks.Task(Of ObjectResult(Of List(Of ArtistGroupInfo))) = remotePartner.ReadAllArtistGroupsAsync(True, True)
            Dim taskArtistsRead As Threading.Tasks.Task(Of ObjectResult(Of List(Of ArtistInfo))) = remotePartner.ReadAllArtistsAsync(MediaFieldInUseEnum.NoneButCanEditTobOnlyShowTitle)

            Await Threading.Tasks.Task.WhenAll(taskArtistGroupsRead, taskArtistsRead)

            ' The null-conditional turns a missing ObjectResult into Nothing, so the check below
            ' catches both a missing wrapper and a missing list.
            remoteArtistGroups = taskArtistGroupsRead.Result?.Result
            remoteArtists = taskArtistsRead.Result?.Result

            RaiseLogEvent(PlayoutStringResources.CheckingReplicatingArtistGroupsText, LogEventLevelEnum.Healthy)

            ' Both passes need the remote groups and the remote artists, so if either is absent
            ' the whole check is abandoned before anything local is read.
            If remoteArtistGroups Is Nothing OrElse remoteArtists Is Nothing Then
                RaiseLogEvent(PlayoutStringResources.CouldNotReadListArtistsFromRemoteDatabaseSoReplicationBeingSkippedText, LogEventLevelEnum.Warning)
                Me._Metrics.TrackEvent("Exit", Metrics.GetPropertiesFromPairsArray(
                                                    {"reason", "failedToReadRemoteArtists"}), Nothing)
                ExitMethod("Failed to read remote artistGroups")
                Return -1
            End If

            ' Local reads run one after another, and only once the remote side has been read
            ' successfully.
            Dim resultTask As ObjectResult(Of List(Of ArtistGroupInfo)) = Await Me.LocalReplication.ReadAllArtistGroupsAsync(True, True)
            localArtistGroups = If(resultTask Is Nothing, Nothing, resultTask.Result)
            If localArtistGroups Is Nothing Then
                RaiseLogEvent(PlayoutStringResources.CouldNotReadOurOwnListArtistGroupsFromLocalDatabaseText, LogEventLevelEnum.FatalFailure)
                Me._Metrics.TrackEvent("Exit", Metrics.GetPropertiesFromPairsArray(
                                                    {"reason", "failedToReadLocalArtistGroups"}), Nothing)
                ExitMethod("Failed to read local artistGroups")
                Return -1
            End If

            Dim resultArtistTask As ObjectResult(Of List(Of ArtistInfo)) = Await Me.LocalReplication.ReadAllArtistsAsync(MediaFieldInUseEnum.All)
            localArtists = If(resultArtistTask Is Nothing, Nothing, resultArtistTask.Result)
            If localArtists Is Nothing Then
                RaiseLogEvent(PlayoutStringResources.CouldNotReadOurOwnListArtistsFromLocalDatabaseText, LogEventLevelEnum.FatalFailure)
                Me._Metrics.TrackEvent("Exit", Metrics.GetPropertiesFromPairsArray(
                                                    {"reason", "failedToReadLocalArtists"}), Nothing)
                ExitMethod("Failed to read local artistGroups")
                Return -1
            End If

            Try
                Dim localNeedsRereadingAfterDownload As Boolean = False
                Dim remoteNeedsRereadingAfterUpload As Boolean = False
                ' Iterates a ToList snapshot because the download branch calls RemoveAll and Add
                ' on localArtistGroups. Enumerating the live list would throw
                ' InvalidOperationException as soon as it changed.
                For Each localArtistGroup In localArtistGroups.ToList
                    ' Name is tried first and StationGuid is the fallback. For example, a local
                    ' "Jazz" with guid G and a remote "Jazz Hits" with guid G fail the name lookup
                    ' but pair on the guid, so their timestamps decide.
                    Dim remoteArtistGroup As ArtistGroupInfo = (From c As ArtistGroupInfo In remoteArtistGroups Where c.ArtistGroupName = localArtistGroup.ArtistGroupName).FirstOrDefault
                    If remoteArtistGroup Is Nothing Then remoteArtistGroup = (From c As ArtistGroupInfo In remoteArtistGroups Where c.StationGuid = localArtistGroup.StationGuid).FirstOrDefault
                    Dim changeNeeded As ChangeNeededEnum = ChangeNeededEnum.NoChangeNeeded
                    Dim localId As Integer = 0
                    Dim remoteId As Integer = 0
                    If remoteArtistGroup IsNot Nothing Then
                        ' The local timestamp comes first and the remote one second. The returned
                        ' enum alone chooses the branch below.
                        changeNeeded = GetChangeNeeded(localArtistGroup.LastModifiedDateTimeUtc, remoteArtistGroup.LastModifiedDateTimeUtc)
                        localId = localArtistGroup.ArtistGroupId
                        remoteId = remoteArtistGroup.ArtistGroupId
                    ElseIf (Not localArtistGroup.IsDeleted) AndAlso (Me.ReplicationActions And ReplicationActionsFlags.CreateLocalArtistGroup) = 0 Then
                        changeNeeded = ChangeNeededEnum.LocalNewerChange
                    End If

                    Select Case changeNeeded
                        Case ChangeNeededEnum.RemoteNewerChange
                            ' The permission check applies only when a local user is set; a
                            ' Nothing user passes straight through. Continue For skips just this
                            ' group and carries on with the rest.
                            If Me.LocalReplication.MyriadUser IsNot Nothing AndAlso Not Me.LocalReplication.MyriadUser.MyriadPermissions.General.CanEditStationAttributes Then
                                RaiseLogEvent(String.Format(PlayoutStringResources.CurrentUser0DoesNotHavePermissionEditStationAttributesSoCannotDownloadArtistGroupsText, Me.LocalReplication.MyriadUser.Name), LogEventLevelEnum.Warning)
                                Continue For
                            End If

                            ' Works on a copy so that the id change and the artist resolution
                            ' leave the entry in remoteArtistGroups untouched.
                            Dim newDestinationStationCopy As ArtistGroupInfo = remoteArtistGroup.GetCopy
                            ' Swaps the remote database's id for the matched local group's id so
                            ' the write targets that local row.
                            newDestinationStationCopy.ArtistGroupId = localId

                            ' Member artists are resolved against the local artist list and
                            ' endpoint, and only when the group has an Artists collection.
                            If newDestinationStationCopy.Artists IsNot Nothing Then Await Me.ResolveArtistIdsAsync(newDestinationStationCopy, localArtists, Me.LocalReplication)
                            Dim result As IntegerResult = Await Me.LocalReplication.WriteArtistGroupAsync(newDestinationStationCopy, WriteArtistGroupFlags.ReplicationUpdate)

                            ' A non-zero result counts as success and is taken as the group's
                            ' local id.
                            If result IsNot Nothing AndAlso result.Result <> 0 Then
                                newDestinationStationCopy.ArtistGroupId = result.Result
                                ' Drops every non-deleted local entry with the same name before
                                ' adding the downloaded copy. This leaves one live entry per name
                                ' in memory, while the loop's snapshot is unaffected.
                                localArtistGroups.RemoveAll(Function(x) (Not x.IsDeleted) AndAlso x.ArtistGroupName = newDestinationStationCopy.ArtistGroupName)
                                localArtistGroups.Add(newDestinationStationCopy)
                                RaiseLogEvent(String.Format(PlayoutStringResources.DownloadedArtistGroup0FromRemoteStationToLocalDatabaseText, newDestinationStationCopy.ArtistGroupName), LogEventLevelEnum.Healthy)
                                localNeedsRereadingAfterDownload = True
                            Else
                                ' The message uses the local group's name and the result object,
                                ' which may be Nothing.
                                RaiseLogEvent(String.Format(PlayoutStringResources.FailedToDownloadArtistGroup0FromRemoteStationToLocalDatabaseColon1Text, localArtistGroup.ArtistGroupName, result), LogEventLevelEnum.Warning)
                            End If

                        Case ChangeNeededEnum.LocalNewerChange
                            ' Upload permission comes from the remote partner's user. Without
                            ' CanSyncWrite only this group is skipped.
                            If Not Me.RemoteReplication.MyriadUser.MyriadPermissions.General.CanSyncWrite Then
                                RaiseLogEvent(String.Format(PlayoutStringResources.SkippingSendLocalArtistGroup0ToRemoteStationAsUserDoesNotHaveSyncWritePermissionText, localArtistGroup.ArtistGroupName), LogEventLevelEnum.Warning)
                                Continue For
                            End If
                            Dim newDestinationStationCopy As ArtistGroupInfo = localArtistGroup.GetCopy
                            ' For a local group with no remote match, remoteId is still 0 here.
                            newDestinationStationCopy.ArtistGroupId = remoteId
                            ' Artists are resolved against remoteArtists through
                            ' RemoteReplication, because the copy is destined for the remote
                            ' database.
                            If newDestinationStationCopy.Artists IsNot Nothing Then Await Me.ResolveArtistIdsAsync(newDestinationStationCopy, remoteArtists, Me.RemoteReplication)
                            Dim result As IntegerResult = Await remotePartner.WriteArtistGroupAsync(newDestinationStationCopy, WriteArtistGroupFlags.ReplicationUpdate)
                            If result IsNot Nothing AndAlso result.Result <> 0 Then
                                RaiseLogEvent(String.Format(PlayoutStringResources.SentLocalArtistGroup0ToRemoteStationText, newDestinationStationCopy.ArtistGroupName), LogEventLevelEnum.Healthy)
                                remoteNeedsRereadingAfterUpload = True
                            Else
                                RaiseLogEvent(String.Format(PlayoutStringResources.FailedToSendLocalArtistGroup0ToRemoteDatabaseColon1Text, newDestinationStationCopy.ArtistGroupName, result), LogEventLevelEnum.Warning)
                            End If

                    End Select

                Next
                ' if we have downloaded any updates then we need to re-read the artistGroups so that when we check the other way we have the benefit of our updates
                If localNeedsRereadingAfterDownload Then
                    ' Clearing the flag lets downloads in the second pass set it afresh. The local
                    ' artists are re-read with the NoneButCanEditTobOnlyShowTitle field set rather
                    ' than the All used at the start.
                    localNeedsRereadingAfterDownload = False
                    RaiseLogEvent(PlayoutStringResources.ReReadingUpdatedArtistgroupsFromLocalDatabaseText, LogEventLevelEnum.Healthy)
                    localArtistGroups = (Await Me.LocalReplication.ReadAllArtistGroupsAsync(True, True))?.Result
                    localArtists = (Await Me.LocalReplication.ReadAllArtistsAsync(MediaFieldInUseEnum.NoneButCanEditTobOnlyShowTitle))?.Result
                End If
                ' if we have uploaded any updates then we need to re-read the artistGroups so that when we check the other way we have the benefit of our updates
                If remoteNeedsRereadingAfterUpload Then
                    remoteNeedsRereadingAfterUpload = False
                    RaiseLogEvent(PlayoutStringResources.ReReadingUpdatedArtistgroupsFromRemoteDatabaseText, LogEventLevelEnum.Healthy)
                    ' If either re-read yields no list, the null-conditional leaves Nothing. The
                    ' ToList call in the next loop then throws, and the Catch returns -1.
                    remoteArtistGroups = (Await remotePartner.ReadAllArtistGroupsAsync(True, True))?.Result
                    remoteArtists = (Await remotePartner.ReadAllArtistsAsync(MediaFieldInUseEnum.NoneButCanEditTobOnlyShowTitle))?.Result
                End If
                ' The mirror pass finds remote groups with no local counterpart, which the first
                ' pass cannot see. It also re-compares pairs against the freshly re-read lists.
                For Each remoteArtistGroup In remoteArtistGroups.ToList
                    Dim localArtistGroup As ArtistGroupInfo = (From c As ArtistGroupInfo In localArtistGroups Where c.ArtistGroupName = remoteArtistGroup.ArtistGroupName).FirstOrDefault
                    ' Uses the same name-then-StationGuid pairing as the first pass, now looked up
                    ' in the local list.
                    If localArtistGroup Is Nothing Then localArtistGroup = (From c As ArtistGroupInfo In localArtistGroups Where c.StationGuid = remoteArtistGroup.StationGuid).FirstOrDefault
                    Dim changeNeeded As ChangeNeededEnum = ChangeNeededEnum.NoChangeNeeded
                    Dim localId As Integer = 0
                    Dim remoteId As Integer = 0
                    If localArtistGroup IsNot Nothing Then
                        changeNeeded = GetChangeNeeded(localArtistGroup.LastModifiedDateTimeUtc, remoteArtistGroup.LastModifiedDateTimeUtc)
                        localId = localArtistGroup.ArtistGroupId
                        remoteId = remoteArtistGroup.ArtistGroupId
                    ElseIf (Not remoteArtistGroup.IsDeleted) AndAlso (Me.ReplicationActions And ReplicationActionsFlags.CreateRemoteArtistGroup) = 0 Then
                        changeNeeded = ChangeNeededEnum.RemoteNewerChange
                    End If

                    Select Case changeNeeded
                        Case ChangeNeededEnum.RemoteNewerChange
                            ' This pass gates downloads on CanEditScheduleClocks, whereas the
                            ' first pass uses CanEditStationAttributes.
                            If Me.LocalReplication.MyriadUser IsNot Nothing AndAlso Not Me.LocalReplication.MyriadUser.MyriadPermissions.General.CanEditScheduleClocks Then
                                RaiseLogEvent(String.Format(PlayoutStringResources.CurrentUser0DoesNotHavePermissionEditClocksSoCannotDownloadArtistGroupsText, Me.LocalReplication.MyriadUser.Name), LogEventLevelEnum.Warning)
                                Continue For
                            End If
                            Dim newSourceStationCopy As ArtistGroupInfo = remoteArtistGroup.GetCopy
                            ' For a remote group with no local match, localId is 0 at this point.
                            newSourceStationCopy.ArtistGroupId = localId
                            If newSourceStationCopy.Artists IsNot Nothing Then Await Me.ResolveArtistIdsAsync(newSourceStationCopy, localArtists, Me.LocalReplication)
                            Dim result As IntegerResult = Await Me.LocalReplication.WriteArtistGroupAsync(newSourceStationCopy, WriteArtistGroupFlags.ReplicationUpdate)
                            ' Unlike the first pass, a successful download here does not touch
                            ' localArtistGroups.
                            If result IsNot Nothing AndAlso result.Result <> 0 Then
                                RaiseLogEvent(String.Format(PlayoutStringResources.DownloadedArtistGroup0FromRemoteStationToLocalDatabaseText, If(newSourceStationCopy Is Nothing, Nothing, newSourceStationCopy.ArtistGroupName)), LogEventLevelEnum.Healthy)
                                localNeedsRereadingAfterDownload = True
                            Else
                                RaiseLogEvent(String.Format(PlayoutStringResources.FailedToDownloadArtistGroup0FromRemoteStationToLocalDatabaseColon1Text, If(newSourceStationCopy Is Nothing, Nothing, newSourceStationCopy.ArtistGroupName), result), LogEventLevelEnum.Warning)
                            End If

                        ' This branch is reached only when a local counterpart was found, so
                        ' localArtistGroup is not Nothing here.
                        Case ChangeNeededEnum.LocalNewerChange
                            If Not Me.RemoteReplication.MyriadUser.MyriadPermissions.General.CanSyncWrite Then
                                RaiseLogEvent(String.Format(PlayoutStringResources.SkippingSendLocalArtistGroup0ToRemoteStationAsUserDoesNotHaveSyncWritePermissionText, localArtistGroup.ArtistGroupName), LogEventLevelEnum.Warning)
                                Continue For
                            End If
                            Dim newSourceStationCopy As ArtistGroupInfo = localArtistGroup.GetCopy
                            newSourceStationCopy.ArtistGroupId = remoteId
                            If newSourceStationCopy.Artists IsNot Nothing Then Await Me.ResolveArtistIdsAsync(newSourceStationCopy, remoteArtists, Me.RemoteReplication)
                            ' The upload goes through remotePartner, which is the same
                            ' RemoteReplication instance captured at the start.
                            Dim result2 As IntegerResult = Await remotePartner.WriteArtistGroupAsync(newSourceStationCopy, WriteArtistGroupFlags.ReplicationUpdate)
                            If result2 IsNot Nothing AndAlso result2.Result <> 0 Then
                                RaiseLogEvent(String.Format(PlayoutStringResources.SentNewArtistGroup0ToRemoteStationText, If(newSourceStationCopy Is Nothing, Nothing, newSourceStationCopy.ArtistGroupName)), LogEventLevelEnum.Healthy)
                                remoteNeedsRereadingAfterUpload = True
                            Else
                                RaiseLogEvent(String.Format(PlayoutStringResources.FailedToSendOurArtistGroup0ToRemoteDatabaseColon1Text, If(newSourceStationCopy Is Nothing, Nothing, newSourceStationCopy.ArtistGroupName), result2), LogEventLevelEnum.Warning)
                            End If

                    End Select
                Next
                ' Individual write failures and permission skips only log warnings, so reaching
                ' this point returns 0 whatever each group's outcome was.
                Return 0
            Catch ex As Exception
                ' Any exception from either pass or the re-reads is logged with its full ToString
                ' at Warning level, and the method reports failure.
                RaiseLogEvent(String.Format(PlayoutStringResources.ExceptionWhileProcessingArtistGroupsColon0Text, ex.ToString), LogEventLevelEnum.Warning)
                Return -1
            Finally
                ' Runs on both returns inside the Try, pairing with the EnterMethod2 call at the
                ' top.
                ExitMethod2(DebugMode.Replication, "")
            End Try

        End Function

    End Class

End Namespace
