' Replicates one media item or one log hour between the local playout database and a remote
' database, in either direction. It sets up a replication log, prepares a ReplicationClient either
' by profile or through a SignalR ResClient, then sets the client's action flags, ranges and
' station IDs from whichever input was supplied. Before running, it checks the source content and
' asks the user to confirm overwriting target entries, exiting early on any failure or refusal.
' The outcome is recorded as a directory event, and the Finally block disconnects any ResClient it
' created and releases the docked progress bar on every exit path.
Imports System.Threading
Imports System.Windows
Imports GaldeLio.Common6
Imports GaldeLio.Directory6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadPlayoutCore6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadCore6.Connections
Imports GaldeLio.MyriadCore6.Connections.Responses
Imports GaldeLio.MyriadPlayoutCore6.Connections.SignalR
Imports GaldeLio.MyriadPlayoutCore6.Replication
Imports HelperWpf


Partial Friend Class DesktopAppShared

#Region "Commands and subs to suport them"

#Region "Media item and log hour replication"

	''' <summary>
	''' Replicate a media item or a log hour to or from the playout database
	''' </summary>
	Public Shared Async Function ReplicateWithRemoteAsync(connectionViewTile As Stations.Settings.Connections.RemoteDatabaseSettings, database As MyriadDatabaseBase, viewTileDirectory As IViewTileDirectory, localStationId As Integer, progressBar As ProgressClass, mediaItem As MediaItem, replicationDirection As ReplicationDirectionEnum, itemSummary As String, logHourItem As Object, logHour As ILog.HourStartItem, logHourListGroupId As Long, logHourListItemId As Integer) As Task

		' Declared outside the Try so the Finally block can disconnect it; it stays Nothing when
		' the connection is made by profile.
		Dim signalrClient As ResClient = Nothing
		Try
			Dim mediaLog As New AppLog()
			' Replication runs log under a "Replication" subfolder of the database log location,
			' with files named by the upper-cased machine name.
			mediaLog.SetupLogging(IO.Path.Combine(database.FileLocations.Logs, "Replication"), My.Computer.Name.ToUpper, AppLog.FileFlags.CoreItems + AppLog.FileFlags.OwnItems, True)

			Dim prepareResult As ObjectResult(Of ReplicationClient)
			' A profile connection needs no separate client; otherwise a ResClient is created and
			' passed into preparation, which makes this method responsible for disconnecting it.
			If connectionViewTile.ConnectByProfile Then
				prepareResult = Await PlayoutCoreShared.PrepareLocalReplicationAsync(connectionViewTile, database, viewTileDirectory?.DirectoryDatabase, localStationId, viewTileDirectory.CurrentUser, mediaLog, progressBar, viewTileDirectory.MetricsWatcher, progressBar.CancellationTokenSource.Token, False)
			Else
				signalrClient = New ResClient(ClientApplicationTypeEnum.AppRemoteReplication)
				prepareResult = Await PlayoutCoreShared.PrepareResReplicationAsync(connectionViewTile, database, viewTileDirectory?.DirectoryDatabase, localStationId, viewTileDirectory.CurrentUser, signalrClient, mediaLog, progressBar, viewTileDirectory.MetricsWatcher, progressBar.CancellationTokenSource.Token, False)
			End If
			' A Nothing result means preparation failed; the user is told only when a message
			' exists, otherwise the exit is silent.
			If prepareResult.Result Is Nothing Then
				If prepareResult.FailOrExceptionMessage <> "" Then
					TopMostMessageBox.Show($"{prepareResult.FailOrExceptionMessage()}", GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
				End If
				Exit Function
			End If

			Dim replication As ReplicationClient = prepareResult.Result
			AddHandler replication.LogEvent, AddressOf ReplicationOnReplicationEvent
			With replication

				If mediaItem IsNot Nothing Then
					' Start and end IDs are both set to the item's ID, so the media range covers
					' exactly one item.
					replication.ReplicationActions = replication.ReplicationActions Or ReplicationActionsFlags.ReplicateMediaItem
					replication.MediaRangeStartId = mediaItem.MediaId
					replication.MediaRangeEndId = mediaItem.MediaId

					If replicationDirection = ReplicationDirectionEnum.ReplicateRemoteToPlayout Then
						' When downloading, the remote copy is read first so an empty remote item
						' is caught before anything local is deleted.
						Dim remoteMediaItemResult = Await prepareResult.Result.RemoteReplication.ReadMediaItemAsync(mediaItem.MediaId, MediaItemAdditionalInfoEnum.None, False)
						If remoteMediaItemResult?.Result IsNot Nothing Then
							' A negative TotalLength marks the remote item as empty, and the
							' method stops with a message.
							If remoteMediaItemResult.Result.TotalLength < TimeSpan.Zero Then
								TopMostMessageBox.Show(String.Format(My.Resources.PlayoutStringResources.MediaItemValueIsEmptyInRemoteDatabaseErrorText, mediaItem.MediaId), GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
								Debug.Append($"Remote media item is empty '{remoteMediaItemResult.Result.ToString}'")
								Exit Function
							ElseIf remoteMediaItemResult?.Result.Summary > "" Then
								itemSummary = remoteMediaItemResult?.Result?.Summary
								progressBar.MultiLineCaption = EnumDescription(replicationDirection) & " " & itemSummary
							End If
						End If
					Else
						Dim localMediaItemResult = Await replication.LocalReplication.ReadMediaItemAsync(mediaItem.MediaId, MediaItemAdditionalInfoEnum.ItemAttributes, True)
						If localMediaItemResult?.Result IsNot Nothing Then
							' When uploading, the target stations come from the local item's
							' attributes with duplicates removed; attributes for stations 3, 3 and
							' 5 give {3, 5}.
							replication.SpecificLocalStationIds = localMediaItemResult.Result.ItemAttributes.Select(Function(item) item.StationId).Distinct().ToList()
							' An item with no attributes gets a single station ID of 0 so the list
							' is never empty.
							If replication.SpecificLocalStationIds.Count = 0 Then
								replication.SpecificLocalStationIds.Add(0)
							End If
						End If
					End If

				ElseIf logHourItem IsNot Nothing Then
					replication.ReplicationActions = replication.ReplicationActions Or ReplicationActionsFlags.ReplicateLogHour
					replication.LogStartDateUtc = logHour.HourStartDateTimeUtc
					' The range is inclusive and covers one hour; a start of 14:00:00 UTC gives an
					' end of 14:59:59 UTC.
					replication.LogEndDateUtc = logHour.HourStartDateTimeUtc.AddHours(1).AddSeconds(-1)

					' Retrieve matching remote station ID 
					replication.SpecificLocalStationIds = New List(Of Integer)({localStationId})
					' The remote station is looked up from the local one, and a negative ID means
					' no match was found.
					Dim selectedStationId = replication.GetMatchingRemoteStationId(localStationId)
					If selectedStationId < 0 Then
						TopMostMessageBox.Show(String.Format(My.Resources.DatabaseResources.NoStationCouldBeFoundInRemoteDatabaseThatMatchedLocalStationText, localStationId), GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
						Debug.Append("Remote station ID not found")
						Exit Function
					End If

					' The remote hour is read in both directions: the download needs it as its
					' source, and the upload needs it to warn about remote entries it will
					' replace.
					Dim remoteLogHoursResult = Await prepareResult.Result.RemoteReplication.ReadLogHourStartItemsAsync(selectedStationId, replication.LogStartDateUtc, replication.LogEndDateUtc)
					If remoteLogHoursResult?.Result Is Nothing Then
						TopMostMessageBox.Show(String.Format(My.Resources.DatabaseResources.LogHourCouldNotBeReadFromRemoteDatabaseColonText, remoteLogHoursResult?.FailOrExceptionMessage()), GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
						Debug.Append("Remote log hour read failed " & remoteLogHoursResult?.FailAndExceptionMessage())
						Exit Function
					End If
					If replicationDirection = ReplicationDirectionEnum.ReplicateRemoteToPlayout Then
						' A download with no remote hour start items would only delete the local
						' hour, so it is refused.
						If remoteLogHoursResult?.Result IsNot Nothing AndAlso remoteLogHoursResult.Result.Count = 0 Then
							TopMostMessageBox.Show(String.Format(My.Resources.PlayoutStringResources.LogHourValueIsEmptyInRemoteDatabaseErrorText, itemSummary), GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
							Debug.Append($"Remote log hour is empty '{itemSummary}'")
							Exit Function
						End If
						' Existing local entries in the range will be deleted, so the user must
						' confirm; No is the default button.
						Dim logHoursResult = Await .LocalReplication.ReadLogHourStartItemsAsync(localStationId, replication.LogStartDateUtc, replication.LogEndDateUtc)
						If logHoursResult?.Result IsNot Nothing AndAlso logHoursResult.Result.Count > 0 Then
							If TopMostMessageBox.Show(String.Format(My.Resources.PlayoutStringResources.LocalLogAlreadyContainsEntriesRemoveExistingReplaceWithRemoteHourPromptText, Environment.NewLine, replication.LogStartDateUtc.ToLocalTime, logHour.ShowName), GetApplicationTitle(), MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.No) = MessageBoxResult.No Then
								Debug.Append("Download declined")
								Exit Function
							End If
							' Only the first hour start item is checked for edits, and an edited
							' hour needs a second confirmation.
							If logHoursResult.Result(0).IsEdited Or logHoursResult.Result(0).IsSegEdited Then
								If TopMostMessageBox.Show(My.Resources.PlayoutStringResources.LocalHourEditedSinceScheduledRemoveAndReplacePromptText, GetApplicationTitle(), MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.No) = MessageBoxResult.No Then
									Debug.Append("Download over edited hour declined")
									Exit Function
								End If
							End If
						End If
						' Safe to index here because the empty case exited above; the summary
						' becomes the local start time plus the show name in quotes.
						Dim remoteLogHour = remoteLogHoursResult.Result(0)
						itemSummary = remoteLogHour.HourStartDateTimeUtc.ToLocalTime & " '" & remoteLogHour.ShowName & "'"
						progressBar.MultiLineCaption = EnumDescription(replicationDirection) & " " & itemSummary
					Else
						' This mirrors the download checks for the upload case, confirming before
						' remote entries are replaced.
						If remoteLogHoursResult?.Result IsNot Nothing AndAlso remoteLogHoursResult.Result.Count > 0 Then
							If TopMostMessageBox.Show(String.Format(My.Resources.PlayoutStringResources.RemoteLogAlreadyContainsEntriesRemoveExistingReplaceWithLocalHourPromptText, Environment.NewLine, replication.LogStartDateUtc.ToLocalTime, logHour.ShowName), GetApplicationTitle(), MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.No) = MessageBoxResult.No Then
								Debug.Append("Upload declined")
								Exit Function
							End If
							If remoteLogHoursResult.Result(0).IsEdited Or remoteLogHoursResult.Result(0).IsSegEdited Then
								If TopMostMessageBox.Show(My.Resources.PlayoutStringResources.RemoteHourEditedSinceScheduledRemoveAndReplacePromptText, GetApplicationTitle(), MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.No) = MessageBoxResult.No Then
									Debug.Append("Upload over edited hour declined")
									Exit Function
								End If
							End If
						End If
					End If
				End If

				' Both directions delete the target range before copying. They differ only in the
				' backup flag: ReadSourceBackup for download and ReplicateSourceBackup for upload.
				Select Case replicationDirection
					Case ReplicationDirectionEnum.ReplicateRemoteToPlayout
						replication.ReplicationActions = replication.ReplicationActions Or ReplicationActionsFlags.DeleteTargetRange Or ReplicationActionsFlags.ReadSourceBackup
					Case ReplicationDirectionEnum.ReplicatePlayoutToRemote
						replication.ReplicationActions = replication.ReplicationActions Or ReplicationActionsFlags.DeleteTargetRange Or ReplicationActionsFlags.ReplicateSourceBackup
				End Select

				' A return of 0 is treated as success by both the event status and the message
				' below.
				Dim replicationResult = Await .ReplicateWithRemoteAsync(progressBar.CancellationTokenSource.Token)

				' The event is queued without awaiting, with the list group ID narrowed to Integer
				' for the EventItem.
				My.Application.AddEventToDirectoryAsync(New EventItem(CInt(logHourListGroupId), logHourListItemId, itemSummary, If(replicationResult = 0, DirectoryEventStatusEnum.Successful, DirectoryEventStatusEnum.Failed)))

				' A success message is shown only for 0; a non-zero result is recorded as a failed
				' event without a message here.
				If replicationResult = 0 Then
					TopMostMessageBox.Show(String.Format(My.Resources.PlayoutStringResources.ItemValueSuccessfulText, EnumDescription(replicationDirection), itemSummary), GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Information)
				End If
			End With

		Catch ex As Exception
			' The failed event uses itemSummary as it stood when the exception occurred, which may
			' already be the remote summary.
			My.Application.AddEventToDirectoryAsync(New EventItem(CInt(logHourListGroupId), logHourListItemId, itemSummary, DirectoryEventStatusEnum.Failed))
			Debug.ReportError(String.Format(My.Resources.PlayoutStringResources.AttemptingToValueText, itemSummary), ex, False)
		Finally
			If signalrClient IsNot Nothing Then
				' Disconnect is started only if the client is not already disconnected, and the
				' call is not awaited.
				If signalrClient.ConnectionState <> ConnectionStateEnum.Disconnected Then
					signalrClient.DisconnectAsync()
				End If
				signalrClient = Nothing
			End If
			' The progress bar is released here, so it is freed after success, early exit or
			' exception.
			My.Application.ReleaseDockedProgressBar(viewTileDirectory, progressBar)
		End Try

	End Function

#End Region

#End Region

End Class
