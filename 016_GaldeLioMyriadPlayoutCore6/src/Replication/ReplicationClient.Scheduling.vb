' Synchronises a station's scheduling data in both directions between a local and a remote
' database, through one async method on the partial ReplicationClient. Station rules, clocks and
' clock assignments are processed in that order. Clocks carry a station-rules reference and clock
' assignment items carry clock references, so each later section translates those numbers through
' the lists the earlier section left behind. Each section makes one pass over the local list and
' one over the remote list, pairs records by Guid, copies whichever side GetChangeNeeded picks,
' and then re-reads any side it wrote to. The method returns 0 when the clock-assignments section
' completes and -1 on a failed read, on cancellation or on an exception in that last section.
Imports System.Threading
Imports GaldeLio.Common6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadCore6.Replication
Imports GaldeLio.MyriadDatabaseCore6.Schedule

Namespace Replication
	Partial Public Class ReplicationClient

#Region "scheduling"

		''' <summary>
		''' Returns 0 only from the end of the clock-assignments section, and every early exit
		''' returns -1. Exceptions inside the station-rules and clocks sections are logged as
		''' warnings and do not stop the later sections, so a result of 0 does not prove every
		''' record was copied. The token is never passed to any read or write, and it is polled only
		''' at the top of each loop iteration, so a read or write already awaited completes before
		''' the method returns -1.
		''' </summary>
		Private Async Function CheckStationSchedulingAsync(ct As CancellationToken) As Task(Of Integer)
			___BRDebug.EnterMethod2(DebugMode.Trivial, "")

			RaiseLogEvent(My.Resources.PlayoutStringResources.CheckingForChangesToRemoteClocksAssignmentsStationRulesText, LogEventLevelEnum.Healthy)

			' A negative id is treated as no matching remote station: nothing is read or written
			' and -1 is returned.
			Dim remoteStationId = GetMatchingRemoteStationId(LocalStationId)
			If remoteStationId < 0 Then
				RaiseLogEvent(String.Format(My.Resources.PlayoutStringResources.FailedToFindMatchingRemoteStationIdForLocalStationIdText, LocalStationId), LogEventLevelEnum.FatalFailure)
				Return -1
			End If

			' The three remote reads are started without awaiting, so they run concurrently. No
			' Try surrounds them, so an exception from any of them is rethrown by Task.WhenAll and
			' reaches the caller instead of producing -1.
			Dim taskModifiedStationRules = RemoteReplication.ReadScheduleItemsModifiedSinceAsync(remoteStationId, IScheduleElement.ScheduleElementType.StationRules)
			Dim taskModifiedClocks = RemoteReplication.ReadScheduleItemsModifiedSinceAsync(remoteStationId, IScheduleElement.ScheduleElementType.Clock)
			Dim taskModifiedClockAssignments = RemoteReplication.ReadScheduleItemsModifiedSinceAsync(remoteStationId, IScheduleElement.ScheduleElementType.ClockAssignments)

			Await Task.WhenAll(taskModifiedClocks, taskModifiedClockAssignments, taskModifiedStationRules)

			' The failures are checked in the order station rules, clocks, clock assignments, and
			' the first one found aborts the whole method even if the other lists were read
			' successfully. If a read gives a Nothing result, the message is Nothing and passes
			' this check.
			If Not String.IsNullOrEmpty(taskModifiedStationRules.Result?.FailOrExceptionMessage()) Then
				RaiseLogEvent(String.Format(My.Resources.PlayoutStringResources.StationRulesForStationCouldNotBeReadFromRemoteStationReasonGivenWasText, remoteStationId, taskModifiedStationRules.Result?.FailOrExceptionMessage(), vbLf), LogEventLevelEnum.FatalFailure)
				_Metrics.TrackEvent("Exit", Common6.Metrics.GetPropertiesFromPairsArray("reason", "failedToReadRemoteStationRules"))
				___BRDebug.ExitMethod("Failed to read remote StationRules")

				Return -1
			End If

			If Not String.IsNullOrEmpty(taskModifiedClocks.Result?.FailOrExceptionMessage()) Then
				RaiseLogEvent(String.Format(My.Resources.PlayoutStringResources.ClockInformationForStationCouldNotBeReadFromRemoteStationReasonGivenWasText, remoteStationId, taskModifiedClocks.Result?.FailOrExceptionMessage(), vbLf), LogEventLevelEnum.FatalFailure)
				_Metrics.TrackEvent("Exit", Common6.Metrics.GetPropertiesFromPairsArray("reason", "failedToReadRemoteClocks"))
				___BRDebug.ExitMethod("Failed to read remote Clocks")

				Return -1
			End If

			If Not String.IsNullOrEmpty(taskModifiedClockAssignments.Result?.FailOrExceptionMessage()) Then
				RaiseLogEvent(String.Format(My.Resources.PlayoutStringResources.ClockAssignmentInformationForStationCouldNotBeReadFromRemoteStationReasonGivenWasText, remoteStationId, taskModifiedClockAssignments.Result?.FailOrExceptionMessage(), vbLf), LogEventLevelEnum.FatalFailure)
				_Metrics.TrackEvent("Exit", Common6.Metrics.GetPropertiesFromPairsArray("reason", "failedToReadRemoteClockAssignments"))
				___BRDebug.ExitMethod("Failed to read remote Clock Assignments")

				Return -1
			End If

			' These three remote lists drive pass two of each section and every translation of
			' references between the databases. They are replaced only by the re-reads that follow
			' a remote write.
			Dim modifiedStationRules = taskModifiedStationRules.Result?.Result
			Dim modifiedClocks = taskModifiedClocks.Result?.Result
			Dim modifiedClockAssignments = taskModifiedClockAssignments.Result?.Result

