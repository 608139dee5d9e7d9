' Builds a text summary of one station's scheduled log for the StartDateUtc to EndDateUtc range,
' as a list of label/value ReportItem rows. DoCreateReportWorkAsync drives the whole run. On a
' single SQL connection it gathers per-category play counts and the summed hour length, then reads
' the log items for the same sequence range. It sorts those items into per-type lists and passes
' them, or the full list, to the helpers that work out uncategorised media, voice-link counts per
' hour, live-stop gaps, advert breaks and unscheduled items. The Log and MyriadDatabase fields
' must be set before the report runs, because every query and every item read goes through them.
Option Infer On
Option Explicit On
Imports GaldeLio.Common6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadMediaEngineCore6
Imports System.Data.SqlClient
Imports GaldeLio.MyriadDatabaseCore6.My.Resources
Imports System.Threading

Namespace Reports.ScheduledLog
Public Class ScheduledHourSummaryReport
	Inherits ReportBase

	Private _UsesRunDates As Boolean = True
	Public Overrides ReadOnly Property UsesRunDates As Boolean
		Get
			Return _UsesRunDates
		End Get
	End Property

	''' <summary>
	''' Reports -1 while no log is attached, so a station id is available even before Log is
	''' assigned.
	''' </summary>
	Public Overrides ReadOnly Property StationId As Integer
		Get
			Return If(Log Is Nothing, -1, Log.StationId)
		End Get
	End Property

	''' <summary>
	''' Public fields that the caller fills in. MyriadDatabase supplies the station attributes and
	''' the SQL connection, and Log supplies the items and the SQL post-processing.
	''' </summary>
	Public MyriadDatabase As MyriadDatabase
	Public Log As MyriadLog

	''' <summary>
	''' Section headers are padded with dashes to this many characters, for example "--- Songs "
	''' followed by dashes up to 50 characters.
	''' </summary>
	Private Const SEP_WIDTH = 50

	''' <summary>
	''' Groups runs of consecutive Advert or VideoLink items into breaks, working in the order the
	''' items are given. Result: sequence base of the break's first item, then local start time of
	''' each break, then a tuple of good-item count and total good-item length. Example:
	''' Advert(Good, 30s), Advert(Bad), VideoLink(Good, 20s), Song gives one break with count 2 and
	''' length 50s.
	''' </summary>
	Public Function GetAdvertBreakInfo(logItems As LogItems) As Dictionary(Of Integer, Dictionary(Of Date, Tuple(Of Integer, TimeSpan)))
		Dim result As New Dictionary(Of Integer, Dictionary(Of Date, Tuple(Of Integer, TimeSpan)))

		Dim inBreak As Boolean
		Dim breakStartTime As Date
		Dim breakDuration As TimeSpan
		Dim breakItemsCount As Integer
		Dim breakLogItemSequence As LogItemSequence

		For i = 0 To logItems.Count - 1
			Dim li = logItems(i)
			Select Case li.ItemType
				Case MyriadItemTypes.Advert, MyriadItemTypes.VideoLink
					' The break's start time and hour key come from its first item, whatever that
					' item's status, so a break that runs past the hour boundary is filed under
					' the hour where it started.
					If Not inBreak Then
						breakStartTime = li.EstimatedStartDateTimeUtc.ToLocalTime
						breakDuration = TimeSpan.Zero
						breakItemsCount = 0
						breakLogItemSequence = New LogItemSequence With {.SequenceBase = li.SequenceBase}

						inBreak = True
					End If

					' Only items whose status equals Good add to the count and length. Items with
					' any other status still keep the break open.
					If li.ItemStatus = LogItemStatusEnum.Good Then
						breakDuration += li.ActualLength
						breakItemsCount += 1
					End If

				Case Else
					If inBreak Then
						' Any other item type ends the current break. A break with no good items
						' is dropped rather than recorded with a zero count.
						If breakItemsCount > 0 Then AddAdvertBreak(result, breakLogItemSequence.SequenceBase, breakStartTime, breakItemsCount, breakDuration)

						inBreak = False
					End If
			End Select
		Next

		' Closes a break that runs to the end of the list, since no later non-advert item is left
		' to end it.
		If inBreak AndAlso breakItemsCount > 0 Then AddAdvertBreak(result, breakLogItemSequence.SequenceBase, breakStartTime, breakItemsCount, breakDuration)

		Return result
	End Function

	''' <summary>
	''' Nests the break under its hour key and creates the inner dictionary on first use. Two breaks
	''' in the same hour with identical start times would make Dictionary.Add throw.
	''' </summary>
	Private Shared Sub AddAdvertBreak(result As Dictionary(Of Integer, Dictionary(Of Date, Tuple(Of Integer, TimeSpan))), sequenceBase As Integer, breakStartTime As Date, breakItemsCount As Integer, breakDuration As TimeSpan)
		If result.ContainsKey(sequenceBase) Then
			result(sequenceBase).Add(breakStartTime, New Tuple(Of Integer, TimeSpan)(breakItemsCount, breakDuration))
		Else
			Dim l As New Dictionary(Of Date, Tuple(Of Integer, TimeSpan))
			l.Add(breakStartTime, New Tuple(Of Integer, TimeSpan)(breakItemsCount, breakDuration))
			result.Add(sequenceBase, l)
		End If
	End Sub


	''' <summary>
	''' Builds a report row for items whose first category for the station is not among the given
	''' attribute numbers. Returns Nothing when there are none, and every caller checks for that
	''' before adding the row.
	''' </summary>
	Public Function GetUncategorisedItems(stationId As Integer, categories As List(Of Integer), items As List(Of LogItem),
								   reportDesc As String) As ReportItem
		Dim result As ReportItem = Nothing

		Dim uncategorisedList As New List(Of Integer)
		Dim allMediaItemsCategory As New Dictionary(Of Integer, Integer)

		For Each item In items
			If item.MediaItem IsNot Nothing Then
				' Caches each media id's first category so that repeat plays of the same media do
				' not look it up again. Items without a MediaItem are skipped entirely.
				If Not allMediaItemsCategory.ContainsKey(item.MediaItem.MediaId) Then
					' Categories collection does not have this Media Item so get its first Category and add it
					Dim firstCat = item.MediaItem.GetFirstAttribute(stationId, AttributeTypeInfo.AttributesTypeEnum.Category)
					allMediaItemsCategory.Add(item.MediaItem.MediaId, firstCat)
				End If

				' Each play of an uncategorised media item is added, so the same id can appear
				' more than once in the list.
				If Not categories.Contains(allMediaItemsCategory(item.MediaItem.MediaId)) Then
					' Item has not been categorised because its category is not in reporting list
					uncategorisedList.Add(item.MediaItem.MediaId)
				End If
			End If

		Next

		If uncategorisedList.Any Then
			Dim unList = uncategorisedList.Distinct
			Dim listToDisplay = unList.Select(Function(u) CStr(u)).Take(5)

			' The leading number counts every uncategorised play, while the listed ids are
			' distinct and capped at five. Example: plays of ids 7, 7 and 9 give "3 (Media IDs: 7,
			' 9)".
			Dim desc = $"{uncategorisedList.Count} (Media IDs: " & Join(listToDisplay.ToArray, ", ")
			' When there are more than five distinct ids, a localised "and N more" suffix is
			' added. For example, 8 distinct ids adds the text for 3 more.
			If listToDisplay.Count < unList.Count Then
				desc &= String.Format(DatabaseResources.And0MoreText, unList.Count - listToDisplay.Count)
			End If
			desc &= ")"
			result = New ReportItem(reportDesc, desc)
		End If

		Return result
	End Function

	Public Function GetUnscheduledItemsCount(items As LogItems) As Integer
		' Tests the Bad bit with a bitwise And, so an item counts whenever its status includes
		' that flag, even alongside other flags. The Good checks elsewhere use equality instead.
		Return items.Where(Function(i) (i.ItemStatus And LogItemStatusEnum.Bad) <> 0).Count
	End Function

	''' <summary>
	''' Voice-link totals, plus per-hour dictionaries keyed by each UTC hour stepped from
	''' StartDateUtc. Because this is a structure, its dictionaries are Nothing until
	''' GetVoiceLinkInfo creates them.
	''' </summary>
	Friend Structure VoiceLinkInfo
		Public Property NumberOfHours As Integer
		Public Property HoursWithVoiceLinks As Integer
		Public Property HoursWithAIVoiceLinks As Integer
		Public Property TotalVoiceLinks As Integer
		Public Property TotalAIVoiceLinks As Integer
		Public Property TotalVoiceLinksDuration As TimeSpan
		Public Property TotalAIVoiceLinksDuration As TimeSpan
		Public Property VoiceLinksPerHour As Dictionary(Of Date, Integer)
		Public Property VoiceLinksDuration As Dictionary(Of Date, TimeSpan)
		Public Property AIVoiceLinksPerHour As Dictionary(Of Date, Integer)
		Public Property AIVoiceLinksDuration As Dictionary(Of Date, TimeSpan)
	End Structure

	''' <summary>
	''' Live-stop totals. The per-hour dictionaries hold only hours that had at least one stop.
	''' </summary>
	Friend Structure LiveStopsInfo
		Public Property TotalLiveStops As Integer
		Public Property TotalLiveStopsDuration As TimeSpan
		Public Property LiveStopsPerHour As Dictionary(Of Date, Integer)
		Public Property LiveStopsPerHourDuration As Dictionary(Of Date, TimeSpan)
	End Structure

	''' <summary>
	''' Steps hour by hour from StartDateUtc to EndDateUtc, both ends included, and tallies good
	''' voice links into either the AI buckets or the regular buckets. Each hour filters the whole
	''' input list, so the cost grows with hours times items.
	''' </summary>
	Private Function GetVoiceLinkInfo(voiceLinkItems As List(Of LogItem), ct As CancellationToken) As VoiceLinkInfo
		Dim result As New VoiceLinkInfo
		result.AIVoiceLinksPerHour = New Dictionary(Of Date, Integer)
		result.VoiceLinksPerHour = New Dictionary(Of Date, Integer)
		result.AIVoiceLinksDuration = New Dictionary(Of Date, TimeSpan)
		result.VoiceLinksDuration = New Dictionary(Of Date, TimeSpan)

		Dim hourVoiceLinks As List(Of LogItem)

		Dim timeHour = StartDateUtc
		' The end is inclusive. A range from 10:00 to 12:00 visits 10:00, 11:00 and 12:00, which
		' counts three hours, and an end time of 12:30 also gives three.
		Do While timeHour <= EndDateUtc
			Dim sequenceBase As LogItemSequence

			ct.ThrowIfCancellationRequested()

			sequenceBase = New LogItemSequence(timeHour)

			' Links are matched to the hour through the sequence base derived from that hour, not
			' through their own start times.
			hourVoiceLinks = (voiceLinkItems.Where(Function(li) li.SequenceBase = sequenceBase.SequenceBase)).ToList

			' Every stepped hour gets zero entries even when it has no links. This makes
			' NumberOfHours the full span and lets later per-hour lookups by these keys succeed.
			result.NumberOfHours += 1
			result.VoiceLinksPerHour.Add(timeHour, 0)
			result.AIVoiceLinksPerHour.Add(timeHour, 0)
			result.AIVoiceLinksDuration.Add(timeHour, TimeSpan.Zero)
			result.VoiceLinksDuration.Add(timeHour, TimeSpan.Zero)

			For Each li In hourVoiceLinks
				' Only items whose status equals Good are counted. Their length is
				' EffectiveMainLength.
				If li.ItemStatus = LogItemStatusEnum.Good Then
					If li.IsAiVoiceLink Then
						result.AIVoiceLinksPerHour(timeHour) += 1
						result.AIVoiceLinksDuration(timeHour) += li.EffectiveMainLength
						result.TotalAIVoiceLinksDuration += li.EffectiveMainLength
						result.TotalAIVoiceLinks += 1
					Else
						result.VoiceLinksPerHour(timeHour) += 1
						result.VoiceLinksDuration(timeHour) += li.EffectiveMainLength
						result.TotalVoiceLinksDuration += li.EffectiveMainLength
						result.TotalVoiceLinks += 1
					End If
				End If
			Next

			timeHour += TimeSpan.FromHours(1)
		Loop

		' Counts the hours that have at least one link of each kind. These counts come from the
		' per-hour tallies, not from the totals.
		result.HoursWithVoiceLinks = (From kvp As KeyValuePair(Of Date, Integer) In result.VoiceLinksPerHour
									  Where kvp.Value > 0).Count
		result.HoursWithAIVoiceLinks = (From kvp As KeyValuePair(Of Date, Integer) In result.AIVoiceLinksPerHour
										Where kvp.Value > 0).Count

		Return result
	End Function

	''' <summary>
	''' Finds "live stops": silent gaps after a good, normally chained item that last longer than
	''' allowedSpace. Runs synchronously over the whole item list and checks for cancellation on
	''' every item.
	''' </summary>
	Private Function GetLiveStopInfoExAsync(logItems As LogItems, ct As CancellationToken) As LiveStopsInfo
		Dim result As New LiveStopsInfo
		result.LiveStopsPerHour = New Dictionary(Of Date, Integer)
		result.LiveStopsPerHourDuration = New Dictionary(Of Date, TimeSpan)

		' Sorts into running order by sequence base and then index, so that each item is compared
		' with the item that actually follows it.
		Dim allLogItems As New List(Of LogItem)(From li In logItems Order By li.SequenceBase, li.SequenceIndex)

		Dim allowedSpace As TimeSpan = TimeSpan.FromSeconds(2)

		' Stops one item early because each item needs a successor. The last item is therefore
		' never measured.
		For i = 0 To allLogItems.Count - 2
			ct.ThrowIfCancellationRequested()
			Dim li = allLogItems(i)

			If li.ItemStatus = LogItemStatusEnum.Good AndAlso li.ChainType = LogItemChainTypeEnum.Normal Then
				Dim itemSeqBase = li.SequenceBaseDateTimeUtc
				' Gap equals the next item's start minus this item's start minus this item's
				' length. Example: a start of 10:00:00 with a length of 3:00 and a next start of
				' 10:03:05 gives 5s. Overlaps give negative gaps and never count.
				Dim durationLength = allLogItems(i + 1).EstimatedStartDateTimeUtc - li.EstimatedStartDateTimeUtc - li.EffectiveMainLength
				' The comparison is strictly greater than, so a gap of exactly 2 seconds is not a
				' stop.
				If durationLength > allowedSpace Then
					' The per-hour key is the item's sequence base time, not the time the gap
					' itself starts.
					If Not result.LiveStopsPerHourDuration.ContainsKey(itemSeqBase) Then
						result.LiveStopsPerHourDuration.Add(itemSeqBase, TimeSpan.Zero)
					End If
					If Not result.LiveStopsPerHour.ContainsKey(itemSeqBase) Then
						result.LiveStopsPerHour.Add(itemSeqBase, 0)
					End If

					result.LiveStopsPerHour(itemSeqBase) += 1
					result.LiveStopsPerHourDuration(itemSeqBase) += durationLength
					result.TotalLiveStopsDuration += durationLength
					result.TotalLiveStops += 1
				End If
			End If
		Next

		Return result
	End Function

	''' <summary>
	''' Counts log rows of one item type within a sequence range, grouped by the description of each
	''' row's media attribute of the given type. The result maps description to play count, not to
	''' distinct media.
	''' </summary>
	Public Async Function GetScheduledItemCountByAttributeTypeAsync(conn As SqlConnection, stationId As Integer,
							 attributeType As AttributeTypeInfo.AttributesTypeEnum, seqStart As LogItemSequence,
							 seqEnd As LogItemSequence, itemType As MyriadItemTypes) As Task(Of Dictionary(Of String, Integer))
		Dim result = New Dictionary(Of String, Integer)

		' The RIGHT JOIN keeps every MediaAttributes row of the requested type, even when no
		' matching station attribute exists. The inner join to Log then limits the rows to plays
		' in range whose item type matches. The enum values are placed into the text as integers,
		' while the station and range are passed as parameters.
		Dim sql = $"SELECT MASA.Description AS [DESC], MASA.ItemType AS TYP, COUNT(TOT.MediaId) AS CNT
FROM (SELECT SA.Description, SA.ItemType, SA.AttributeNumber, MA.MediaId 
FROM StationAttributes SA 
RIGHT JOIN MediaAttributes MA 
ON SA.AttributeType  = MA.AttributeType 
AND MA.AttributeNumber = SA.AttributeNumber 
AND SA.StationId = MA.StationId
AND SA.StationId = @StationId
AND SA.AttributeType = @AttrType
WHERE MA.AttributeType = {Int(attributeType)}) MASA
	 INNER JOIN 
	(SELECT ItemType, mediaId FROM [Log] 
	WHERE SequenceBase BETWEEN @SeqStart AND @SeqEnd AND 
    ItemType = {Int(itemType)}) TOT
			  ON TOT.MediaId = MASA.MediaId AND TOT.ItemType = MASA.ItemType
			 GROUP BY MASA.Description, MASA.ItemType"

		sql = Log.ProcessSqlString(sql)

		Using cmd = New SqlCommand(sql, conn)
			' The parameter names must match the placeholders in the SQL text. The AttributeType
			' enum is passed through Val.
			cmd.Parameters.AddWithValue("@AttrType", Val(attributeType))
			cmd.Parameters.AddWithValue("@StationId", stationId)
			cmd.Parameters.AddWithValue("@SeqStart", seqStart.SequenceBase)
			cmd.Parameters.AddWithValue("@SeqEnd", seqEnd.SequenceBase)

			Using rdr = Await DatabaseMethods.ExecuteReaderRetryAsync(cmd, 5, 250)
				Do While Await rdr.ReadAsync()
					' Rows are read in whatever order the server returns them. A repeated
					' description would make Dictionary.Add throw.
					result.Add(CStr(rdr("DESC")), CInt(rdr("CNT")))
				Loop
			End Using
		End Using

		Return result
	End Function

	''' <summary>
	''' Sums ReferenceLength, read as seconds, of the advert rows for each sequence base in range. A
	''' NULL length counts as zero.
	''' </summary>
	Public Async Function GetAdvertsDurationByHourAsync(conn As SqlConnection, stationId As Integer, seqStart As LogItemSequence, seqEnd As LogItemSequence) As Task(Of Dictionary(Of LogItemSequence, TimeSpan))
		Dim result = New Dictionary(Of LogItemSequence, TimeSpan)

		Dim sql = $"SELECT SequenceBase, ISNULL(SUM(ISNULL([ReferenceLength],0)),0) AS TOT FROM [Log] WHERE
SequenceBase BETWEEN @SeqStart AND @SeqEnd AND
ItemType = {Int(MyriadItemTypes.Advert)}
GROUP BY SequenceBase"

		sql = Log.ProcessSqlString(sql)

		Using cmd = New SqlCommand(sql, conn)
			cmd.Parameters.AddWithValue("@SeqStart", seqStart.SequenceBase)
			cmd.Parameters.AddWithValue("@SeqEnd", seqEnd.SequenceBase)

			Using rdr = Await DatabaseMethods.ExecuteReaderRetryAsync(cmd, 5, 250)
				Do While Await rdr.ReadAsync()
					Dim los As New LogItemSequence
					' Each key is a new LogItemSequence with only SequenceBase set, so looking up
					' a key depends on how LogItemSequence defines equality.
					los.SequenceBase = CInt(rdr("SequenceBase"))
					result.Add(los, TimeSpan.FromSeconds(CDbl(rdr("TOT"))))
				Loop
			End Using
		End Using

		Return result
	End Function

	''' <summary>
	''' Adds up ActualLength, read as seconds, over the HourStart rows in range. This gives the
	''' total programmed length of the hours.
	''' </summary>
	Public Async Function GetTotalHoursDurationAsync(conn As SqlConnection, stationId As Integer, seqStart As LogItemSequence, seqEnd As LogItemSequence) As Task(Of TimeSpan)
		Dim result As TimeSpan

		Dim sql = $"SELECT SUM([ActualLength])
  FROM [Log]
  WHERE ItemType = {Int(MyriadItemTypes.HourStart)} AND 
    SequenceBase BETWEEN @SeqStart AND @SeqEnd"
		sql = Log.ProcessSqlString(sql)

		Using cmd = New SqlCommand(sql, conn)
			cmd.Parameters.AddWithValue("@SeqStart", seqStart.SequenceBase)
			cmd.Parameters.AddWithValue("@SeqEnd", seqEnd.SequenceBase)

			Dim objResult = Await DatabaseMethods.ExecuteScalarRetryAsync(cmd, 5, 250)

			' SUM returns NULL when no rows match, which arrives as DBNull and is reported as
			' zero.
			If objResult Is Nothing OrElse objResult Is DBNull.Value Then
				Return TimeSpan.Zero
			End If

			result = TimeSpan.FromSeconds(CDbl(objResult))
		End Using

		Return result
	End Function

	''' <summary>
	''' Returns False when no log is set or when cancellation is seen after loading. Returns True
	''' with no rows added when the range has no items. Otherwise it appends the sections in fixed
	''' order: songs, links, split groups, voice tracks, live stops, adverts and breaks, unscheduled
	''' items, then the hour total.
	''' </summary>
	Protected Overrides Async Function DoCreateReportWorkAsync(results As IList(Of ReportItem), progress As ProgressClass,
									 props As Dictionary(Of String, String), metrics As Dictionary(Of String, Double),
									 ct As System.Threading.CancellationToken) As Task(Of Boolean)

		If Log Is Nothing Then Return False
		Dim mylog = Log

		' Yields so that the caller gets control back before the synchronous setup and queries
		' begin.
		Await Task.Yield()

		If progress IsNot Nothing Then
			progress.CurrentActionCaption = String.Format(DatabaseResources.ReadingHourSummaryInformationFrom0To1Text, StartDateUtc.ToLocalTime.ToString("f"), EndDateUtc.ToLocalTime.ToString("f"))
			progress.CurrentActionProgress = 0.0R
		End If

		Dim categorisedSongsPlayed As New Dictionary(Of String, Integer)
		Dim categorisedLinksPlayed As New Dictionary(Of String, Integer)
		Dim categorisedAdvertsPlayed As New Dictionary(Of String, Integer)
		Dim categorisedSplitGroupsPlayed As New Dictionary(Of String, Integer)

		' Widens the range to whole hours: from the hour-start index of the first hour through the
		' last index of the final hour. The SQL queries and the item read both use this range.
		Dim defaultSequence = MyriadLog.GetSequenceWithHourStartIndex(StartDateUtc)
		Dim lastSequence = MyriadLog.GetSequenceWithLastIndex(EndDateUtc)

		' Only the attribute numbers are kept. They decide later which played items count as
		' uncategorised for each type.
		Dim categories = MyriadDatabase.GetStationAttributes(mylog.StationInfo.StationId, MediaItemTypes.Song, AttributeTypeInfo.AttributesTypeEnum.Category, False)
		Dim songsAttrib As List(Of Integer) = (From a In categories Select a.AttributeNumber).ToList

		categories = MyriadDatabase.GetStationAttributes(mylog.StationInfo.StationId, MediaItemTypes.Link, AttributeTypeInfo.AttributesTypeEnum.Category, False)
		Dim linkAttrib As List(Of Integer) = (From a In categories Select a.AttributeNumber).ToList

		categories = MyriadDatabase.GetStationAttributes(mylog.StationInfo.StationId, MediaItemTypes.Advert, AttributeTypeInfo.AttributesTypeEnum.Category, False)
		Dim advertsAttrib As List(Of Integer) = (From a In categories Select a.AttributeNumber).ToList

		Dim groupBreaksTotalDuration As TimeSpan
		Dim totalHoursDuration As TimeSpan
		Dim items As LogItems

		' All the queries run one after another on this single connection, and the item read
		' happens inside the same block.
		Using conn = Await MyriadDatabase.FileLocations.SqlConnectionSettings.GetDatabaseConnectionAsync(MyriadDatabase.DatabaseName, True)
			categorisedSongsPlayed = Await GetScheduledItemCountByAttributeTypeAsync(conn, mylog.StationInfo.StationId, AttributeTypeInfo.AttributesTypeEnum.Category, defaultSequence, lastSequence, MyriadItemTypes.Song)
			categorisedLinksPlayed = Await GetScheduledItemCountByAttributeTypeAsync(conn, mylog.StationInfo.StationId, AttributeTypeInfo.AttributesTypeEnum.Category, defaultSequence, lastSequence, MyriadItemTypes.Link)
			categorisedAdvertsPlayed = Await GetScheduledItemCountByAttributeTypeAsync(conn, mylog.StationInfo.StationId, AttributeTypeInfo.AttributesTypeEnum.Category, defaultSequence, lastSequence, MyriadItemTypes.Advert)
			categorisedSplitGroupsPlayed = Await GetScheduledItemCountByAttributeTypeAsync(conn, mylog.StationInfo.StationId, AttributeTypeInfo.AttributesTypeEnum.Category, defaultSequence, lastSequence, MyriadItemTypes.SplitGroup)

			totalHoursDuration = Await GetTotalHoursDurationAsync(conn, mylog.StationInfo.StationId, defaultSequence, lastSequence)

			' A missing result leaves items as Nothing, which the check below treats the same as
			' an empty log.
			Dim itemsOrdered As ObjectResult(Of ILog.ReadItemsResult) = Await mylog.ReadItemsAsync(defaultSequence, lastSequence, LogItemAdditionalInfoEnum.All, Nothing)
			items = itemsOrdered.Result?.LogItems
		End Using

		If ct.IsCancellationRequested Then Return False

		If items Is Nothing OrElse Not items.Any Then Return True
		Dim songsItems As New List(Of LogItem)(100)
		Dim linkItems As New List(Of LogItem)(100)
		Dim adItems As New List(Of LogItem)(100)
		Dim splitGroupItems As New List(Of LogItem)(100)
		Dim voiceLinks As New List(Of LogItem)(100)

		' Splits items by type for the per-type sections. Advert breaks, live stops and
		' unscheduled counts use the full items list, so types not listed here still affect those
		' sections.
		For Each logItem In items
			ct.ThrowIfCancellationRequested()

			Select Case logItem.ItemType
				Case MyriadItemTypes.Song
					songsItems.Add(logItem)
				Case MyriadItemTypes.Link
					linkItems.Add(logItem)
				Case MyriadItemTypes.Advert
					adItems.Add(logItem)
				Case MyriadItemTypes.SplitGroup
					splitGroupItems.Add(logItem)
				Case MyriadItemTypes.AIVoiceLink
					voiceLinks.Add(logItem)
				' These three types are skipped explicitly. Types not matched by any Case are
				' ignored here as well.
				Case MyriadItemTypes.Recording
					Continue For
				Case MyriadItemTypes.Command
					Continue For
				Case MyriadItemTypes.Potential
					Continue For
			End Select
		Next

		' The count comes from the loaded items, while the per-category lines come from the SQL
		' query, so the two sources can differ.
		results.Add(New ReportItem($"--- {DatabaseResources.SongsText} ".PadRight(SEP_WIDTH, "-"c), ""))
		results.Add(New ReportItem(AnalysisResources.NumberSongsColonText, CStr(songsItems.Count)))
		For Each kvp In categorisedSongsPlayed.Keys
			results.Add(New ReportItem(String.Format("Number of {0} songs:", kvp), categorisedSongsPlayed(kvp)))
		Next

		Dim uncat = GetUncategorisedItems(mylog.StationInfo.StationId, songsAttrib, songsItems.ToList, AnalysisResources.UncategorisedSongsColonText)
		If uncat IsNot Nothing Then
			results.Add(uncat)
		End If
		results.Add(New ReportItem())
		results.Add(New ReportItem($"--- {DatabaseResources.LinksText} ".PadRight(SEP_WIDTH, "-"c), ""))
		results.Add(New ReportItem(AnalysisResources.NumberLinksColonText, CStr(linkItems.Count)))
		For Each kvp In categorisedLinksPlayed.Keys
			results.Add(New ReportItem(String.Format(AnalysisResources.Number0LinksColonText, kvp), categorisedLinksPlayed(kvp)))
		Next
		uncat = GetUncategorisedItems(mylog.StationInfo.StationId, linkAttrib, linkItems.ToList, AnalysisResources.UncategorisedLinksColonText)
		If uncat IsNot Nothing Then
			results.Add(uncat)
		End If

		results.Add(New ReportItem)
		' The split-group section appears only when at least one split group was loaded. The songs
		' and links sections always appear.
		If splitGroupItems.Any Then
			results.Add(New ReportItem($"--- {DatabaseResources.SplitGroupsText} ".PadRight(SEP_WIDTH, "-"c), ""))
			results.Add(New ReportItem(AnalysisResources.NumberSplitGroupsColonText, CStr(splitGroupItems.Count)))
			For Each kvp In categorisedSplitGroupsPlayed.Keys
				results.Add(New ReportItem(String.Format(AnalysisResources.Number0SplitGroupsColonText, kvp), categorisedSplitGroupsPlayed(kvp)))
			Next
			results.Add(New ReportItem())
		End If

		Dim vlinks = GetVoiceLinkInfo(voiceLinks, ct)
		results.Add(New ReportItem("--- Voice Tracks ".PadRight(SEP_WIDTH, "-"c), ""))
		results.Add(New ReportItem("Total number of hours:", vlinks.NumberOfHours))
		results.Add(New ReportItem("Number of hours with Voice Tracks:", vlinks.HoursWithVoiceLinks))
		results.Add(New ReportItem("Number of hours with AI Voice Links:", vlinks.HoursWithAIVoiceLinks))
		results.Add(New ReportItem())

		results.Add(New ReportItem(AnalysisResources.TotalNumberVoiceLinksColonText, CStr(vlinks.TotalVoiceLinks)))
		results.Add(New ReportItem(AnalysisResources.TotalDurationVoiceLinksColonText, RoundUpToSecond(vlinks.TotalVoiceLinksDuration).ToString))
		results.Add(New ReportItem(AnalysisResources.TotalNumberAiVoiceLinksColonText, CStr(vlinks.TotalAIVoiceLinks)))
		results.Add(New ReportItem(AnalysisResources.TotalDurationAiVoiceLinksColonText, RoundUpToSecond(vlinks.TotalAIVoiceLinksDuration).ToString))
		results.Add(New ReportItem())
		If vlinks.TotalVoiceLinks > 0 OrElse vlinks.TotalAIVoiceLinks > 0 Then
			results.Add(New ReportItem(AnalysisResources.VoiceLinksSummaryColonText, ""))
			' Iterates every stepped hour but prints only hours that had a regular or an AI link.
			' The AI dictionary shares the same keys, so the lookup cannot miss.
			For Each kvp In vlinks.VoiceLinksPerHour
				If vlinks.VoiceLinksPerHour(kvp.Key) > 0 OrElse
					vlinks.AIVoiceLinksPerHour(kvp.Key) > 0 Then
					results.Add(New ReportItem(ToShortDateTimeString(kvp.Key.ToLocalTime), ""))

					If vlinks.VoiceLinksPerHour(kvp.Key) > 0 Then
						results.Add(New ReportItem("   Number of Voice Tracks:", vlinks.VoiceLinksPerHour(kvp.Key)))
						results.Add(New ReportItem("   Duration of Voice Tracks:", RoundUpToSecond(vlinks.VoiceLinksDuration(kvp.Key)).ToString))
					End If

					If vlinks.AIVoiceLinksPerHour(kvp.Key) > 0 Then
						results.Add(New ReportItem("   " & AnalysisResources.NumberAiVoiceLinksColonText, vlinks.AIVoiceLinksPerHour(kvp.Key)))
						results.Add(New ReportItem("   " & AnalysisResources.DurationAiVoiceLinksColonText, RoundUpToSecond(vlinks.AIVoiceLinksDuration(kvp.Key)).ToString))
					End If
				End If
			Next
			results.Add(New ReportItem())
		End If

		' Runs over all loaded items, not one type list, because a gap depends on the neighbouring
		' item of any type.
		Dim liveStopsInfoEx = GetLiveStopInfoExAsync(items, ct)

		results.Add(New ReportItem($"--- {AnalysisResources.LiveStopDurationText} ".PadRight(SEP_WIDTH, "-"c), ""))
		' Reuses the hour count from the voice-link pass rather than counting again.
		results.Add(New ReportItem(AnalysisResources.TotalNumberHoursColonText, CStr(vlinks.NumberOfHours)))
		results.Add(New ReportItem(AnalysisResources.TotalNumberLiveStopsColonText, CStr(liveStopsInfoEx.TotalLiveStops)))
		results.Add(New ReportItem(AnalysisResources.TotalDurationLiveStopsColonText, RoundUpToSecond(liveStopsInfoEx.TotalLiveStopsDuration).ToString))
		If liveStopsInfoEx.TotalLiveStops > 0 Then
			results.Add(New ReportItem(AnalysisResources.LiveStopsSummaryColonText, ""))
			' Lists only hours that had a stop, because those are the only keys the live-stop
			' dictionaries hold.
			For Each kvp In liveStopsInfoEx.LiveStopsPerHour
				results.Add(New ReportItem(ToShortDateTimeString(kvp.Key.ToLocalTime), ""))
				results.Add(New ReportItem("   " & AnalysisResources.NumberLiveStopsColonText, liveStopsInfoEx.LiveStopsPerHour(kvp.Key)))
				results.Add(New ReportItem("   " & AnalysisResources.DurationLiveStopsColonText, RoundUpToSecond(liveStopsInfoEx.LiveStopsPerHourDuration(kvp.Key)).ToString))
			Next
		End If

		results.Add(New ReportItem())
		results.Add(New ReportItem($"--- {GaldeLio.MyriadMediaEngineCore6.My.Resources.ItemTypeResources.AdvertsText} ".PadRight(SEP_WIDTH, "-"c), ""))
		results.Add(New ReportItem(AnalysisResources.NumberAdvertsColonText, CStr(adItems.Count)))
		For Each kvp In categorisedAdvertsPlayed.Keys
			results.Add(New ReportItem(String.Format(AnalysisResources.Number0AdvertsColonText, kvp), categorisedAdvertsPlayed(kvp)))
		Next

		uncat = GetUncategorisedItems(mylog.StationInfo.StationId, advertsAttrib, adItems.ToList, AnalysisResources.UncategorisedAdvertsColonText)
		If uncat IsNot Nothing Then
			results.Add(uncat)
		End If

		results.Add(New ReportItem)
		results.Add(New ReportItem(DatabaseResources.AdvertBreaksColonText, ""))
		Dim advertsDurations As New List(Of Tuple(Of Date, TimeSpan))

		Dim breaksInfo = GetAdvertBreakInfo(items)
		If breaksInfo.Keys.Any Then
			For Each breakIndex In breaksInfo.Keys
				' The key is a sequence base integer and is turned back into that hour's UTC time
				' for the heading.
				results.Add(New ReportItem(LogItemSequence.GetUtcDateTimeFromSequenceBase(breakIndex).ToLocalTime.ToString("g"), ""))
				Dim total = breaksInfo(breakIndex)
				Dim totalCount As Integer = 0
				For Each key In total.Keys
					' Each break's start time is already local, so its time of day is shown
					' directly. The count and length are summed for the hour.
					results.Add(New ReportItem(StrDup(11, " ") & String.Format(AnalysisResources.ValueBreakDurationColonText, RoundUpToSecond(key.TimeOfDay).ToString("hh\:mm")), RoundUpToSecond(total(key).Item2).ToString("g")))
					advertsDurations.Add(New Tuple(Of Date, TimeSpan)(key, total(key).Item2))
					totalCount += total(key).Item1
				Next
				results.Add(New ReportItem(StrDup(11, " ") & AnalysisResources.NumberAdvertsColonText, CStr(totalCount)))
				results.Add(New ReportItem(StrDup(11, " ") & AnalysisResources.NumberBreaksColonText, CStr(total.Keys.Count)))
				'Duration
				Dim breakTotalDuration As TimeSpan = TimeSpan.FromTicks(total.Keys.Select(Function(k) RoundUpToSecond(total(k).Item2).Ticks).Sum)
				results.Add(New ReportItem(StrDup(11, " ") & My.Resources.GeneralResources.TotalDurationColonText, breakTotalDuration.ToString("g")))
				groupBreaksTotalDuration += breakTotalDuration
			Next
		Else
			results.Add(New ReportItem(StrDup(11, " ") & AnalysisResources.NumberAdvertsColonText, CStr(0)))
			results.Add(New ReportItem(StrDup(11, " ") & AnalysisResources.NumberBreaksColonText, CStr(0)))
			results.Add(New ReportItem(StrDup(11, " ") & My.Resources.GeneralResources.TotalDurationColonText, TimeSpan.Zero.ToString("g")))
		End If
		results.Add(New ReportItem())
		If advertsDurations.Any Then
			Dim d As Date
			Dim dTod As Date

			' Ordering by ticks puts the shortest break first. When lengths tie, the break added
			' first wins, because LINQ ordering is stable.
			Dim minItem = (From t In advertsDurations Order By t.Item2.Ticks).Take(1).FirstOrDefault
			d = minItem.Item1
			dTod = d.Date + RoundUpToSecond(d.TimeOfDay)
			results.Add(New ReportItem(String.Format(AnalysisResources.ShortestAdvertBreak0Text, dTod.ToString("g")), RoundUpToSecond(minItem.Item2).ToString("g")))

			Dim maxItem = (From t In advertsDurations Order By t.Item2.Ticks Descending).Take(1).FirstOrDefault
			d = maxItem.Item1
			dTod = d.Date + RoundUpToSecond(d.TimeOfDay)
			results.Add(New ReportItem(String.Format(AnalysisResources.LongestAdvertBreak0Text, dTod.ToString("g")), RoundUpToSecond(maxItem.Item2).ToString("g")))

			' The average comes from the raw, unrounded ticks and is rounded only for display.
			' Example: breaks of 30s and 45s average 37.5s before RoundUpToSecond.
			Dim avg = advertsDurations.Select(Function(t) t.Item2.Ticks).Sum
			results.Add(New ReportItem(AnalysisResources.AverageAdvertBreakDurationColonText, RoundUpToSecond(TimeSpan.FromTicks(CLng(avg / advertsDurations.Count))).ToString("g")))
		End If

		results.Add(New ReportItem(AnalysisResources.TotalDurationAllAdvertBreaksColonText, groupBreaksTotalDuration.ToString("g")))

		results.Add(New ReportItem())
		results.Add(New ReportItem("".PadRight(SEP_WIDTH, "-"c), ""))

		' Counts across every loaded item, whatever its type.
		results.Add(New ReportItem(AnalysisResources.TotalUnscheduledItemsColonText, GetUnscheduledItemsCount(items).ToString))

		results.Add(New ReportItem())
		' Shows the sum of HourStart lengths from the SQL query, not a figure derived from the
		' loaded items.
		results.Add(New ReportItem(String.Format(AnalysisResources.TotalHourDuration0To1ColonText, StartDateUtc.ToLocalTime, EndDateUtc.ToLocalTime), RoundUpToSecond(totalHoursDuration).ToString("g")))

		results.Add(New ReportItem())

		mylog = Nothing

		Return True
	End Function

End Class
End Namespace
