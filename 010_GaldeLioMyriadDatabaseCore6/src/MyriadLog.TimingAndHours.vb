Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports System.Threading
Imports GaldeLio.Common6
Imports GaldeLio.IlmClient
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadMediaEngineCore6.MediaEngCoreShared
Imports GaldeLio.MyriadPublicData.Core

Partial Public Class MyriadLog
	Implements ILog
	Implements INotifyPropertyChanged

	'Attributes station (maybe slightly different to station, but mainly same)


	''' <summary>
	''' Works out how a sweeper overlaps the next item. Returns Nothing when either timing is
	''' missing, and the previous item's extro length is not read.
	''' </summary>
	Public Shared Function GetSweeperImpact(previousItemExtroLength As TimeSpan, nextItem As LogItemTiming.MediaItemTimingClass, sweeperItem As LogItemTiming.MediaItemTimingClass) As GetSweeperImpactResult
		Dim result As GetSweeperImpactResult

		If nextItem Is Nothing Or sweeperItem Is Nothing Then Return Nothing

		Dim introItemDoesntStart = False 'Set to true if intro part isn't started with a fade, or is in a DJ media range
		' An intro beginning at or before MediaStart, with a positive length, counts as already
		' playing when the item starts.
		If nextItem.IntroStart <= nextItem.MediaStart And nextItem.GetIntroLength > TimeSpan.Zero Then introItemDoesntStart = True

		' VB "Or" evaluates both sides. PlayDry happens when the next intro does start and either
		' the sweeper has an intro past its start or it is longer than the next intro.
		If introItemDoesntStart = False And (sweeperItem.IntroEnd > Max(sweeperItem.MediaStart, TimeSpan.Zero) Or
																				sweeperItem.GetMainLength > nextItem.GetIntroLength) Then
			'Wierd one - the sweeper changes between
			result = New GetSweeperImpactResult(GetSweeperImpactResult.SweeperStyleEnum.PlayDry, sweeperItem.GetMainLength, TimeSpan.Zero)
		Else
			If sweeperItem.IntroEnd > Max(sweeperItem.MediaStart, TimeSpan.Zero) Then

				'The normal type that goes half way in - sweeper intro should start play in the item extro
				'Get the extro length that we want to play:
				Dim ExtroLengthToUse = sweeperItem.ExtroStart - sweeperItem.IntroEnd
				' Worked example: sweeper IntroEnd 2s and ExtroStart 5s give ExtroLengthToUse 3s.
				' A next intro of 8s is longer, so the sweeper starts 2s in with a 3s overlap. In
				' the other case, a 6s sweeper and a next intro from 0s to 4s give a 2s offset and
				' a 4s overlap.
				If nextItem.GetIntroLength > ExtroLengthToUse Then
					'The item is long enough
					result = New GetSweeperImpactResult(GetSweeperImpactResult.SweeperStyleEnum.StartBeforeItem,
																							sweeperItem.IntroEnd - sweeperItem.MediaStart,
																							ExtroLengthToUse)
				Else
					'Have to start it mid way through the sweeper intro
					result = New GetSweeperImpactResult(GetSweeperImpactResult.SweeperStyleEnum.StartBeforeItem,
																							sweeperItem.GetMainLength - (nextItem.IntroEnd - nextItem.MediaStart),
																							nextItem.GetIntroLength)
				End If
			Else
				'Start the sweeper mid way through
				If nextItem.GetIntroLength > sweeperItem.GetMainLength Then
					result = New GetSweeperImpactResult(GetSweeperImpactResult.SweeperStyleEnum.StartAfterItem,
																						 TimeSpan.Zero,
																							sweeperItem.GetMainLength)
				Else
					'Start it before the item
					result = New GetSweeperImpactResult(GetSweeperImpactResult.SweeperStyleEnum.StartBeforeItem,
																							sweeperItem.GetMainLength - (nextItem.IntroEnd - nextItem.MediaStart),
																							nextItem.GetIntroLength)
				End If
			End If
		End If

		Return result
	End Function

	''' <summary>
	''' Writes just actions, length and estimated start Time
	''' </summary>
	''' <param name="params"></param>
	''' <param name="silentmode"></param>
	''' <returns></returns>
	Public Function WriteItemTimingChanges(ByVal params As ILog.WriteLogItemTimingChangesStruct, silentmode As Boolean) As Boolean
		'Much more likely to get a DBLocked Error with all the retries and stuff, but hopefully better saving main item stuff. (EG new values for estimated start etc)
		Dim sMethodName As String = $"(StationId:{_StationId})"
		___BRDebug.EnterMethod(sMethodName)
		Dim debugtxt As String

		' An empty or missing list returns before the semaphore is taken.
		If params.Items Is Nothing OrElse params.Items.Count = 0 Then
			sMethodName = $"(StationId:{_StationId}) No items to write"
			___BRDebug.ExitMethod(sMethodName)
			Return False
		End If


		' The wait is capped at 5 seconds and returns False without writing. Release in the
		' Finally below is reached only after a successful wait, so the count stays balanced.
		If _WritingItemStatusSemaphoreSlim.Wait(5000) = False Then
			sMethodName = $"(StationId:{_StationId}) Couldn't get WriteItemStatus Semaphore"
			___BRDebug.ExitMethod(sMethodName)
			Return False
		End If
		Try
			debugtxt = "Getting DB Connection to update Log entries"
			___BRDebug.Append(debugtxt)
			Using cn As SqlConnection = _MyriadDatabase.GetNewDbConnection(False)

				Try
					' One timestamp is shared by every row in this batch.
					Dim nowtime As DateTime = Date.UtcNow   'This should be laid down in the database as whether or not something is still active. Database will convert to GETDATE() if previous is false and new is true.

					' Columns are matched to dbo.LogTimingUpdateType_v2 by position, so this order
					' and these types must follow the table type. Lengths go over as seconds, for
					' example 3 minutes 25.5 seconds becomes 205.5.
					Dim dt As New DataTable
					With dt.Columns
						.Add("Reference", GetType(Integer))
						.Add("ItemStatus", GetType(Integer))
						.Add("ActualLength", GetType(Double))
						.Add("SpecificLength", GetType(Double))
						.Add("EstimatedStartDateUtc", GetType(DateTime))
						.Add("LastEditLocationId", GetType(Integer))
						.Add("LastModifiedDateUtc", GetType(DateTime))
					End With

					' Only SaveNeeded items become rows. If none are, an empty table is still sent
					' to the procedure.
					For Each it As LogItemTiming In params.Items
						If it.SaveStatus = LogItemTiming.SaveStatusEnum.SaveNeeded Then
							dt.Rows.Add(it.ItemSequence.Reference, it.ItemStatus, it.ActualLength.TotalSeconds,
								If(it.SpecificLength.HasValue = True, it.SpecificLength.Value.TotalSeconds, DBNull.Value),
								it.EstimatedStartDateTimeUtc, _MyriadDatabase.LocationId, nowtime)
						End If
					Next

					'use stored procedures:
					Dim storedProcName = "dbo.spUpdateTiming_" & _TableName & "_v2"

					' Each log table has its own procedure, whose name is built from the table
					' name.
					Using cm As New SqlCommand(storedProcName, cn)
						cm.CommandType = CommandType.StoredProcedure

						Dim param1 As SqlParameter = cm.Parameters.AddWithValue("@Updates", dt)

						param1.SqlDbType = SqlDbType.Structured
						param1.TypeName = "dbo.LogTimingUpdateType_v2"

						' Add Return Value parameter. 
						Dim returnParameter As SqlParameter = New SqlParameter("@ReturnVal", SqlDbType.Int)
						returnParameter.Direction = ParameterDirection.ReturnValue
						cm.Parameters.Add(returnParameter)

						Try
							cm.ExecuteNonQuery()
							Dim returnValue As Int32 = Convert.ToInt32(returnParameter.Value)
							sMethodName = $"[{param1.TypeName}] Rows updated: {returnValue}"
							___BRDebug.Append(sMethodName, DebugMode.Verbose, DebugIndent.None)
							' Items are marked SaveSuccess and announced only after the procedure
							' call returns without error. If it throws, they stay SaveNeeded and
							' can be written again. The returned row count is only logged.
							For Each it As LogItemTiming In params.Items
								If it.SaveStatus = LogItemTiming.SaveStatusEnum.SaveNeeded Then
									it.SaveStatus = LogItemTiming.SaveStatusEnum.SaveSuccess
									RaiseEvent ItemChangedEvent(Me, New ILog.LogItemChangedEventArgs(it.ItemSequence, ILog.ItemChangeTypeEnum.StartTimeUpdated, it.EstimatedStartDateTimeUtc, it.ItemStatus))
								End If
							Next

						Catch ex As Exception
							___BRDebug.ReportError("Stored procedure update for LogItems failed", ex, True, False)
							Return False
						End Try

					End Using

					If params.WriteOverallHourDuration = True Then
						sMethodName = $"(StationId{_StationId}) Writing OverallHourDuration"
						___BRDebug.Append(sMethodName, DebugMode.Verbose, DebugIndent.None)
						'We have to write the overall_hour_duration. Do this first:
						Dim HourStartItem = params.HourStartSequence.Reference
						' A Reference of 0 means the hour start row is not known yet, so it is
						' looked up before the update.
						If HourStartItem = 0 Then
							'We don't have it - look it up.
							HourStartItem = ReadItemReference(params.HourStartSequence)
						End If

						'NOTE - THIS IS SLIGHTLY SHORT-CIRCUITED - IT'S NOT EFFICIENT - IT DOESN'T KEEP THE EXISTING CACHE.
						Dim cmdtext = $"UPDATE [{_TableName.Replace("]", "]]")}] SET ActualLength = @ActualLength, EstimatedStartDateUtc = @EstimatedStartDateUtc,LastModifiedDateUtc=GETUTCDATE() WHERE [Reference]=@Reference;"

						' The table name is bracket-quoted with "]" doubled, and all values go in
						' as parameters.
						Using cm As New SqlCommand(cmdtext, cn)

							cm.Parameters.Add("@Reference", SqlDbType.Int).Value = HourStartItem
							cm.Parameters.Add("@EstimatedStartDateUtc", SqlDbType.DateTime2).Value = params.HourBaseStartDateTime

							cm.Parameters.Add("@ActualLength", SqlDbType.Float).Value = params.OverallHourDuration.TotalSeconds

							Try
								Dim retVal As Integer = DatabaseMethods.ExecuteNonQueryRetry(cm, 5, 250)
								' A zero count means no row had that Reference. No event is
								' raised, but the method still goes on to report success.
								If retVal > 0 Then
									Dim seq As New LogItemSequence(LogItemSequence.GetSequenceBaseFromUtcDateTime(params.HourBaseStartDateTime), 0, HourStartItem)
									RaiseEvent ItemChangedEvent(Me, New ILog.LogItemChangedEventArgs(seq, ILog.ItemChangeTypeEnum.LengthUpdated, params.OverallHourDuration))
								End If
							Catch ex As Exception
								___BRDebug.ReportError(String.Format(My.Resources.DatabaseResources.WritingUpdatedHourDurationsForHour0ToLogText, params.HourBaseStartDateTime.ToLocalTime), ex, True, False)
								cn.Close()
								sMethodName = $"(StationId{_StationId}) Failed - Error updating the Hour Start marker"
								___BRDebug.ExitMethod(sMethodName)
								Return False
							End Try

						End Using
					Else
						'Update the "last modified date" on the Hour - as the items have changed.
						SetHourLastModifiedAsync(params.HourStartSequence.SequenceBase, Date.UtcNow)

					End If

					cn.Close()
					' The start and end of the changed range are the same hour.
					TriggerHoursChangedEvent(New ILog.LogHoursChangedEventArgs(params.HourBaseStartDateTime, params.HourBaseStartDateTime, ILog.HoursChangeTypeEnum.BulkTimingUpdate))

					sMethodName = $"(StationId{_StationId}) Success"
					___BRDebug.ExitMethod(sMethodName)
					Return True
				Catch ex As Exception
					' This can run after the item rows were already saved and marked SaveSuccess,
					' for example when the hour start update fails, so False does not mean nothing
					' was written.
					cn.Close()
					___BRDebug.ReportError(String.Format(My.Resources.DatabaseResources.GettingCommandObjectToUpdateTimingsForHour0Text, params.HourBaseStartDateTime.ToLocalTime.ToString), ex, False, False)
					sMethodName = $"(StationId{_StationId}) Failed to get command Object"
					___BRDebug.ExitMethod(sMethodName)
					Return False
				End Try
			End Using
		Catch ex As Exception
			___BRDebug.ReportError(String.Format(My.Resources.DatabaseResources.OpeningConnectionToDatabaseToUpdateStartTimesForHour0Text, params.HourBaseStartDateTime.ToLocalTime.ToString), ex, True, False)
			sMethodName = $"(StationId:{_StationId}) Failed to get connection"
			___BRDebug.ExitMethod(sMethodName)
			Return False
		Finally
			' This runs on every return after the wait succeeded, including the early returns in
			' the inner blocks.
			_WritingItemStatusSemaphoreSlim.Release()
		End Try
	End Function

	Public Function FillExistingLogItemFromMediaItem(item As LogItem, mediaItem As MediaItem, chainType As FillLogItemChainTypeEnum) As Boolean

		If item Is Nothing OrElse mediaItem Is Nothing Then Return False
		' Uses the media item's own type, not a range-mapped one.
		Return MyriadLog.FillLogItemFromMediaItem(item, mediaItem, mediaItem.ItemType, chainType, Me.MyriadDatabase, _StationId, _AttributesStationId)
	End Function

	Public Function GetNewLogItemFromMediaItem(mediaItem As MediaItem) As LogItem Implements ILog.GetNewLogItemFromMediaItem
		Return GetNewLogItemFromMediaItem(mediaItem, Nothing)
	End Function

	Public Function GetNewLogItemFromMediaItem(mediaItem As MediaItem, mediaRanges As List(Of MediaRange)) As LogItem
		If mediaItem Is Nothing Then Return Nothing

		'Read the item type with ranges:
		Dim itemTypeResult As MyriadMedia.ReadItemTypeResult = _MyriadDatabase.Media.ReadItemTypeByMediaItem(mediaItem, MyriadMedia.ItemSourceFlags.Ranges, mediaRanges)

		If itemTypeResult.ItemSource = MyriadMedia.ItemSourceFlags.MediaItemType Then
			' We're using the media item type and not MediaRanges logic
			' Easy then, we can fill the log item straight from the media item.
			Dim newLogItem As New LogItem

			' A sweeper result forces the Sweep chain type whatever the station settings say.
			If FillLogItemFromMediaItem(newLogItem, mediaItem, itemTypeResult.ItemType,
																	If(itemTypeResult.IsSweeper = True, FillLogItemChainTypeEnum.ForceToSweeper, FillLogItemChainTypeEnum.ReadFromHourOrStation),
																	Me.MyriadDatabase, _StationId, _AttributesStationId) = True Then
				Return newLogItem
			Else
				Return Nothing
			End If
		Else
			'Media Ranges were used:

			Dim MyItemType As MediaItemTypes = itemTypeResult.ItemType 'This is the mapped item type, after checking for ranges.

			'Need to get the appropriate item type fields as PER the media item type range, but not the media item type
			' This will enable us to build specific log item types....
			Dim newLogItem As New LogItem
			If FillLogItemFromMediaItem(newLogItem, mediaItem, itemTypeResult.ItemType,
																	If(itemTypeResult.IsSweeper = True, FillLogItemChainTypeEnum.ForceToSweeper, FillLogItemChainTypeEnum.ReadFromHourOrStation),
																	Me.MyriadDatabase, _StationId, _AttributesStationId) = True Then
				Return newLogItem
			Else
				Return Nothing
			End If
		End If

	End Function

	Public Function GetNewLogItemFromMediaId(mediaId As Integer) As LogItem
		' 0 is treated as no media.
		If mediaId = 0 Then Return Nothing

		'Media information - attributes etc, and notes. (just basic artist info) No ratings or color stuff
		Dim readMediaItem = _MyriadDatabase.Media.ReadItem(mediaId, _StationId, _AttributesStationId,
							(MediaItemAdditionalInfoEnum.Attributes _
							Or MediaItemAdditionalInfoEnum.Notes _
							Or MediaItemAdditionalInfoEnum.Artists), MediaItemExtraInfoEnum.None, True, True)

		Return GetNewLogItemFromMediaItem(readMediaItem)
	End Function

	Public Shared Function FillLogItemFromMediaItem _
				(logItem As LogItem, mediaItem As MediaItem, itemType As MediaItemTypes, chainType As FillLogItemChainTypeEnum, databaseBasic As MyriadDatabaseBase, stationId As Integer, attributesStationId As Integer) As Boolean
		If mediaItem Is Nothing Then Return False

		If logItem Is Nothing Then logItem = New LogItem
		With logItem
			.MediaItem = mediaItem
			.InformationLevel = .InformationLevel Or LogItemAdditionalInfoEnum.ExtraTimings

			'Things to copy over:
			'Title
			'Artist
			'Length
			If logItem.IsVoiceLinkPlaceholder = False Then
				If IsMyriadTypeMediaItem(itemType, False) = True Then
					.ItemType = GetMyriadItemTypeFromMediaItem(mediaItem)
				Else
					.ItemType = itemType
				End If
				.ItemStatus = LogItemStatusEnum.Good
			End If
			.MediaId = mediaItem.MediaId
			' Both lengths run up to the start of the extro, not the full media length.
			.ActualLength = mediaItem.Extro.Start

			.ReferenceLength = mediaItem.Extro.Start

			'Unless a VoiceLink placeholder, Get the ItemTitle from DisplayAs if it's different... (Rather than the media item's ItemTitle)
			Select Case chainType
				Case FillLogItemChainTypeEnum.ForceToSweeper
					.ChainType = LogItemChainTypeEnum.Sweep
				Case FillLogItemChainTypeEnum.ReadFromHourOrStation
					If mediaItem.ItemType = MediaItemTypes.Sweep Then
						.ChainType = LogItemChainTypeEnum.Sweep
					Else
						' With no database the item chains Auto. If the settings can't be read,
						' the existing ChainType is left unchanged.
						If databaseBasic IsNot Nothing Then
							Dim settings = databaseBasic.GetStationSettings(stationId, True)
							If settings IsNot Nothing Then
								' IIf returns Object, so the chosen enum is converted back with
								' CInt.
								.ChainType = CInt(IIf(settings.LogEditing.NewItemsStopAtEnd, LogItemChainTypeEnum.Stop, LogItemChainTypeEnum.Auto))
							End If
						Else
							.ChainType = LogItemChainTypeEnum.Auto
						End If
					End If
			End Select

			'Title - get all display bys
			If logItem.IsVoiceLinkPlaceholder = False Then
				' VB treats Nothing as "" here, so a missing DisplayAs falls back to ItemTitle.
				If mediaItem.DisplayAs > "" Then
					logItem.ItemTitle = mediaItem.DisplayAs
				Else
					logItem.ItemTitle = mediaItem.ItemTitle
				End If
				logItem.ItemTitleId = mediaItem.ItemTitleId
			End If

			' Artists are always rebuilt, even for placeholders. DisplayBy replaces the name but
			' keeps the first artist's id, or 0 when there is none.
			.Artists.Clear()
			If mediaItem.DisplayBy > "" Then
				Dim aif As ArtistInfo = mediaItem.Artists.FirstOrDefault
				If aif Is Nothing Then
					.AddArtist(0, mediaItem.DisplayBy)
				Else
					.AddArtist(aif.ArtistId, mediaItem.DisplayBy)
				End If
			Else
				For Each a In mediaItem.Artists
					.AddArtist(New ArtistInfo(a))
				Next
			End If
			If logItem.IsVoiceLinkPlaceholder = False Then
				If mediaItem.Notes IsNot Nothing Then
					For Each nt In mediaItem.Notes
						' The Notes collection is created only once there is at least one note to
						' add.
						If .Notes Is Nothing Then .Notes = New ObservableCollection(Of ItemNote)
						.Notes.Add(New ItemNote(nt.Notes, nt.NoteType))
						'Ad hoc code to also allow editing of the portion info for advertisements - this info is linked by the title, so just easier to do here
						If .ItemType = MyriadItemTypes.Advertisement AndAlso nt.NoteType = ItemNoteTypesEnum.PortionNumber Then
							' The advert portion number is kept in InformationString(1) so it can
							' be edited with the item.
							.InformationString(1) = nt.Notes
							.ItemReference = "pritatro"
						End If
					Next
					If .Notes IsNot Nothing AndAlso .Notes.Count > 0 Then .InformationLevel = .InformationLevel Or LogItemAdditionalInfoEnum.Notes Or LogItemAdditionalInfoEnum.AlwaysShowNotes
				End If
			End If

			'Attributes:
			If databaseBasic IsNot Nothing Then
				Select Case .ItemType
					'Get the Attributes:
					Case MyriadItemTypes.Music, MyriadItemTypes.AdHoc, MyriadItemTypes.Jingle, MyriadItemTypes.Sweep
						' Index is 1 plus the enum value. Existing positive values are kept, and
						' only empty or non-positive ones are read from the media item.
						For attribEnum As AttributeTypeInfo.AttributesTypeEnum = AttributeTypeInfo.AttributesTypeEnum.Attribute1 To AttributeTypeInfo.AttributesTypeEnum.Attribute4
							Dim i As Integer = 1 + attribEnum
							If .Information(i) <= 0 Then .Information(i) = mediaItem.GetFirstAttribute(attributesStationId, attribEnum)
							' A description is looked up only for a non-zero attribute, and stays
							' unchanged if the station has none for it.
							If .Information(i) <> 0 Then
								Dim attrib = databaseBasic.GetStationAttribute(attributesStationId, .ItemType, attribEnum, CInt(.Information(i)))
								If attrib IsNot Nothing Then
									.InformationString(i) = attrib.Description
								End If
							End If
						Next

				End Select
			End If
		End With
		Return True
	End Function

	''' <summary>
	''' Add an automatically generated empty Hour
	''' </summary>
	''' <param name="baseDate">The hour to add - rounded off to hour level</param>
	''' <param name="silentMode">Don't display any messageboxes etc.</param>
	''' <returns></returns>
	''' <remarks>Generally used by the CC or to force an empty Hour to be inserted, just so that the CC can read it.
	''' </remarks>
	Public Function AddEmptyHour(baseDate As DateTime, silentMode As Boolean) As Boolean
		'Ensure it's on a approriate date basis:
		baseDate = baseDate.Date.AddHours(baseDate.Hour)

		' baseDate is now truncated to the hour, for example 14:37:12 becomes 14:00:00.
		Dim hrstart As New ILog.HourStartItem
		hrstart.SequenceBase = LogItemSequence.GetSequenceBaseFromUtcDateTime(baseDate)
		' ToUniversalTime leaves a Utc value unchanged and converts Local and Unspecified values
		' as local time.
		hrstart.HourStartDateTimeUtc = baseDate.ToUniversalTime

		hrstart.ShowName = My.Resources.DatabaseResources.AutomaticallyGeneratedHourText
		'Set a QaeMode to QaeLiveAssist (as per our standard operators)
		hrstart.HourMode = DbCoreShared.QaeModeEnum.LiveAssist

		Return AddEmptyHour(hrstart, silentMode)
	End Function

	''' <summary>
	''' Add an empty Hour, from a Given Hour
	''' </summary>
	''' <param name="hourStartLogItem"></param>
	''' <param name="silentMode"></param>
	''' <returns></returns>
	Public Function AddEmptyHour(ByVal hourStartLogItem As ILog.HourStartItem, silentMode As Boolean) As Boolean
		___BRDebug.EnterMethod()
		Dim sMethodName As String

		If hourStartLogItem Is Nothing Then
			sMethodName = "No hourstart Item"
			___BRDebug.ExitMethod(sMethodName)
			Return False
		End If

		sMethodName = hourStartLogItem.ToString
		___BRDebug.Append(sMethodName, DebugMode.Normal, DebugIndent.None)

		Dim li = New LogItems()
		' The new hour holds only its hour start item.
		li.Add(hourStartLogItem.GetAsLogItem(Of LogItem))

		' Timing is updated and the add is recorded in the history, with empty notes.
		If AddHour(hourStartLogItem.HourStartDateTimeUtc, li, True, "", True, silentMode) = True Then
			sMethodName = "Successfully added"
			___BRDebug.ExitMethod(sMethodName)
			Return True
		Else
			sMethodName = "Failed to add hour"
			___BRDebug.ExitMethod(sMethodName)
			Return False
		End If
	End Function

	''' <summary>
	''' Add an Hour, directly from LogItems from another table.
	''' </summary>
	''' <param name="hourDateTimeUtc">The UTC time of the HourStart for this hour within the SchedulingEngine</param>
	''' <param name="logItems">A existing range of LogItems from a different hour to add</param>
	''' <param name="updateTiming">Force a timing update after adding the Hour</param>
	''' <param name="actionLogNotes"></param>
	''' <param name="silentMode">Do not allow any message prompts or any other interaction</param>
	''' <returns></returns>
	''' <remarks>Use this to "adopt" LogItems from the Schedule Engine</remarks>
	Public Function AddHour(hourDateTimeUtc As DateTime, logItems As IList(Of LogItem), updateTiming As Boolean, actionLogNotes As String, addToHistory As Boolean, silentMode As Boolean) As Boolean Implements ILog.AddHour
		Dim result As Boolean = AddHourInternal(hourDateTimeUtc, logItems, updateTiming, silentMode)

		If addToHistory = True Then
			' History is written whether or not the add succeeded, with the matching status.
			LogActionWithDatesToHistory(SecurityLogging.ScheduledLogEventIdsEnum.LogAdded, hourDateTimeUtc, Nothing, actionLogNotes,
				If(result, GaldeLio.Directory6.DirectoryEventStatusEnum.Success, GaldeLio.Directory6.DirectoryEventStatusEnum.Failed))
		End If

		Return result
	End Function

End Class
