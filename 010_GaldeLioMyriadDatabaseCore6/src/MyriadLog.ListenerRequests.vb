' Fills a log item with a listener request read from the remote request service: recent requests
' are grouped by requested media item, the most-requested groups are tried first, and the first
' playable media item is copied into the log item. On success a request note item is inserted just
' before the slot, requesters' messages are copied into notes, and every request in that group is
' reported accepted at the slot's estimated start. Groups whose media is missing or has no length
' are reported rejected. The item is written back once at the end, and only when its flags or
' contents changed.
Imports System.ComponentModel
Imports System.Text
Imports GaldeLio.Common6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadMediaEngineCore6


Partial Public Class MyriadLog
	Implements ILog, INotifyPropertyChanged


	''' <summary>
	''' Returns True when the item already holds a fulfilled or unmatched request or a request was
	''' slotted; otherwise False, usually with a fail message. lockSlotIfNoRequestFound marks the
	''' item unmatched when nothing was placed, so later calls stop at the first check.
	''' updateHourTimings is only passed to the final write.
	''' </summary>
	Public Async Function UpdateItemWithListenerRequestAsync(item As LogItem, lockSlotIfNoRequestFound As Boolean, updateHourTimings As Boolean) As Task(Of BooleanResult)
		___BRDebug.EnterMethod2(DebugMode.Database, $"Request: {item?.ItemSequence}")
		Dim result As BooleanResult = Nothing
		Try

			' A slot that is already settled either way is left untouched and counts as success.
			If item.IsRequestFulfilled OrElse item.IsRequestUnmatched Then
				___BRDebug.ExitMethod2(DebugMode.Database, "Already fulfilled")
				Return New BooleanResult(True)
			End If

			' The key is needed both to read requests and to report their status.
			If String.IsNullOrWhiteSpace(StationInfo?.BRApiKey) Then
				___BRDebug.ExitMethod2(DebugMode.Database, "No API Key")
				Return New BooleanResult(False) With {.FailMessage = My.Resources.DatabaseSettingsResources.ListenerRequestsNeedBRAPIKeyWarningText}
			End If

			Dim wasWriteNeeded = False
			Dim trackEventProperties As New Dictionary(Of String, Double)

			' ReSharper disable once PossibleNullReferenceException
			If item.SchedulerSettings Is Nothing Then
				' Without scheduler settings there is no max age or request id to use, so the slot
				' is locked as unmatched.
				item.IsRequestUnmatched = True
				wasWriteNeeded = True
			Else
				Try
					Dim apiKey = StationInfo?.BRApiKey
					Dim maxRequestAge = item.SchedulerSettings.RequestMaxAge
					' A zero or negative age falls back to the station default; with two hours at
					' 14:00 UTC, only requests created since 12:00 UTC are read.
					If maxRequestAge <= TimeSpan.Zero Then
						maxRequestAge = StationSettings.LogEditing.DefaultListenerMaxRequestAge
					End If
					Dim minimumCreatedAt As DateTime = DateTime.UtcNow.Subtract(maxRequestAge)
					Dim allRequests = Await BroadcastDotRadioListenerRequest.ReadAllRequestsAsync(apiKey, minimumCreatedAt)
					' ReSharper disable once PossibleNullReferenceException
					If allRequests Is Nothing OrElse allRequests.Result?.body?.requests Is Nothing OrElse allRequests.Result.body.requests.Count = 0 Then
						' The result is False either way, carrying the read's own failure message
						' when one was reported.
						If lockSlotIfNoRequestFound Then
							item.IsRequestUnmatched = True
							wasWriteNeeded = True
						End If
						If allRequests IsNot Nothing AndAlso allRequests.FailOrExceptionMessage > "" Then
							result = New BooleanResult(allRequests)
						Else
							result = New BooleanResult With {.FailMessage = "There are no Listener Requests available for this log position"}
						End If
					Else
						trackEventProperties("totalNumberOfRequests") = allRequests.Result.body.requests.Count

						Dim rejectedRequests As Integer = 0

						' Order them by favouring requests with the highest vote count and oldest created at
						' ReSharper disable once PossibleNullReferenceException
						Dim groupedRequestsRaw = allRequests.Result.body.requests.GroupBy(Function(r) r.localReference).ToDictionary(Function(g) g.Key, Function(g) g.ToList())
						' A group of three requests is tried before a group of two; between equal
						' counts, the group with the earliest request wins.
						Dim groupedRequests = groupedRequestsRaw.OrderByDescending(Function(g) g.Value.Count).ThenBy(Function(g) g.Value.Min(Function(r) r.createdAt)).ToList()

						For Each childListenerRequest In groupedRequests
							If Not childListenerRequest.Value.HasItems Then
								Continue For

							End If

							Dim mediaItemId = childListenerRequest.Key

							' The group key is used as the media item ID.
							Dim songMediaItem = (Await MyriadDatabase.MediaBasic.ReadItemAsync(mediaItemId, StationId, AttributesStationId, MediaItemAdditionalInfoEnum.ProductionEpisodes, MediaItemExtraInfoEnum.None, True))?.Result
							If songMediaItem Is Nothing OrElse Not songMediaItem.HasLength Then
								' Reject all requests for these items
								For Each request In childListenerRequest.Value
									rejectedRequests += 1
									' Each request is counted and reported rejected, then the next
									' group is tried.
									Await BroadcastDotRadioListenerRequest.SetRequestStatusAsync(apiKey, request.id, Nothing, BroadcastDotRadioListenerRequest.RequestStatusEnum.PlayoutRejected)
								Next
								Continue For
							End If


							Dim tasks As New List(Of Task)
							Dim anyChangeMade As Boolean = False

							If StationSettings.LogEditing.UseListenerRequestSongSeparation Then
								tasks.Add(Task.Run(Async Function() As Task(Of Boolean)
													   Return False
												   End Function))

							End If

							If StationSettings.LogEditing.UseListenerRequestArtistSeparation AndAlso songMediaItem.Artists.Count > 0 AndAlso songMediaItem.Artists.FirstOrDefault.ArtistId > 0 Then
								For Each artist In songMediaItem.Artists
									tasks.Add(Task.Run(Async Function() As Task(Of Boolean)
														   Return False
													   End Function))
								Next

							End If
							' All separation tasks must finish before deciding whether to skip
							' this group.
							If tasks.Any Then
								Await Task.WhenAll(tasks)
							End If

							' At this point if any separation method was used and it is now all reset we know to drop it and move on
							If anyChangeMade Then
								Continue For
							End If


							' There is no legal position yet found for this request, so we fall back to slotting in the item where we can
							Select Case item.ItemType
								Case MyriadItemTypes.Song, MyriadItemTypes.Jingle, MyriadItemTypes.Advert, MyriadItemTypes.ListenerRequest
									' Attribute slots 1 to 4 are cleared for these item types so
									' values from the slot's previous content don't survive the
									' fill.
									For attributeType As AttributeTypeInfo.AttributesTypeEnum = AttributeTypeInfo.AttributesTypeEnum.Attribute1 To AttributeTypeInfo.AttributesTypeEnum.Attribute4
										Dim attributeIndex As Integer = 1 + attributeType
										item.Information(attributeIndex) = 0
										item.InformationString(attributeIndex) = ""
									Next
							End Select
							' When the fill fails, the loop moves on to the next group.
							If FillLogItemFromMediaItem(item, songMediaItem, CType(item.ItemType, MediaItemTypes), FillLogItemChainTypeEnum.LeaveIntact, MyriadDatabase, StationId, AttributesStationId) Then
								item.IsRequestFulfilled = True
								' Set the request ID on this log item
								item.SchedulerSettings.BRRequestId = childListenerRequest.Value(0).id

								' ReSharper disable once PossibleNullReferenceException
								Dim allRequestsText = String.Join(", ", childListenerRequest.Value.Select(Function(r) r.requestorName).Where(Function(n) Not String.IsNullOrWhiteSpace(n)).Distinct())
								' The note item takes a sequence just before the slot and shares
								' its start time and status; its fulfilled flag makes the first
								' check skip it.
								Dim lookItemText = New LogItem With {.ItemType = MyriadItemTypes.LogNote, .ItemSequence = GetInsertSequenceBefore(item.ItemSequence, False, False), .EstimatedStartDateTimeUtc = item.EstimatedStartDateTimeUtc, .ItemStatus = item.ItemStatus, .ItemTitle = $"Song Request: {allRequestsText}", .IsRequestPosition = True, .IsRequestFulfilled = True}
								Dim requestMessageBuilder As New StringBuilder("")
								For Each request In childListenerRequest.Value
									If request.requestorName > "" OrElse request.requestMessage > "" Then
										' Only requests with a name or message contribute, and the
										' same text is added to both the note item and the slot.
										requestMessageBuilder.AppendFormat("Requested by '{0}' with the message:" & vbNewLine & vbNewLine & """{1}""", request.requestorName, request.requestMessage)
										requestMessageBuilder.AppendLine()
									End If
								Next
								If requestMessageBuilder.Length > 0 Then
									lookItemText.Notes.Add(New ItemNote(requestMessageBuilder.ToString, NoteType.NotesTypeEnum.CalendarNote))
									item.Notes.Add(New ItemNote(requestMessageBuilder.ToString, NoteType.NotesTypeEnum.CalendarNote))
								End If
								' The note item is written immediately, while the slot itself is
								' written at the end.
								WriteNewItem(lookItemText, False, False, True)

								result = New BooleanResult(True)
								wasWriteNeeded = True

								' Mark all children as accepted
								For Each request In childListenerRequest.Value
									Await BroadcastDotRadioListenerRequest.SetRequestStatusAsync(apiKey, request.id, item.EstimatedStartDateTimeUtc, BroadcastDotRadioListenerRequest.RequestStatusEnum.Accepted)
								Next

								' Only the first group that fills the slot is used; later groups
								' are left unchanged.
								Exit For
							End If


						Next


						trackEventProperties("numberOfRejectedRequests") = rejectedRequests

						If CommonMethods.IsSuccess(result) Then
							trackEventProperties("success") = 1
						Else
							trackEventProperties("success") = 0
						End If
						' Records the request total, rejections and success flag for this attempt.
						_MyriadDatabase.MetricsWatcher.TrackEvent("UpdateItemWithListenerRequest", Nothing, trackEventProperties)

						' Requests existed but none could be placed, so the slot is locked only if
						' the caller asked.
						If Not item.IsRequestFulfilled AndAlso lockSlotIfNoRequestFound Then
							item.IsRequestUnmatched = True
							wasWriteNeeded = True
						End If

					End If
				Catch ex As Exception
					Dim errorMessage = ___BRDebug.ReportError("processing the B.R Request data {0}", ex, True, True)
					' Any failure while handling request data marks the slot unmatched and returns
					' the error.
					item.IsRequestUnmatched = True
					result = New BooleanResult(errorMessage, ex)

				End Try
			End If
			If wasWriteNeeded Then
				WriteItem(item, updateHourTimings, True)
			End If

			___BRDebug.ExitMethod2(DebugMode.Database, $"WriteNeeded {wasWriteNeeded}")
			' Reached when groups existed but none filled the slot and none produced a result.
			If result Is Nothing Then
				result = New BooleanResult(False)
			End If

			Return result
		Catch ex As Exception
			' Failures outside the request handling, such as the final write, are reported and
			' returned as a failed result.
			Dim errorMessage = ___BRDebug.ReportError("trying to update a log item with a listener request", ex, True, True)
			___BRDebug.ExitMethod2(DebugMode.Database, "Failed")
			Return New BooleanResult(errorMessage, ex)
		End Try
	End Function

End Class