#Region "station rules"

			RaiseLogEvent(My.Resources.PlayoutStringResources.CheckingReplicatingStationRulesText, LogEventLevelEnum.Healthy)

			' stationRulesList is edited in place and re-read below, and the clocks section uses
			' it to map station-rules references, so its state when this section ends matters to
			' the next one.
			Dim clocks = Await LocalReplication.ReadStationRulesInformationAsync(LocalStationId, True)
			Dim stationRulesList = clocks?.Result

			If stationRulesList Is Nothing Then
				RaiseLogEvent(String.Format(My.Resources.PlayoutStringResources.CouldNotReadOurOwnListStationrulesForStation0InLocalDatabaseText, LocalStationId), LogEventLevelEnum.FatalFailure)
				_Metrics.TrackEvent("Exit", Common6.Metrics.GetPropertiesFromPairsArray("reason", "failedToReadLocalStationRules"))
				___BRDebug.ExitMethod("Failed to read local StationRules")

				Return -1
			End If
			' An exception anywhere in this block is only logged as a warning. Execution then
			' continues to the clocks section with stationRulesList and modifiedStationRules as
			' they stood at that point.
			Try
				' The local flag is set after a successful download and the remote flag after a
				' successful upload. The re-reads after each pass use them and then clear them.
				Dim reReadLocalStationRules As Boolean = False
				Dim reReadRemoteStationRules As Boolean = False

				' Pass one walks a snapshot of the local list. ToList is needed because a download
				' below removes and adds entries in stationRulesList, and enumerating the live
				' list would then fail.
				For Each localStationRules In stationRulesList.ToList()
					'check for cancelling
					If ct.IsCancellationRequested Then
						___BRDebug.ExitMethod2(DebugMode.Trivial, "Cancelled")

						Return -1
					End If

					' stationRulesReference and referenceId stay 0 unless a remote counterpart is
					' found. A local-only rule is therefore uploaded with RulesReference 0.
					Dim c As ChangeNeededEnum = ChangeNeededEnum.NoChange
					Dim stationRulesReference = 0
					Dim referenceId = 0

					' Records are paired across the databases by Guid because the numeric
					' references differ between them. If the remote list holds more than one entry
					' with the same Guid, only the first is used.
					Dim modifiedStationRulesResult = (From clock In modifiedStationRules Where String.Equals(clock.Guid, localStationRules.Guid)).FirstOrDefault
					If Not modifiedStationRulesResult Is Nothing Then
						' When both sides hold the rule, GetChangeNeeded is given the local and
						' remote last-modified UTC times and chooses the direction. The local
						' reference and the remote ElementReference are captured so each write can
						' target the existing record on the other side.
						c = GetChangeNeeded(localStationRules.LastModifiedDateTimeUtc, modifiedStationRulesResult.LastModifiedUtc)
						stationRulesReference = localStationRules.RulesReference
						referenceId = modifiedStationRulesResult.ElementReference
					Else
						' A rule that exists only locally is uploaded unless it is marked deleted
						' or bit 1 of ReplicationActions is set. For example, ReplicationActions =
						' 3 gives 3 And 1 = 1, so local-only rules stay local.
						If Not localStationRules.IsDeleted AndAlso (ReplicationActions And 1L) = 0 Then
							c = ChangeNeededEnum.UploadRequired
						End If
					End If

					Select Case c
						' An upload needs both the remote licence flag and the remote user's
						' CanSyncWrite permission. Each refusal logs a warning and skips only this
						' rule; the pass continues.
						Case ChangeNeededEnum.UploadRequired
							If Not RemoteReplication.CanUploadContent Then
								RaiseLogEvent(String.Format(My.Resources.PlayoutStringResources.SkippingSendLocalStationRule0ToRemoteStationAsRemoteStationNotLicensedToAllowUploadsText, localStationRules.RulesName), LogEventLevelEnum.Warning)
								Continue For
							End If
							If RemoteReplication.MyriadUser.MyriadPermissions.General.CanSyncWrite Then
								'send the updated local station rules to the remoteStation
								Dim localRecord = Await LocalReplication.ReadStationRulesAsync(localStationRules.RulesReference)
								Dim stationRules = localRecord?.Result
								If stationRules Is Nothing Then
									Continue For
								End If

								' Before the write, the record is recast in the remote database's
								' terms: its reference becomes the remote ElementReference (0 for
								' a local-only rule) and its station becomes the remote station
								' id.
								stationRules.RulesReference = referenceId
								stationRules.StationId = remoteStationId

								Dim copyResult = Await RemoteReplication.WriteStationRulesAsync(stationRules, Storage.WriteFlags.Guids)

								' A non-zero Result counts as success. If copyResult is Nothing,
								' the lifted comparison yields Nothing, which If treats as False,
								' so a missing result is logged as a failure.
								If copyResult?.Result <> 0 Then
									RaiseLogEvent(String.Format(My.Resources.PlayoutStringResources.SentLocalStationRule0ToRemoteStationText, localStationRules.RulesName), LogEventLevelEnum.Healthy)
									reReadRemoteStationRules = True
								Else
									RaiseLogEvent(String.Format(My.Resources.PlayoutStringResources.FailedToSendLocalStationRule0ToRemoteDatabaseColon1Text, localStationRules.RulesName, copyResult), LogEventLevelEnum.Warning)
								End If
							Else
								RaiseLogEvent(String.Format(My.Resources.PlayoutStringResources.SkippingSendLocalStationRule0ToRemoteStationAsUserDoesNotHaveSyncWritePermissionText, localStationRules.RulesName), LogEventLevelEnum.Warning)
							End If

						' A download needs the remote licence flag and, when a local user is set,
						' that user's CanEditScheduleClocks permission. With no local user the
						' permission check is skipped.
						Case ChangeNeededEnum.DownloadRequired
							If Not RemoteReplication.CanDownloadContent Then
								RaiseLogEvent(String.Format(My.Resources.PlayoutStringResources.SkippingDownloadStationRule0ToLocalStationAsRemoteStationNotLicensedToAllowDownloadsText, localStationRules.RulesName), LogEventLevelEnum.Warning)
								Continue For
							End If
							If LocalReplication.MyriadUser IsNot Nothing AndAlso Not LocalReplication.MyriadUser.MyriadPermissions.General.CanEditScheduleClocks Then
								RaiseLogEvent(String.Format(My.Resources.PlayoutStringResources.CurrentUser0DoesNotHavePermissionEditClocksSoCannotDownloadStationRulesText, LocalReplication.MyriadUser.Name), LogEventLevelEnum.Warning)
								Continue For
							End If

							'download from remote station
							Dim remoteStationRulesRecord = Await RemoteReplication.ReadStationRulesAsync(modifiedStationRulesResult.ElementReference)
							Dim remoteStationRules = remoteStationRulesRecord?.Result

							If remoteStationRules Is Nothing Then
								Continue For
							End If

							' The downloaded record takes the existing local reference and the
							' local station id, so the write updates the matching local rule.
							remoteStationRules.RulesReference = stationRulesReference
							remoteStationRules.StationId = LocalStationId

							Dim downloadResult = Await LocalReplication.WriteStationRulesAsync(remoteStationRules, Storage.WriteFlags.Guids)
							If downloadResult?.Result <> 0 Then
								' The returned local reference is stored on the downloaded object,
								' which then replaces the same-Guid entry in stationRulesList.
								' Later lookups in this pass therefore see it under its local
								' reference before any re-read.
								remoteStationRules.RulesReference = downloadResult.Result
								stationRulesList.RemoveAll(Function(stationRuleInfo) String.Equals(stationRuleInfo.Guid, remoteStationRules.Guid))
								stationRulesList.Add(remoteStationRules)
								' If the downloaded rules are the remote default and some other
								' local entry, under a different reference, is still flagged
								' default, the new local copy is made the default. If no other
								' local entry is default, no call is made.
								If remoteStationRulesRecord.Result.IsDefault Then
									Dim localStationRulesDefault = (From stationRuleInfo In stationRulesList Where stationRuleInfo.IsDefault AndAlso stationRuleInfo.RulesReference <> downloadResult.Result).FirstOrDefault()
									If Not localStationRulesDefault Is Nothing Then
										Dim setDefaultResult = Await LocalReplication.SetStationRulesAsDefaultAsync(LocalStationId, downloadResult.Result)
										Dim setDefault = CommonMethods.IsSuccess(setDefaultResult)
									End If
								End If
								RaiseLogEvent(String.Format(My.Resources.PlayoutStringResources.DownloadedStationRule0FromRemoteStationToLocalDatabaseText, remoteStationRules.ElementName), LogEventLevelEnum.Healthy)
								reReadLocalStationRules = True
							Else
								RaiseLogEvent(String.Format(My.Resources.PlayoutStringResources.FailedToDownloadStationRule0FromRemoteStationToLocalDatabaseColon1Text, localStationRules.RulesName, downloadResult), LogEventLevelEnum.Warning)
							End If

					End Select
				Next

				' Refreshing after pass one gives pass two the local state, including records just
				' written. If the read returns Nothing, stationRulesList becomes Nothing, and the
				' next lookup throws into the Catch below.
				If reReadLocalStationRules Then
					reReadLocalStationRules = False
					RaiseLogEvent(My.Resources.PlayoutStringResources.ReReadingUpdatedStationrulesFromLocalDatabaseText, LogEventLevelEnum.Healthy)

					Dim localChangedClocks = Await LocalReplication.ReadStationRulesInformationAsync(LocalStationId, True)
					stationRulesList = localChangedClocks?.Result
				End If

				' The remote list is re-fetched after uploads, so that pass two and the clocks
				' section work from the remote list as it stands after those writes.
				If reReadRemoteStationRules Then
					reReadRemoteStationRules = False
					RaiseLogEvent(My.Resources.PlayoutStringResources.ReReadingUpdatedStationrulesFromRemoteDatabaseText, LogEventLevelEnum.Healthy)

					Dim taskModifiedClocksAgain = Await RemoteReplication.ReadScheduleItemsModifiedSinceAsync(remoteStationId, IScheduleElement.ScheduleElementType.StationRules)
					modifiedStationRules = taskModifiedClocksAgain?.Result
				End If

				' Pass two walks the remote list. Rules held on both sides are compared again
				' against the refreshed data, and rules that exist only remotely, which pass one
				' cannot see, are found here.
				For Each modifiedStationRule In modifiedStationRules.ToList()
					'check for cancelling
					If ct.IsCancellationRequested Then
						___BRDebug.ExitMethod2(DebugMode.Trivial, "Cancelled")

						Return -1
					End If

					' localRulesReference stays 0 for a remote-only rule, so its download is
					' written with RulesReference 0.
					Dim c As ChangeNeededEnum = ChangeNeededEnum.NoChange
					Dim localRulesReference = 0
					Dim referenceId = 0

					Dim localStationRule = (From stationRule In stationRulesList Where String.Equals(stationRule.Guid, modifiedStationRule.Guid)).FirstOrDefault
					If localStationRule IsNot Nothing Then
						c = GetChangeNeeded(localStationRule.LastModifiedDateTimeUtc, modifiedStationRule.LastModifiedUtc)
						localRulesReference = localStationRule.RulesReference
						referenceId = modifiedStationRule.ElementReference
					ElseIf Not modifiedStationRule.IsDeleted() AndAlso (ReplicationActions And 2L) = 0 Then
						c = ChangeNeededEnum.DownloadRequired
					End If

					Select Case c
						' Here UploadRequired can only come from GetChangeNeeded on a matched
						' pair, so localStationRule is not Nothing in this branch.
						Case ChangeNeededEnum.UploadRequired
							If Not RemoteReplication.CanUploadContent Then
								RaiseLogEvent(String.Format(My.Resources.PlayoutStringResources.SkippingSendLocalStationRule0ToRemoteStationAsRemoteStationNotLicensedToAllowUploadsText, localStationRule.RulesName), LogEventLevelEnum.Warning)
								Continue For
							End If
							If RemoteReplication.MyriadUser.MyriadPermissions.General.CanSyncWrite Then
								Dim localStationRulesRecord = Await LocalReplication.ReadStationRulesAsync(localStationRule.RulesReference)
								Dim localStationRules = localStationRulesRecord?.Result

								If localStationRules Is Nothing Then
									Continue For
								End If
								localStationRules.RulesReference = referenceId
								localStationRules.StationId = remoteStationId
								Dim copyResult = Await RemoteReplication.WriteStationRulesAsync(localStationRules, Storage.WriteFlags.Guids)

								If copyResult?.Result <> 0 Then
									RaiseLogEvent(String.Format(My.Resources.PlayoutStringResources.SentNewStationRule0ToRemoteStationText, localStationRules?.RulesName), LogEventLevelEnum.Healthy)
									reReadRemoteStationRules = True
								Else
									RaiseLogEvent(String.Format(My.Resources.PlayoutStringResources.FailedToSendOurStationRule0ToRemoteDatabaseColon1Text, localStationRule?.RulesName, copyResult), LogEventLevelEnum.Warning)
								End If
							Else
								RaiseLogEvent(String.Format(My.Resources.PlayoutStringResources.SkippingSendLocalStationRule0ToRemoteStationAsUserDoesNotHaveSyncWritePermissionText, localStationRule.RulesName), LogEventLevelEnum.Warning)
							End If

						Case ChangeNeededEnum.DownloadRequired
							If Not RemoteReplication.CanDownloadContent Then
								' localStationRule is Nothing for a remote-only rule, so the
								' message falls back to the remote element name.
								RaiseLogEvent(String.Format(My.Resources.PlayoutStringResources.SkippingDownloadStationRule0ToLocalStationAsRemoteStationNotLicensedToAllowDownloadsText, If(localStationRule?.RulesName, modifiedStationRule.ElementName)), LogEventLevelEnum.Warning)
								Continue For
							End If
							If LocalReplication.MyriadUser IsNot Nothing AndAlso Not LocalReplication.MyriadUser.MyriadPermissions.General.CanEditScheduleClocks Then
								RaiseLogEvent(String.Format(My.Resources.PlayoutStringResources.CurrentUser0DoesNotHavePermissionEditClocksSoCannotDownloadStationRulesText, LocalReplication.MyriadUser.Name), LogEventLevelEnum.Warning)
								Continue For
							End If

							'download from remote station
							Dim remoteStationRulesRecord = Await RemoteReplication.ReadStationRulesAsync(modifiedStationRule.ElementReference)
							If remoteStationRulesRecord?.Result Is Nothing Then
								Continue For
							End If
							Dim remoteStationRules = remoteStationRulesRecord.Result

							remoteStationRules.RulesReference = localRulesReference
							remoteStationRules.StationId = LocalStationId

							' Unlike pass one, a successful download here does not update
							' stationRulesList. The default check below therefore sees the list as
							' it was refreshed after pass one, and only the re-read after this
							' pass brings in the new record.
							Dim downloadResult = Await LocalReplication.WriteStationRulesAsync(remoteStationRules, Storage.WriteFlags.Guids)
							If downloadResult?.Result <> 0 Then
								RaiseLogEvent(String.Format(My.Resources.PlayoutStringResources.DownloadedStationRule0FromRemoteStationToLocalDatabaseText, remoteStationRules?.ElementName), LogEventLevelEnum.Healthy)
								If remoteStationRules.IsDefault Then
									Dim localStationRulesDefault = (From stationRuleInfo In stationRulesList Where stationRuleInfo.IsDefault AndAlso stationRuleInfo.RulesReference <> downloadResult.Result).FirstOrDefault()
									If Not localStationRulesDefault Is Nothing Then
										Dim setDefaultResult = Await LocalReplication.SetStationRulesAsDefaultAsync(LocalStationId, downloadResult.Result)
										Dim setDefault = CommonMethods.IsSuccess(setDefaultResult)
									End If
								End If
								reReadLocalStationRules = True
							Else
								RaiseLogEvent(String.Format(My.Resources.PlayoutStringResources.FailedToDownloadStationRule0FromRemoteStationToLocalDatabaseColon1Text, remoteStationRules?.ElementName, downloadResult), LogEventLevelEnum.Warning)
							End If

					End Select
				Next

				' This refresh is the stationRulesList the clocks section maps against. A rule
				' downloaded in pass two becomes available for mapping only once it is re-read
				' here.
				If reReadLocalStationRules Then
					reReadLocalStationRules = False
					RaiseLogEvent(My.Resources.PlayoutStringResources.ReReadingUpdatedStationrulesFromLocalDatabaseText, LogEventLevelEnum.Healthy)

					Dim localChangedClocks = Await LocalReplication.ReadStationRulesInformationAsync(LocalStationId, True)
					stationRulesList = localChangedClocks?.Result
				End If

				If reReadRemoteStationRules Then
					reReadRemoteStationRules = False
					RaiseLogEvent(My.Resources.PlayoutStringResources.ReReadingUpdatedStationrulesFromRemoteDatabaseText, LogEventLevelEnum.Healthy)

					Dim taskModifiedClocksAgain = Await RemoteReplication.ReadScheduleItemsModifiedSinceAsync(remoteStationId, IScheduleElement.ScheduleElementType.StationRules)
					modifiedStationRules = taskModifiedClocksAgain?.Result
				End If
			Catch exception As Exception
				RaiseLogEvent(String.Format(My.Resources.PlayoutStringResources.ExceptionWhileProcessingStationRulesColon0Text, exception.ToString), LogEventLevelEnum.Warning)
			End Try

