#Region "Imports"

Imports GaldeLio.Common6
Imports GaldeLio.MyriadDatabaseCore6

#End Region

Namespace Replication

	Partial Public Class ReplicationClient

#Region "Station admin"

		''' <summary>
		''' Copies enabled stations from the remote database into the local one when the local
		''' database has no station with the same StationId, and leaves existing local stations
		''' unchanged. A Nothing stationIds means every enabled station is considered. Returns 0
		''' when the run completes, even if some creations failed, and -1 when a permission check or
		''' station read aborts it.
		''' </summary>
		Private Async Function DownloadStationsPre67Async(ByVal stationIds As List(Of Integer)) As Task(Of Integer)
			' 0	Success
			' -1	Failed
			RaiseLogEvent(My.Resources.PlayoutStringResources.DownloadingStationInformationText, LogEventLevelEnum.Healthy)

			'-------------------------
			Dim progressItem As ProgressItem
			' The progress item exists only when Progress is set, so every later progress update
			' first checks it for Nothing.
			progressItem = Nothing
			If Progress IsNot Nothing Then
				progressItem = New ProgressItem(My.Resources.PlayoutStringResources.CheckingStationsText)
				Progress.AddAction(progressItem)
			End If

			'Check global replication is not set:
			If LocalReplication.MyriadUser IsNot Nothing AndAlso Not LocalReplication.MyriadUser.MyriadPermissions.General.CanEditDatabaseSettings Then RaiseLogEvent(String.Format(My.Resources.PlayoutStringResources.CurrentUser0DoesNotHavePermissionToEditCurrentDatabaseSettingsSoCannotAlterLocalListStationsText, LocalReplication.MyriadUser.Name), LogEventLevelEnum.FatalFailure) : Return -1
			'------------------------
			'Get Stations from other database:
			Dim destStationResult As ObjectResult(Of List(Of StationInfo)) = Await LocalReplication.ReadStationsAsync(Nothing)
			' A Nothing result object and a result without a list are both treated as a failed
			' local read.
			Dim destStations As List(Of StationInfo) = If(destStationResult Is Nothing, Nothing, destStationResult.Result)
			If destStations Is Nothing Then RaiseLogEvent(String.Format("Failed to read station information from local database: {0}", If(destStationResult Is Nothing, "", destStationResult.FailOrExceptionMessage)), LogEventLevelEnum.FatalFailure) : Return -1

			Dim sourceStationResult As ObjectResult(Of List(Of StationInfo)) = Await RemoteReplication.ReadStationsAsync(Nothing)
			' A failed remote read is detected by a non-empty FailOrExceptionMessage, and VB
			' string comparison treats a Nothing message as empty.
			If If(sourceStationResult Is Nothing, Nothing, sourceStationResult.FailOrExceptionMessage) > "" Then RaiseLogEvent(String.Format(My.Resources.PlayoutStringResources.FailedToReadStationInformationFromRemoteDatabaseText, sourceStationResult.FailOrExceptionMessage), LogEventLevelEnum.FatalFailure) : Return -1
			For Each sourceStation As StationInfo In sourceStationResult.Result

				' Disabled stations are skipped before the progress update, so they do not move
				' the bar.
				If Not sourceStation.IsEnabled Then Continue For

				'----------------
				'Add station:
				If progressItem IsNot Nothing Then progressItem.Progress = 100.0R * (sourceStationResult.Result.IndexOf(sourceStation) / sourceStationResult.Result.Count)
				If stationIds IsNot Nothing AndAlso Not stationIds.Contains(sourceStation.StationId) Then Continue For

				' Stations are matched on StationId alone, so a station whose other fields differ
				' is still counted as present.
				If destStations.Where(Function(d) d.StationId = sourceStation.StationId).FirstOrDefault Is Nothing Then
					'Created new local station should have its APIKey reset:
					sourceStation.BRApiKey = ""

					RaiseLogEvent(String.Format(My.Resources.PlayoutStringResources.AddingNewLocalStationText, sourceStation.ToString), LogEventLevelEnum.Healthy)
					' The StationInfo from the remote list is passed as it stands, with only its
					' BRApiKey cleared.
					Dim createResult As BooleanResult = Await LocalReplication.CreateStationWithParamsAsync(New MyriadDatabase.CreateStationParams With {.StationInfo = sourceStation})
					' A failed create is logged as a warning and the loop goes on to the next
					' station, so one bad station does not stop the rest.
					If Not createResult.Result Then
						RaiseLogEvent(String.Format(My.Resources.PlayoutStringResources.FailedToWriteNewLocalStationToDatabaseColonText, sourceStation.ToString, createResult.ToString), LogEventLevelEnum.Warning)
						Continue For
					Else
						RaiseLogEvent(String.Format(My.Resources.PlayoutStringResources.WrittenNewLocalStationToDatabaseText, sourceStation.ToString), LogEventLevelEnum.Healthy)
						' The empty message acts as a blank separator line in the log.
						RaiseLogEvent("", LogEventLevelEnum.Healthy)
					End If
				Else
					'Station also exists - no need to update existing stations.
				End If
			Next
			'------------------------
			If progressItem IsNot Nothing Then
				' The item is marked Optimal even when some creations failed, because those were
				' only logged as warnings.
				progressItem.Progress = 100.0R
				progressItem.Success = ProgressItem.SuccessEnum.Optimal
			End If

			RaiseLogEvent("", LogEventLevelEnum.Healthy)
			Return 0 'Success
			'--------------------------
		End Function

		''' <summary>
		''' Mirrors the download in the other direction: enabled local stations missing from the
		''' remote database are created there, with the same 0 / -1 return and progress handling.
		''' </summary>
		Private Async Function UploadStationsPre67Async(ByVal stationIds As List(Of Integer)) As Task(Of Integer)
			' 0	Success
			' -1	Failed
			RaiseLogEvent(My.Resources.PlayoutStringResources.UploadingStationInformationText, LogEventLevelEnum.Healthy)

			'-------------------------
			Dim progressItem As ProgressItem
			progressItem = Nothing
			If Progress IsNot Nothing Then
				progressItem = New ProgressItem(My.Resources.PlayoutStringResources.CheckingStationsText)
				Progress.AddAction(progressItem)
			End If

			'------------------------
			'Get Stations from other database:
			Dim sourceStationResult As ObjectResult(Of List(Of StationInfo)) = Await LocalReplication.ReadStationsAsync(New MyriadDatabaseBase.ReadStationsParams With {.IsEnabled = True})
			Dim sourceStations As List(Of StationInfo) = If(sourceStationResult Is Nothing, Nothing, sourceStationResult.Result)
			' Either a Nothing result object or a missing list aborts the upload with -1.
			If sourceStations Is Nothing Then RaiseLogEvent(String.Format("Failed to read station information from local database: {0}", If(sourceStationResult Is Nothing, "", sourceStationResult.FailOrExceptionMessage)), LogEventLevelEnum.FatalFailure) : Return -1

			Dim destStationResult As ObjectResult(Of List(Of StationInfo)) = Await RemoteReplication.ReadStationsAsync(Nothing)
			' Same non-empty-message test as the download; only a failure message stops the upload
			' here.
			If If(destStationResult Is Nothing, Nothing, destStationResult.FailOrExceptionMessage) > "" Then RaiseLogEvent(String.Format(My.Resources.PlayoutStringResources.FailedToReadStationInformationFromRemoteDatabaseText, destStationResult.FailOrExceptionMessage), LogEventLevelEnum.FatalFailure) : Return -1
			For Each sourceStation As StationInfo In sourceStations

				If Not sourceStation.IsEnabled Then Continue For

				'----------------
				'Add station:
				If progressItem IsNot Nothing Then progressItem.Progress = 100.0R * (sourceStations.IndexOf(sourceStation) / sourceStations.Count)
				If stationIds IsNot Nothing AndAlso Not stationIds.Contains(sourceStation.StationId) Then Continue For

				' Each local station is looked up by StationId in the remote list read once before
				' the loop.
				If destStationResult.Result.Where(Function(d) d.StationId = sourceStation.StationId).FirstOrDefault Is Nothing Then
					'Created new remote station should have its APIKey reset:
					sourceStation.BRApiKey = ""

					RaiseLogEvent(String.Format(My.Resources.PlayoutStringResources.AddingNewRemoteStationText, sourceStation.ToString), LogEventLevelEnum.Healthy)
					' Creation goes to the remote database, and the cleared BRApiKey is part of
					' the StationInfo sent.
					Dim createResult As BooleanResult = Await RemoteReplication.CreateStationWithParamsAsync(New MyriadDatabase.CreateStationParams With {.StationInfo = sourceStation})
					' A failed remote create is logged as a warning and skipped, so the function
					' still returns 0.
					If Not createResult.Result Then
						RaiseLogEvent(String.Format(My.Resources.PlayoutStringResources.FailedToWriteNewStationToRemoteDatabaseColonText, sourceStation.ToString, createResult.ToString), LogEventLevelEnum.Warning)
						Continue For
					Else
						RaiseLogEvent(String.Format(My.Resources.PlayoutStringResources.WrittenNewStationToRemoteDatabaseText, sourceStation.ToString), LogEventLevelEnum.Healthy)
						RaiseLogEvent("", LogEventLevelEnum.Healthy)
					End If
				Else
					'Station also exists - no need to update existing stations.
				End If
			Next
			'------------------------
			If progressItem IsNot Nothing Then
				' The upload ends at 100 and Optimal whatever the individual create results were.
				progressItem.Progress = 100.0R
				progressItem.Success = ProgressItem.SuccessEnum.Optimal
			End If

			RaiseLogEvent("", LogEventLevelEnum.Healthy)
			Return 0 'Success
			'--------------------------
		End Function

#End Region

	End Class

End Namespace