#End Region

#Region "clock"

			RaiseLogEvent(My.Resources.PlayoutStringResources.CheckingReplicatingClocksText, LogEventLevelEnum.Healthy)

			' If the local clock list cannot be read, the method aborts with -1 even though
			' station rules may already have been copied in either direction.
			Dim clocksListRecord = Await LocalReplication.ReadClockInfosAsync(LocalStationId, True)
			Dim clocksList = clocksListRecord?.Result

			If clocksList Is Nothing Then
				RaiseLogEvent(String.Format(My.Resources.PlayoutStringResources.CouldNotReadOurOwnListClocksForStation0InLocalDatabaseText, LocalStationId), LogEventLevelEnum.FatalFailure)
				_Metrics.TrackEvent("Exit", Common6.Metrics.GetPropertiesFromPairsArray("reason", "failedToReadLocalClocks"))
				___BRDebug.ExitMethod("Failed to read local clocks")

				Return -1
			End If
			Try
				' reReadClock is set after a successful download and triggers a local re-read.
				' reReadClockAssignment is set after a successful upload and triggers a re-fetch
				' of the remote clock list.
				Dim reReadClock As Boolean = False
				Dim reReadClockAssignment As Boolean = False

				' Pass one follows the station-rules pattern: a local snapshot, pairing by Guid,
				' then upload or download. clockGuid holds the local numeric ClockReference of the
				' matched clock.
				For Each localClocks In clocksList.ToList()
					'check for cancelling
					If ct.IsCancellationRequested Then
						___BRDebug.ExitMethod2(DebugMode.Trivial, "Cancelled")

						Return -1
					End If

					Dim c As ChangeNeededEnum = ChangeNeededEnum.NoChange
					Dim clockGuid = 0
					Dim referenceId = 0

					Dim modifiedClocksResult = (From clock In modifiedClocks Where String.Equals(clock.Guid, localClocks.Guid)).FirstOrDefault
					If Not modifiedClocksResult Is Nothing Then
						c = GetChangeNeeded(localClocks.LastModifiedDateTimeUtc, modifiedClocksResult.LastModifiedUtc)
						clockGuid = localClocks.ClockReference
						referenceId = modifiedClocksResult.ElementReference
					Else
						' Local-only clocks follow the same rule as station rules: they are
						' uploaded unless deleted or bit 1 of ReplicationActions is set.
						If Not localClocks.IsDeleted AndAlso (ReplicationActions And 1L) = 0 Then
							c = ChangeNeededEnum.UploadRequired
						End If
					End If

					Select Case c
						Case ChangeNeededEnum.UploadRequired
							If Not RemoteReplication.CanUploadContent Then
								RaiseLogEvent(String.Format(My.Resources.PlayoutStringResources.SkippingSendLocalStationClockToRemoteStationAsRemoteStationNotLicensedToAllowUploadsText, localClocks.ClockName), LogEventLevelEnum.Warning)
								Continue For
							End If
							If RemoteReplication.MyriadUser.MyriadPermissions.General.CanSyncWrite Then
								'send the updated local clock to the remoteStation
								Dim localRecord = Await LocalReplication.ReadClockAsync(localClocks.ClockReference, AttrStationId, False)
								Dim localClock = localRecord?.Result
								If localClock Is Nothing Then
									Continue For
								End If

								localClock.ClockReference = referenceId

								' In every clock copied in either direction, each item of type
								' Command has element 1 of its Information set to 0 on the copy
								' before it is written.
								If localClock.ClockItems IsNot Nothing Then
									For Each commandItem In localClock.ClockItems.Where(Function(clockItem) clockItem.ItemType = MyriadItemTypes.Command).ToList()
										Dim itemReference = commandItem.ItemReference
										commandItem.Information(1) = 0
									Next
								End If

								' A clock's station-rules reference is only meaningful within its
								' own database, so it is translated through the shared Guid.
								' Example: the local clock points at rules 12, local rule 12 has
								' Guid G, and the remote list holds G with ElementReference 40, so
								' the uploaded clock points at 40. If either lookup fails, 12 is
								' sent unchanged.
								If localClock.StationRulesReference <> 0 Then
									Dim localStationRule = stationRulesList.Where(Function(stationRule) stationRule.RulesReference = localClock.StationRulesReference).FirstOrDefault()
									If localStationRule IsNot Nothing Then
										Dim remoteStationRule = modifiedStationRules.Where(Function(stationRule) String.Equals(stationRule.Guid, localStationRule.Guid)).FirstOrDefault()
										If remoteStationRule IsNot Nothing Then
											localClock.StationRulesReference = remoteStationRule.ElementReference
										End If
									End If
								End If

								localClock.StationId = remoteStationId

								Dim copyResult = Await RemoteReplication.WriteClockAsync(localClock, Storage.WriteFlags.Guids)

								If copyResult?.Result <> 0 Then
									RaiseLogEvent(String.Format(My.Resources.PlayoutStringResources.SentLocalClock0ToRemoteStationText, localClocks?.ClockName), LogEventLevelEnum.Healthy)
									' Success refreshes the remote clock list after the pass, so
									' pass two and the assignments section can find the uploaded
									' clock's remote reference.
									reReadClockAssignment = True
								Else
									RaiseLogEvent(String.Format(My.Resources.PlayoutStringResources.FailedToSendLocalClock0ToRemoteDatabaseColon1Text, localClocks?.ClockName, copyResult), LogEventLevelEnum.Warning)
								End If
							Else
								RaiseLogEvent(String.Format(My.Resources.PlayoutStringResources.SkippingSendLocalClock0ToRemoteStationAsUserDoesNotHaveSyncWritePermissionText, localClocks?.ClockName), LogEventLevelEnum.Warning)
							End If

						Case ChangeNeededEnum.DownloadRequired
							If Not RemoteReplication.CanDownloadContent Then
								RaiseLogEvent(String.Format(My.Resources.PlayoutStringResources.SkippingDownloadClock0ToLocalStationAsRemoteStationNotLicensedToAllowDownloadsText, localClocks.ClockName), LogEventLevelEnum.Warning)
								Continue For
							End If
							If LocalReplication.MyriadUser IsNot Nothing AndAlso Not LocalReplication.MyriadUser.MyriadPermissions.General.CanEditScheduleClocks Then
								RaiseLogEvent(String.Format(My.Resources.PlayoutStringResources.CurrentUser0DoesNotHavePermissionEditClocksSoCannotDownloadClocksText, LocalReplication.MyriadUser.Name), LogEventLevelEnum.Warning)
								Continue For
							End If

							'download from remote station
							Dim remoteClocksRecord = Await RemoteReplication.ReadClockAsync(modifiedClocksResult.ElementReference, AttrStationId, False)

							If remoteClocksRecord?.Result Is Nothing Then
								Continue For
							End If

							Dim remoteClock = remoteClocksRecord?.Result
							' The downloaded clock takes the existing local ClockReference, so the
							' write updates that local clock.
							remoteClock.ClockReference = clockGuid

							If remoteClock.ClockItems IsNot Nothing Then
								For Each commandItem In remoteClock.ClockItems.Where(Function(clockItem) clockItem.ItemType = MyriadItemTypes.Command).ToList()
									Dim itemReference = commandItem.ItemReference
									commandItem.Information(1) = 0
								Next
							End If

							' This is the reverse mapping. The remote reference is found by
							' ElementReference in modifiedStationRules, its Guid is looked up in
							' stationRulesList, and the local RulesReference replaces it. A rule
							' missing from either list leaves the remote number in place.
							If remoteClock.StationRulesReference <> 0 Then
								Dim remoteStationRule = modifiedStationRules.Where(Function(stationRule) stationRule.ElementReference = remoteClock.StationRulesReference).FirstOrDefault()
								If remoteStationRule IsNot Nothing Then
									Dim localStationRule = stationRulesList.Where(Function(stationRule) String.Equals(stationRule.Guid, remoteStationRule.Guid)).FirstOrDefault()
									If localStationRule IsNot Nothing Then
										remoteClock.StationRulesReference = localStationRule.RulesReference
									End If
								End If
							End If

							remoteClock.StationId = LocalStationId

							Dim downloadResult = Await LocalReplication.WriteClockAsync(remoteClock, Storage.WriteFlags.Guids)
							' A successful download here does not patch clocksList; the local
							' re-read after the pass picks the clock up.
							If downloadResult?.Result <> 0 Then
								RaiseLogEvent(String.Format(My.Resources.PlayoutStringResources.DownloadedClock0FromRemoteStationToLocalDatabaseText, remoteClock?.ElementName), LogEventLevelEnum.Healthy)
								reReadClock = True
							Else
								RaiseLogEvent(String.Format(My.Resources.PlayoutStringResources.FailedToDownloadClock0FromRemoteStationToLocalDatabaseColon1Text, remoteClock?.ElementName, downloadResult), LogEventLevelEnum.Warning)
							End If

					End Select
				Next

				' This refresh gives pass two the clocks as they are now stored locally.
				If reReadClock Then
					reReadClock = False
					RaiseLogEvent(My.Resources.PlayoutStringResources.ReReadingUpdatedClocksFromLocalDatabaseText, LogEventLevelEnum.Healthy)

					Dim localChangedClocks = Await LocalReplication.ReadClockInfosAsync(LocalStationId, True)
					clocksList = localChangedClocks?.Result
				End If

				If reReadClockAssignment Then
					reReadClockAssignment = False
					RaiseLogEvent(My.Resources.PlayoutStringResources.ReReadingUpdatedClocksFromRemoteDatabaseText, LogEventLevelEnum.Healthy)

					Dim taskModifiedClocksAgain = Await RemoteReplication.ReadScheduleItemsModifiedSinceAsync(remoteStationId, IScheduleElement.ScheduleElementType.Clock)
					modifiedClocks = taskModifiedClocksAgain?.Result
				End If

				' Pass two over the remote clocks catches remote-only clocks. They are downloaded
				' unless marked deleted or bit 2 of ReplicationActions is set.
				For Each modifiedClock In modifiedClocks.ToList()
					'check for cancelling
					If ct.IsCancellationRequested Then
						___BRDebug.ExitMethod2(DebugMode.Trivial, "Cancelled")

						Return -1
					End If

					Dim c As ChangeNeededEnum = ChangeNeededEnum.NoChange
					Dim clockGuid = 0
					Dim referenceId = 0

					' clockGuid stays 0 for a remote-only clock, so its download is written with
					' ClockReference 0. For a matched clock it holds the local reference.
					Dim localClockInfo = (From clock In clocksList Where String.Equals(clock.Guid, modifiedClock.Guid)).FirstOrDefault
					If localClockInfo IsNot Nothing Then
						c = GetChangeNeeded(localClockInfo.LastModifiedDateTimeUtc, modifiedClock.LastModifiedUtc)
						clockGuid = localClockInfo.ClockReference
						referenceId = modifiedClock.ElementReference
					ElseIf Not modifiedClock.IsDeleted() AndAlso (ReplicationActions And 2L) = 0 Then
						c = ChangeNeededEnum.DownloadRequired
					End If

					Select Case c
						' UploadRequired arises only from a matched pair, so localClockInfo is not
						' Nothing in this branch.
						Case ChangeNeededEnum.UploadRequired
							If Not RemoteReplication.CanUploadContent Then
								RaiseLogEvent(String.Format(My.Resources.PlayoutStringResources.SkippingSendLocalStationClockToRemoteStationAsRemoteStationNotLicensedToAllowUploadsText, localClockInfo.ClockName), LogEventLevelEnum.Warning)
								Continue For
							End If
							If RemoteReplication.MyriadUser.MyriadPermissions.General.CanSyncWrite Then
								Dim localRecord = Await LocalReplication.ReadClockAsync(localClockInfo.ClockReference, AttrStationId, False)
								Dim localClock = localRecord?.Result
								If localClock Is Nothing Then
									Continue For
								End If

								localClock.ClockReference = referenceId

								If localClock.ClockItems IsNot Nothing Then
									For Each commandItem In localClock.ClockItems.Where(Function(clockItem) clockItem.ItemType = MyriadItemTypes.Command).ToList()
										Dim itemReference = commandItem.ItemReference
										commandItem.Information(1) = 0
									Next
								End If

								If localClock.StationRulesReference <> 0 Then
									Dim localStationRule = stationRulesList.Where(Function(stationRule) stationRule.RulesReference = localClock.StationRulesReference).FirstOrDefault()
									If localStationRule IsNot Nothing Then
										Dim remoteStationRule = modifiedStationRules.Where(Function(stationRule) String.Equals(stationRule.Guid, localStationRule.Guid)).FirstOrDefault()
										If remoteStationRule IsNot Nothing Then
											localClock.StationRulesReference = remoteStationRule.ElementReference
										End If
									End If
								End If

								localClock.StationId = remoteStationId

								Dim copyResult = Await RemoteReplication.WriteClockAsync(localClock, Storage.WriteFlags.Guids)

								If copyResult?.Result <> 0 Then
									RaiseLogEvent(String.Format(My.Resources.PlayoutStringResources.SentNewClock0ToRemoteStationText, localClock?.ClockName), LogEventLevelEnum.Healthy)
									reReadClockAssignment = True
								Else
									RaiseLogEvent(String.Format(My.Resources.PlayoutStringResources.FailedToSendOurClock0ToRemoteDatabaseColon1Text, localClock?.ClockName, copyResult), LogEventLevelEnum.Warning)
								End If
							Else
								RaiseLogEvent(String.Format(My.Resources.PlayoutStringResources.SkippingSendLocalClock0ToRemoteStationAsUserDoesNotHaveSyncWritePermissionText, localClockInfo?.ClockName), LogEventLevelEnum.Warning)
							End If

						Case ChangeNeededEnum.DownloadRequired
							If Not RemoteReplication.CanDownloadContent Then
								RaiseLogEvent(String.Format(My.Resources.PlayoutStringResources.SkippingDownloadClock0ToLocalStationAsRemoteStationNotLicensedToAllowDownloadsText, modifiedClock.ElementReference), LogEventLevelEnum.Warning)
								Continue For
							End If
							If LocalReplication.MyriadUser IsNot Nothing AndAlso Not LocalReplication.MyriadUser.MyriadPermissions.General.CanEditScheduleClocks Then
								RaiseLogEvent(String.Format(My.Resources.PlayoutStringResources.CurrentUser0DoesNotHavePermissionEditClocksSoCannotDownloadClocksText, LocalReplication.MyriadUser.Name), LogEventLevelEnum.Warning)
								Continue For
							End If

							'download from remote station
							Dim remoteClocksRecord = Await RemoteReplication.ReadClockAsync(modifiedClock.ElementReference, AttrStationId, False)

							If remoteClocksRecord?.Result Is Nothing Then
								Continue For
							End If

							Dim remoteClock = remoteClocksRecord.Result
							remoteClock.ClockReference = clockGuid

							If remoteClock.ClockItems IsNot Nothing Then
								For Each commandItem In remoteClock.ClockItems.Where(Function(clockItem) clockItem.ItemType = MyriadItemTypes.Command).ToList()
									Dim itemReference = commandItem.ItemReference
									commandItem.Information(1) = 0
								Next
							End If

							' This uses the same reverse mapping of the station-rules reference as
							' pass one, with the lists as refreshed after the station-rules
							' section.
							If remoteClock.StationRulesReference <> 0 Then
								Dim remoteStationRule = modifiedStationRules.Where(Function(stationRule) stationRule.ElementReference = remoteClock.StationRulesReference).FirstOrDefault()
								If remoteStationRule IsNot Nothing Then
									Dim localStationRule = stationRulesList.Where(Function(stationRule) String.Equals(stationRule.Guid, remoteStationRule.Guid)).FirstOrDefault()
									If localStationRule IsNot Nothing Then
										remoteClock.StationRulesReference = localStationRule.RulesReference
									End If
								End If
							End If

							remoteClock.StationId = LocalStationId

							Dim downloadResult = Await LocalReplication.WriteClockAsync(remoteClock, Storage.WriteFlags.Guids)
							If downloadResult?.Result <> 0 Then
								' The new local reference is stored on the clock, and the clock
								' replaces any same-Guid entry in clocksList, so later iterations
								' see it under its local reference before the re-read below.
								remoteClock.ClockReference = downloadResult.Result
								clocksList.RemoveAll(Function(clockInfo) String.Equals(clockInfo.Guid, remoteClock.Guid))
								clocksList.Add(remoteClock)
								RaiseLogEvent(String.Format(My.Resources.PlayoutStringResources.DownloadedClock0FromRemoteStationToLocalDatabaseText, remoteClock?.ElementName), LogEventLevelEnum.Healthy)
								reReadClock = True
							Else
								RaiseLogEvent(String.Format(My.Resources.PlayoutStringResources.FailedToDownloadClock0FromRemoteStationToLocalDatabaseColon1Text, remoteClock?.ElementName, downloadResult), LogEventLevelEnum.Warning)
							End If

					End Select
				Next

				' This refresh is the clocksList the clock-assignments section maps against. A
				' Nothing result here can make that section's item lookups throw, which its Catch
				' reports as a fatal failure.
				If reReadClock Then
					reReadClock = False
					RaiseLogEvent(My.Resources.PlayoutStringResources.ReReadingUpdatedClocksFromLocalDatabaseText, LogEventLevelEnum.Healthy)

					Dim localChangedClocks = Await LocalReplication.ReadClockInfosAsync(LocalStationId, True)
					clocksList = localChangedClocks?.Result
				End If

				If reReadClockAssignment Then
					reReadClockAssignment = False
					RaiseLogEvent(My.Resources.PlayoutStringResources.ReReadingUpdatedClocksFromRemoteDatabaseText, LogEventLevelEnum.Healthy)

					' The re-fetched remote clock list is what clock assignment items are mapped
					' against below.
					Dim taskModifiedClocksAgain = Await RemoteReplication.ReadScheduleItemsModifiedSinceAsync(remoteStationId, IScheduleElement.ScheduleElementType.Clock)
					modifiedClocks = taskModifiedClocksAgain?.Result
				End If
			Catch exception As Exception
				' As with station rules, a failure in the clocks section is only a warning, and
				' the assignments section still runs.
				RaiseLogEvent(String.Format(My.Resources.PlayoutStringResources.ExceptionWhileProcessingClocksColon0Text, exception.ToString), LogEventLevelEnum.Warning)
			End Try

#End Region

#Region "clock assignments"

			RaiseLogEvent(My.Resources.PlayoutStringResources.CheckingReplicatingClockAssignmentsText, LogEventLevelEnum.Healthy)

			' If the local assignment sets cannot be read, the method aborts with -1 after any
			' station-rule and clock copying has already happened.
			Dim clockAssignmentsRecord = Await LocalReplication.ReadClockAssignmentSetInfosAsync(LocalStationId, True)
			Dim clockAssignmentsList = clockAssignmentsRecord?.Result

			If clockAssignmentsList Is Nothing Then
				RaiseLogEvent(String.Format(My.Resources.PlayoutStringResources.CouldNotReadOurOwnListClockAssignmentsForStation0InLocalDatabaseText, LocalStationId), LogEventLevelEnum.FatalFailure)
				_Metrics.TrackEvent("Exit", Common6.Metrics.GetPropertiesFromPairsArray("reason", "failedToReadLocalClockAssignments"))
				___BRDebug.ExitMethod("Failed to read local ClockAssignments")

				Return -1
			End If
			' Unlike the earlier sections, this Catch returns -1. The Finally logs the method exit
			' on every path out of this block, including the cancellation returns and Return 0.
			Try
				' reReadClockAssignments is set after downloads and refreshes the local list.
				' reReadClock is set after uploads and re-fetches the remote clock-assignment
				' list.
				Dim reReadClockAssignments As Boolean = False
				Dim reReadClock As Boolean = False

				For Each localClocka In clockAssignmentsList.ToList()
					'check for cancelling
					If ct.IsCancellationRequested Then
						___BRDebug.ExitMethod2(DebugMode.Trivial, "Cancelled")

						Return -1
					End If

					Dim c As ChangeNeededEnum = ChangeNeededEnum.NoChange
					Dim setReference = 0
					Dim referenceId = 0

					' Assignment sets are paired by Guid as in the other sections. setReference
					' and referenceId stay 0 when there is no remote match.
					Dim modifiedClockAssignmentsResult = (From clock In modifiedClockAssignments Where String.Equals(clock.Guid, localClocka.Guid)).FirstOrDefault
					If Not modifiedClockAssignmentsResult Is Nothing Then
						c = GetChangeNeeded(localClocka.LastModifiedDateTimeUtc, modifiedClockAssignmentsResult.LastModifiedUtc)
						setReference = localClocka.SetReference
						referenceId = modifiedClockAssignmentsResult.ElementReference
					Else
						If Not localClocka.IsDeleted AndAlso (ReplicationActions And 1L) = 0 Then
							c = ChangeNeededEnum.UploadRequired
						End If
					End If

					Select Case c
						Case ChangeNeededEnum.UploadRequired
							If Not RemoteReplication.CanUploadContent Then
								RaiseLogEvent(String.Format(My.Resources.PlayoutStringResources.SkippingSendLocalStationClockAssignment0ToRemoteStationAsRemoteStationNotLicensedToAllowUploadsText, localClocka.ElementName), LogEventLevelEnum.Warning)
								Continue For
							End If
							If RemoteReplication.MyriadUser.MyriadPermissions.General.CanSyncWrite Then
								'send the updated local clock assignments to the remoteStation
								Dim localRecord = Await LocalReplication.ReadClockAssignmentSetAsync(localClocka.SetReference, LocalStationId)
								Dim localClocka1 = localRecord?.Result
								If localClocka1 Is Nothing Then
									Continue For
								End If

								localClocka1.SetReference = referenceId

								' Each item's clock reference is translated to the remote
								' numbering through the clock's Guid. Example: an item points at
								' local clock 7 with Guid K, and modifiedClocks holds K as
								' ElementReference 31, so the item is sent with 31. If clock 7 is
								' in clocksList but K is absent remotely, the item is sent with 0.
								' If clock 7 is not in clocksList, the item keeps 7.
								For Each clockAssignmentItem In localClocka1.ClockAssignmentItems
									If clockAssignmentItem IsNot Nothing AndAlso clockAssignmentItem.ClockReference <> 0 Then
										Dim localClock = clocksList.Where(Function(clockInfo) clockInfo.ClockReference = clockAssignmentItem.ClockReference).FirstOrDefault()
										If localClock IsNot Nothing Then
											Dim x = modifiedClocks.Where(Function(t) String.Equals(t.Guid, localClock.Guid)).FirstOrDefault()
											clockAssignmentItem.ClockReference = If(x IsNot Nothing, x.ElementReference, 0)
											' ClockInfo holds its own copy of the clock reference,
											' which is kept equal to the item's after each
											' translation.
											clockAssignmentItem.ClockInfo.ClockReference = clockAssignmentItem.ClockReference
										End If
									End If
								Next

								localClocka1.StationId = remoteStationId

								Dim copyResult = Await RemoteReplication.WriteClockAssignmentSetAsync(localClocka1, Storage.WriteFlags.Guids)

								If copyResult?.Result <> 0 Then
									RaiseLogEvent(String.Format(My.Resources.PlayoutStringResources.SentLocalClockAssignment0ToRemoteStationText, localClocka?.ElementName), LogEventLevelEnum.Healthy)
									reReadClock = True
								Else
									' Only this failure message passes FailOrExceptionMessage; the
									' other failure messages pass the whole result object to
									' String.Format.
									RaiseLogEvent(String.Format(My.Resources.PlayoutStringResources.FailedToSendLocalClockAssignment0ToRemoteDatabaseColon1Text, localClocka?.ElementName, copyResult.FailOrExceptionMessage()), LogEventLevelEnum.Warning)
								End If
							Else
								' In this pass a missing CanSyncWrite permission is logged at
								' Healthy level, whereas the other skips are logged as warnings.
								RaiseLogEvent(String.Format(My.Resources.PlayoutStringResources.SkppingSendingLocalClockAssignment0ToRemoteStationText, localClocka?.ElementName), LogEventLevelEnum.Healthy)
							End If

						Case ChangeNeededEnum.DownloadRequired
							If Not RemoteReplication.CanDownloadContent Then
								RaiseLogEvent(String.Format(My.Resources.PlayoutStringResources.SkippingDownloadClockAssignment0ToLocalStationAsRemoteStationNotLicensedToAllowDownloadsText, localClocka.ElementName), LogEventLevelEnum.Warning)
								Continue For
							End If
							If LocalReplication.MyriadUser IsNot Nothing AndAlso Not LocalReplication.MyriadUser.MyriadPermissions.General.CanEditScheduleClocks Then
								RaiseLogEvent(String.Format(My.Resources.PlayoutStringResources.CurrentUser0DoesNotHavePermissionEditClocksSoCannotDownloadClockAssignmentsText, LocalReplication.MyriadUser.Name), LogEventLevelEnum.Warning)
								Continue For
							End If

							'download from remote station
							Dim remoteClockaRecord = Await RemoteReplication.ReadClockAssignmentSetAsync(modifiedClockAssignmentsResult.ElementReference, remoteStationId)
							If remoteClockaRecord?.Result Is Nothing Then
								Continue For
							End If
							Dim remoteClocka = remoteClockaRecord?.Result

							remoteClocka.SetReference = setReference

							' This is the reverse mapping for downloads. The remote clock is found
							' by ElementReference in modifiedClocks, and the local clock with the
							' same Guid supplies the ClockReference. If that remote clock has no
							' local Guid match, the item gets 0. If the reference is absent from
							' modifiedClocks, it is kept as is.
							For Each clockAssignmentItem In remoteClocka.ClockAssignmentItems
								If clockAssignmentItem IsNot Nothing AndAlso clockAssignmentItem.ClockReference <> 0 Then
									Dim remoteClock = modifiedClocks.Where(Function(t) t.ElementReference = clockAssignmentItem.ClockReference).FirstOrDefault()
									If remoteClock IsNot Nothing Then
										Dim x = clocksList.Where(Function(clockInfo) String.Equals(clockInfo.Guid, remoteClock.Guid)).FirstOrDefault()
										clockAssignmentItem.ClockReference = If(x IsNot Nothing, x.ClockReference, 0)
										clockAssignmentItem.ClockInfo.ClockReference = clockAssignmentItem.ClockReference
									End If
								End If
							Next

							remoteClocka.StationId = LocalStationId

							Dim downloadResult = Await LocalReplication.WriteClockAssignmentSetAsync(remoteClocka, Storage.WriteFlags.Guids)
							If downloadResult?.Result <> 0 Then
								RaiseLogEvent(String.Format(My.Resources.PlayoutStringResources.DownloadedClockAssignment0FromRemoteStationToLocalDatabaseText, remoteClocka?.ElementName), LogEventLevelEnum.Healthy)
								' Defaults are compared by Guid here rather than by reference. The
								' call receives remoteClocka.StationId, which was set to
								' LocalStationId above, together with the new local reference.
								If remoteClocka.IsDefault Then
									' clockAssignmentsList is not updated after a download, so
									' this check sees the local default as it was read before this
									' pass.
									Dim localDefaultClocka = clockAssignmentsList.FirstOrDefault(Function(info) info.IsDefault)
									If localDefaultClocka IsNot Nothing AndAlso localDefaultClocka.Guid <> remoteClocka.Guid Then
										Dim setDefaultResult = Await LocalReplication.SetClockAssignmentSetAsDefaultAsync(remoteClocka.StationId, downloadResult.Result)
										Dim setDefault = CommonMethods.IsSuccess(setDefaultResult)
									End If
								End If
								reReadClockAssignments = True
							Else
								RaiseLogEvent(String.Format(My.Resources.PlayoutStringResources.FailedToDownloadClockAssignment0FromRemoteStationToLocalDatabaseColon1Text, remoteClocka?.ElementName, downloadResult), LogEventLevelEnum.Warning)
							End If

					End Select
				Next

				' Refreshing here lets pass two compare against the sets written during pass one.
				If reReadClockAssignments Then
					reReadClockAssignments = False
					RaiseLogEvent(My.Resources.PlayoutStringResources.ReReadingUpdatedClockassignmentsFromLocalDatabaseText, LogEventLevelEnum.Healthy)

					Dim localChangedClockasssignments = Await LocalReplication.ReadClockAssignmentSetInfosAsync(LocalStationId, True)
					clockAssignmentsList = localChangedClockasssignments?.Result
				End If

				If reReadClock Then
					reReadClock = False
					RaiseLogEvent(My.Resources.PlayoutStringResources.ReReadingUpdatedClockassignmentsFromRemoteDatabaseText, LogEventLevelEnum.Healthy)

					Dim taskModifiedClockAssignmentsAgain = Await RemoteReplication.ReadScheduleItemsModifiedSinceAsync(remoteStationId, IScheduleElement.ScheduleElementType.ClockAssignments)
					modifiedClockAssignments = taskModifiedClockAssignmentsAgain?.Result
				End If

				' Pass two over the remote sets catches remote-only sets. They are downloaded with
				' SetReference 0 unless marked deleted or bit 2 of ReplicationActions is set.
				For Each modifiedClockAssignment In modifiedClockAssignments.ToList()
					'check for cancelling
					If ct.IsCancellationRequested Then
						___BRDebug.ExitMethod2(DebugMode.Trivial, "Cancelled")

						Return -1
					End If

					Dim c As ChangeNeededEnum = ChangeNeededEnum.NoChange
					Dim setReference = 0
					Dim referenceId = 0

					Dim localClockAssignment = (From clocka In clockAssignmentsList Where String.Equals(clocka.Guid, modifiedClockAssignment.Guid)).FirstOrDefault
					If localClockAssignment IsNot Nothing Then
						c = GetChangeNeeded(localClockAssignment.LastModifiedDateTimeUtc, modifiedClockAssignment.LastModifiedUtc)
						setReference = localClockAssignment.SetReference
						referenceId = modifiedClockAssignment.ElementReference
					ElseIf Not modifiedClockAssignment.IsDeleted() AndAlso (ReplicationActions And 2L) = 0 Then
						c = ChangeNeededEnum.DownloadRequired
					End If

					Select Case c
						' UploadRequired needs a matched pair, so localClockAssignment is not
						' Nothing in this branch.
						Case ChangeNeededEnum.UploadRequired
							If Not RemoteReplication.CanUploadContent Then
								RaiseLogEvent(String.Format(My.Resources.PlayoutStringResources.SkippingSendLocalStationClockAssignment0ToRemoteStationAsRemoteStationNotLicensedToAllowUploadsText, localClockAssignment.ElementName), LogEventLevelEnum.Warning)
								Continue For
							End If
							If RemoteReplication.MyriadUser.MyriadPermissions.General.CanSyncWrite Then
								Dim localRecord = Await LocalReplication.ReadClockAssignmentSetAsync(localClockAssignment.SetReference, LocalStationId)
								Dim localClocka1 = localRecord?.Result

								If localClocka1 Is Nothing Then
									Continue For
								End If
								localClocka1.SetReference = referenceId

								' Items are translated through clocksList and modifiedClocks
								' exactly as in pass one, including sending 0 when a local clock
								' has no remote Guid match.
								For Each clockAssignmentItem In localClocka1.ClockAssignmentItems
									If clockAssignmentItem IsNot Nothing AndAlso clockAssignmentItem.ClockReference <> 0 Then
										Dim localClock = clocksList.Where(Function(clockInfo) clockInfo.ClockReference = clockAssignmentItem.ClockReference).FirstOrDefault()
										If localClock IsNot Nothing Then
											Dim x = modifiedClocks.Where(Function(t) String.Equals(t.Guid, localClock.Guid)).FirstOrDefault()
											clockAssignmentItem.ClockReference = If(x IsNot Nothing, x.ElementReference, 0)
											clockAssignmentItem.ClockInfo.ClockReference = clockAssignmentItem.ClockReference
										End If
									End If
								Next

								localClocka1.StationId = remoteStationId

								Dim copyResult = Await RemoteReplication.WriteClockAssignmentSetAsync(localClocka1, Storage.WriteFlags.Guids)

								If copyResult?.Result <> 0 Then
									RaiseLogEvent(String.Format(My.Resources.PlayoutStringResources.SentNewClockAssignment0ToRemoteStationText, localClocka1?.ElementName), LogEventLevelEnum.Healthy)
									reReadClock = True
								Else
									RaiseLogEvent(String.Format(My.Resources.PlayoutStringResources.FailedToSendOurClockAssignment0ToRemoteDatabaseColon1Text, localClocka1?.ElementName, copyResult), LogEventLevelEnum.Warning)
								End If
							Else
								RaiseLogEvent(String.Format(My.Resources.PlayoutStringResources.SkippingSendLocalClockAssignment0ToRemoteStationText, localClockAssignment?.ElementName), LogEventLevelEnum.Warning)
							End If

						Case ChangeNeededEnum.DownloadRequired
							If Not RemoteReplication.CanDownloadContent Then
								RaiseLogEvent(String.Format(My.Resources.PlayoutStringResources.SkippingDownloadClockAssignments0ToLocalStationAsRemoteStationNotLicensedToAllowDownloadsText, If(localClockAssignment?.ElementName, modifiedClockAssignment.ElementName)), LogEventLevelEnum.Warning)
								Continue For
							End If
							If LocalReplication.MyriadUser IsNot Nothing AndAlso Not LocalReplication.MyriadUser.MyriadPermissions.General.CanEditScheduleClocks Then
								RaiseLogEvent(String.Format(My.Resources.PlayoutStringResources.CurrentUser0DoesNotHavePermissionEditClocksSoCannotDownloadClockAssignmentsText, LocalReplication.MyriadUser.Name), LogEventLevelEnum.Warning)
								Continue For
							End If

							'download from remote station
							Dim remoteClockaRecord = Await RemoteReplication.ReadClockAssignmentSetAsync(modifiedClockAssignment.ElementReference, remoteStationId)
							If remoteClockaRecord?.Result Is Nothing Then
								Continue For
							End If
							Dim remoteClocka = remoteClockaRecord.Result

							remoteClocka.SetReference = setReference

							' This is the same reverse mapping as pass one, run against clocksList
							' and modifiedClocks as they were left by the clocks section.
							For Each clockAssignmentItem In remoteClocka.ClockAssignmentItems
								If clockAssignmentItem IsNot Nothing AndAlso clockAssignmentItem.ClockReference <> 0 Then
									Dim remoteClock = modifiedClocks.Where(Function(t) t.ElementReference = clockAssignmentItem.ClockReference).FirstOrDefault()
									If remoteClock IsNot Nothing Then
										Dim x = clocksList.Where(Function(clockInfo) String.Equals(clockInfo.Guid, remoteClock.Guid)).FirstOrDefault()
										clockAssignmentItem.ClockReference = If(x IsNot Nothing, x.ClockReference, 0)
										clockAssignmentItem.ClockInfo.ClockReference = clockAssignmentItem.ClockReference
									End If
								End If
							Next

							remoteClocka.StationId = LocalStationId

							Dim downloadResult = Await LocalReplication.WriteClockAssignmentSetAsync(remoteClocka, Storage.WriteFlags.Guids)
							If downloadResult?.Result <> 0 Then
								RaiseLogEvent(String.Format(My.Resources.PlayoutStringResources.DownloadedClockAssignment0FromRemoteStationToLocalDatabaseText, remoteClocka?.ElementName), LogEventLevelEnum.Healthy)
								If remoteClocka.IsDefault Then
									' This check uses clockAssignmentsList as refreshed after pass
									' one, which does not yet include sets downloaded in this
									' pass.
									Dim localDefaultClocka = clockAssignmentsList.FirstOrDefault(Function(info) info.IsDefault)
									If localDefaultClocka IsNot Nothing AndAlso localDefaultClocka.Guid <> remoteClocka.Guid Then
										Dim setDefaultResult = Await LocalReplication.SetClockAssignmentSetAsDefaultAsync(remoteClocka.StationId, downloadResult.Result)
										Dim setDefault = CommonMethods.IsSuccess(setDefaultResult)
									End If
								End If
								reReadClockAssignments = True
							Else
								RaiseLogEvent(String.Format(My.Resources.PlayoutStringResources.FailedToDownloadClockAssignment0FromRemoteStationToLocalDatabaseColon1Text, remoteClocka?.ElementName, downloadResult), LogEventLevelEnum.Warning)
							End If

					End Select
				Next

				If reReadClockAssignments Then
					reReadClockAssignments = False
					RaiseLogEvent(My.Resources.PlayoutStringResources.ReReadingUpdatedClockassignmentsFromLocalDatabaseText, LogEventLevelEnum.Healthy)

					Dim localChangedClockasssignments = Await LocalReplication.ReadClockAssignmentSetInfosAsync(LocalStationId, True)
					clockAssignmentsList = localChangedClockasssignments?.Result
				End If

				If reReadClock Then
					reReadClock = False
					RaiseLogEvent(My.Resources.PlayoutStringResources.ReReadingUpdatedClockassignmentsFromRemoteDatabaseText, LogEventLevelEnum.Healthy)

					Dim taskModifiedClockAssignmentsAgain = Await RemoteReplication.ReadScheduleItemsModifiedSinceAsync(remoteStationId, IScheduleElement.ScheduleElementType.ClockAssignments)
					modifiedClockAssignments = taskModifiedClockAssignmentsAgain?.Result
				End If

				' This is the only path that returns 0; the Finally below still runs and logs the
				' exit.
				Return 0
			Catch exception As Exception
				' Any exception in the assignments section is logged as a fatal failure and ends
				' the method with -1, unlike the warnings logged for the earlier sections.
				RaiseLogEvent(String.Format(My.Resources.PlayoutStringResources.ExceptionWhileProcessingClockassignmentsColonText, exception.ToString), LogEventLevelEnum.FatalFailure)
				Return -1
			Finally
				___BRDebug.ExitMethod2(DebugMode.Trivial, "")
			End Try

#End Region

		End Function

#End Region

	End Class
End Namespace
