' Reads scheduled log rows from the SQL database, either as lightweight timing records or as full
' log items. ReadItemsTiming runs one query that joins each log row to its media and to an XML
' list of that media's scheduling entries for the attributes station, then builds a LogItemTiming
' per row. Container media (pools, multi-selects, log-linked items) are resolved through the media
' layer, not from the joined columns. Rows with no media can have their media id filled in from an
' external reference, which writes the log row back and raises ItemChangedEvent. The ReadItems
' overloads and ReadSplitItems check their arguments and hand off to PrvReadItems.
Imports GaldeLio.Common6
Imports GaldeLio.Common6.DatabaseMethods
Imports GaldeLio.Directory6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadMediaEngineCore6

Imports System.IO
Imports System.Xml
Imports System.Transactions
Imports System.Data.SqlClient
Imports System.Environment
Imports System.Net.Mail

Partial Public Class MyriadLog
    Implements ILog, System.ComponentModel.INotifyPropertyChanged

    ''' <summary>
    ''' Returns the rows from start (base, index) up to end (base, index) inclusive, in sequence
    ''' order, or Nothing on bad input or any error. An empty list means the query matched no rows.
    ''' </summary>
    Public Function ReadItemsTiming(ByVal startSequenceBase As Integer, ByVal startHourIndex As Integer, ByVal endSequenceBase As Integer, ByVal endHourIndex As Integer, ByVal silentMode As Boolean) As List(Of LogItemTiming)
        'Reads items from the Log that start within the hour specified

        If (startSequenceBase = 0 And endSequenceBase = 0) Then
            ___BRDebug.Append("No Start or End sequence specifed when calling ReadItemsTiming", DebugMode.Warning, DebugIndent.None)
            Return Nothing
        End If

        'Try to open the database
        Try
            ' Every read and nested lookup for a row happens while this connection's reader is
            ' open, so the list is fully built before the connection is released.
            Using cnn As SqlConnection = _MyriadDatabase.GetNewDbConnection(False)
                'Create the sql text
                Dim sqlString As String = "SELECT  [Log].Reference, [Log].SequenceBase, [Log].SequenceIndex, [Log].ItemType AS LogItemType, [Log].ItemStatus, [Log].ItemFlags, [Log].EstimatedStartDateUtc, [Log].ActualLength, [Log].ReferenceDateUtc, [Log].ReferenceLength,[Log].SpecificLength,
                                            [Log].Information1, [Log].InformationString1, [Log].Settings,
                                            [Log].ItemTitle, [Log].PlayedDateUtc,[Log].PlayedLength, [Log].AutoTrimMode, [Log].AutoTrim,[Log].AutoTrimPlayRate, [Log].StartOffset,[Log].ExtroOffset, [Log].ChainType, [Log].MediaId as LogMediaId, [Log].MediaExternalReference as LogMediaExternalReference,
                                            Media.ContentType as MediaContentType,Media.MediaId as MediaMediaId,Media.Length as MediaLength, Media.MediaStart, Media.IntroStart, Media.IntroEnd, Media.ExtroStart, Media.MediaEnd,Media.TimeStretchOption, Media.Ending,Media.StartDateUtc as MediaStartDateUtc,Media.EndDateUtc as MediaEndDateUtc,Media.Loops"

                ' Correlated subquery that packs all scheduling rows for this media and the
                ' attributes station into one XML string per log row, with one i element per entry
                ' under a scheduling root. It is parsed back into a dictionary further down.
                sqlString &= " ,(SELECT MediaScheduling.StationId AS s
	,MediaScheduling.SchedulingItemType as t
	,MediaScheduling.NumericValue as v
	,MediaScheduling.NumericIntValue1 as v1
	,MediaScheduling.NumericIntValue2 as v2
	,MediaScheduling.NumericIntValue3 as v3
	,MediaScheduling.NumericIntValue4 as v4
	,MediaScheduling.NumericIntValue5 as v5
	,MediaScheduling.NumericIntValue6 as v6
	,MediaScheduling.NumericIntValue7 as v7
	,MediaScheduling.StringValue as sv
FROM MediaScheduling 
WHERE MediaScheduling.MediaId = Media.MediaId  AND MediaScheduling.StationId=@AttributesStationId ORDER BY StationId,SchedulingItemType   FOR XML PATH('i'),ROOT ('scheduling')) AS AllScheduling"
                ' The four OR branches cover a range that can span several bases. For example,
                ' start 100/5 and end 102/3 returns base 100 from index 5 on, all of base 101, and
                ' base 102 up to index 3. When both bases are equal, only the first branch
                ' applies. A start base above the end base matches nothing.
                sqlString += " FROM [Log] LEFT OUTER JOIN
                                            Media ON [Log].MediaId = Media.MediaId
                                    WHERE   
                                            ([Log].SequenceBase = @startSequenceBase) AND ([Log].SequenceIndex >= @StartHourIndex) AND ([Log].SequenceBase = @EndBaseHour) AND ([Log].SequenceIndex <= @EndHourIndex) OR
                                            ([Log].SequenceBase = @startSequenceBase) AND ([Log].SequenceIndex >= @StartHourIndex) AND ([Log].SequenceBase <@EndBaseHour) OR
                                            ([Log].SequenceBase > @startSequenceBase) AND ([Log].SequenceIndex <= @EndHourIndex) AND ([Log].SequenceBase = @EndBaseHour) OR
                                            ([Log].SequenceBase > @startSequenceBase) AND ([Log].SequenceBase <@EndBaseHour)
                                    ORDER BY 
                                            [Log].SequenceBase, [Log].SequenceIndex"
                ' The update statement further down goes through ProcessSqlString in the same way
                ' before it is run.
                sqlString = ProcessSqlString(sqlString)
                'Create the command and parameters
                Using cmd As New SqlCommand(sqlString, cnn)
                    cmd.Parameters.Add("@startSequenceBase", SqlDbType.Int).Value = startSequenceBase
                    cmd.Parameters.Add("@startHourIndex", SqlDbType.Int).Value = startHourIndex
                    cmd.Parameters.Add("@endBaseHour", SqlDbType.Int).Value = endSequenceBase
                    cmd.Parameters.Add("@endHourIndex", SqlDbType.Int).Value = endHourIndex
                    ' The scheduling subquery is filtered by AttributesStationId, not StationId.
                    ' StationId is used later for related-media timing.
                    cmd.Parameters.Add("@AttributesStationId", SqlDbType.Int).Value = AttributesStationId


                    ' The update further down passes the same 5 and 250 to ExecuteNonQueryRetry.
                    Dim rdr As SqlDataReader = ExecuteReaderRetry(cmd, 5, 250)
                    Dim logItemTimings As New List(Of LogItemTiming)

                    While rdr.Read
                        Dim itm As New LogItemTiming
                        With itm

                            'ItemSequence (ItemReference, ItemSequenceBase, ItemSequenceHourIndex, ItemSequenceItemIndex)
                            Dim sequence As New LogItemSequence
                            sequence.Reference = SafeItem(Of Integer)(rdr, "Reference", 0)
                            sequence.SequenceBase = SafeItem(Of Integer)(rdr, "SequenceBase", 0)
                            sequence.SequenceIndex = SafeItem(Of Integer)(rdr, "SequenceIndex", 0)
                            .ItemSequence = sequence


                            ' A null item type falls back to the enum's zero value.
                            .ItemType = SafeItem(Of MyriadItemTypes)(rdr, "LogItemType", Nothing)
                            .ItemStatus = SafeItem(Of LogItemStatusEnum)(rdr, "ItemStatus", LogItemStatusEnum.Empty)
                            .ItemFlags = CType(SafeItem(Of Integer)(rdr, "ItemFlags", LogItemFlagsEnum.None), LogItemFlagsEnum)

                            'Timing
                            Dim referenceDateUtc As Date = SafeItem(rdr, "ReferenceDateUtc", Date.MinValue)
                            ' A null date comes back as Date.MinValue and leaves the property
                            ' unset. Real dates are marked as UTC so later comparisons and
                            ' conversions treat them as UTC.
                            If referenceDateUtc > Date.MinValue Then
                                .ReferenceDateTimeUtc = Date.SpecifyKind(referenceDateUtc, Kind:=DateTimeKind.Utc)
                            End If
                            Dim referenceLength As Double = SafeItem(rdr, "ReferenceLength", 0R)
                            .ReferenceLength = TimeSpan.FromSeconds(referenceLength)

                            .ItemTitle = SafeItem(rdr, "ItemTitle", "")
                            ' HasPlayed depends only on whether a played date exists. A null date
                            ' gives MinValue, so the result is False.
                            .HasPlayed = SafeItem(rdr, "PlayedDateUtc", Date.MinValue) > Date.MinValue
                            .PlayedLength = TimeSpan.FromSeconds(SafeItem(Of Double)(rdr, "PlayedLength", 0D))

                            'Timing
                            Dim estimatedStartDateUtc As Date = SafeItem(rdr, "EstimatedStartDateUtc", Date.MinValue)
                            ' This must run before the media block. UpdateTimingFromRelated and
                            ' GetSelfAndRelatedAsFlattened read itm.EstimatedStartDateTimeUtc.
                            If estimatedStartDateUtc > Date.MinValue Then
                                .EstimatedStartDateTimeUtc = Date.SpecifyKind(estimatedStartDateUtc, Kind:=DateTimeKind.Utc)
                            End If
                            .ActualLength = TimeSpan.FromSeconds(SafeItem(rdr, "ActualLength", 0R))
                            ' SpecificLength and StartOffset are assigned only when the column is
                            ' not null, so a null keeps the property's default rather than
                            ' becoming zero. ExtroOffset, in contrast, turns null into zero.
                            If SafeItem(rdr, "SpecificLength", DBNull.Value) IsNot DBNull.Value Then
                                .SpecificLength = TimeSpan.FromSeconds(SafeItem(Of Double)(rdr, "SpecificLength", 0D))
                            End If
                            If SafeItem(rdr, "StartOffset", DBNull.Value) IsNot DBNull.Value Then
                                .StartOffset = TimeSpan.FromSeconds(SafeItem(Of Double)(rdr, "StartOffset", 0D))
                            End If
                            .ExtroOffset = TimeSpan.FromSeconds(SafeItem(Of Double)(rdr, "ExtroOffset", 0D))

                            ' MediaMediaId is null when the left join found no Media row, either
                            ' because the log has no MediaId or because no media matches it.
                            If SafeItem(rdr, "MediaMediaId", DBNull.Value) IsNot DBNull.Value Then
                                'Get the details form the media so the item will update if changed

                                Dim it As New LogItemTiming.MediaItemTimingClass()
                                With it
                                    .MediaId = SafeItem(Of Integer)(rdr, "MediaMediaId", 0)
                                    .ContentType = SafeItem(Of MediaContentTypesEnum)(rdr, "MediaContentType", MediaContentTypesEnum.Music)
                                    ' Container types get their timing from the media layer,
                                    ' because the joined Media columns describe the container
                                    ' itself and not the content that will play. Every other type
                                    ' is read straight from the joined columns.
                                    Select Case .ContentType
                                        Case MediaContentTypesEnum.LogLinked, MediaContentTypesEnum.Pool, MediaContentTypesEnum.PoolShuffled, MediaContentTypesEnum.AudioMultiSelect
                                            'Update the item

                                            Dim mi = _MyriadDatabase.Media.ReadItem(.MediaId, silentMode)
                                            If mi IsNot Nothing Then
                                                ' The log item's reference and estimated start are
                                                ' passed in, so related-item timing is worked out
                                                ' for this position in the log.
                                                mi.UpdateTimingFromRelated(New Date?(itm.EstimatedStartDateTimeUtc), New Integer?(StationId), itm.ItemSequence.Reference)
                                                ' The Random is seeded with the item's
                                                ' SequenceIndex, so every read of the same log
                                                ' position gives the flatten call an identically
                                                ' seeded generator. The hour-restriction station
                                                ' argument is AttributesStationId when
                                                ' SkipHourRestrictedItems is on, and 0 otherwise.
                                                Dim ml As New MediaList(mi.GetSelfAndRelatedAsFlattened(New Random(itm.ItemSequence.SequenceIndex), New Integer?(StationId), New Integer?(If(_StationSettings.Qae.SkipHourRestrictedItems, AttributesStationId, 0)), New Date?(itm.EstimatedStartDateTimeUtc), mi.RequireAllRelatedMediaItemsToBeValid), False)
                                                ' This applies only to LogLinked media that gave
                                                ' nothing playable here. It flattens again for the
                                                ' station of the first related item, using that
                                                ' station for hour restriction as well.
                                                If Not ml?.Items?.HasItems AndAlso .ContentType = MediaContentTypesEnum.LogLinked Then
                                                    'Nothing to play of the original at this station, get the linked one at the linked station so play from the listing
                                                    Dim rmi = mi.RelatedMediaItems?.FirstOrDefault
                                                    If rmi IsNot Nothing Then
                                                        'There should only be 1
                                                        Dim linkedStationId As Integer = rmi.RelatedMediaItemStationId
                                                        ml = New MediaList(mi.GetSelfAndRelatedAsFlattened(New Random(itm.ItemSequence.SequenceIndex), New Integer?(linkedStationId), New Integer?(If(_StationSettings.Qae.SkipHourRestrictedItems, linkedStationId, 0)), New Date?(itm.EstimatedStartDateTimeUtc), mi.RequireAllRelatedMediaItemsToBeValid), False)
                                                    End If
                                                End If
                                                If ml.Items.Count < 0 Then Exit Select
                                                ' With exactly one flattened item, the timing takes
                                                ' on that item's own MediaId and ContentType. With
                                                ' several items, the container's id and type stay in
                                                ' place.
                                                If ml.Items.Count = 1 Then
                                                    'Only one if  they were not shuffled, so get the 'real' content type
                                                    .MediaId = ml.Items(0).MediaItem.MediaId
                                                    .ContentType = ml.Items(0).MediaItem.ContentType
                                                End If
                                                ' Whether there was one item or many, the timing
                                                ' comes from the list's summary item, evaluated for
                                                ' AttributesStationId.
                                                Dim e As MediaItem = ml.SummaryMediaItem()
                                                .SetTimingFromMediaItem(e, New Integer?(AttributesStationId))
                                            End If

                                        Case Else
                                            ' Plain media use the joined columns directly.
                                            ' MediaEnd falls back to the media length, so Length
                                            ' 180 with a null MediaEnd gives a 180-second end.
                                            .MediaStart = TimeSpan.FromSeconds(SafeItem(Of Double)(rdr, "MediaStart", 0D))
                                            Dim length As Double = SafeItem(Of Double)(rdr, "MediaLength", 0D)
                                            .MediaEnd = TimeSpan.FromSeconds(SafeItem(Of Double)(rdr, "MediaEnd", length))
                                            .IntroStart = TimeSpan.FromSeconds(SafeItem(Of Double)(rdr, "IntroStart", 0D))
                                            .IntroEnd = TimeSpan.FromSeconds(SafeItem(Of Double)(rdr, "IntroEnd", 0D))
                                            .ExtroStart = TimeSpan.FromSeconds(SafeItem(Of Double)(rdr, "ExtroStart", 0D))
                                            .TimeStretchOption = SafeItem(Of Integer)(rdr, "TimeStretchOption", 0)
                                            .Ending = SafeItem(Of MediaEndingEnum)(rdr, "Ending", Nothing)
                                            ' Any non-blank Loops text counts as having loops.
                                            .HasLoops = Not String.IsNullOrWhiteSpace(SafeItem(rdr, "Loops", CType(Nothing, String)))
                                            Dim startDateTime As Date = SafeItem(rdr, "MediaStartDateUtc", Date.MinValue)
                                            If startDateTime > Date.MinValue Then
                                                .StartDateTime = startDateTime
                                            End If
                                            Dim endDateTime As Date = SafeItem(rdr, "MediaEndDateUtc", Date.MinValue)
                                            If endDateTime > Date.MinValue Then
                                                .EndDateTime = endDateTime
                                            End If
                                    End Select
                                End With

                                'Scheduling information
                                Dim allScheduling As Dictionary(Of Integer, MediaItemScheduling) = DbCoreShared.FillItemSchedulingFromAllSchedulingString(SafeItem(Of String)(rdr, "AllScheduling", ""))
                                ' Only the first entry's value is kept as this item's scheduling.
                                ' An empty or null XML string leaves ItemScheduling unset.
                                If allScheduling.HasItems Then
                                    it.ItemScheduling = allScheduling.FirstOrDefault.Value
                                End If

                                ' Whether or not the container lookup succeeded, the timing object
                                ' is attached here. If mi was Nothing, it carries only MediaId and
                                ' ContentType.
                                .MediaItemTiming = it

                            Else
                                ' The external-reference lookup runs only when main or advert log
                                ' settings say the media field holds an external reference, and
                                ' only for rows with no joined media.
                                If Me.StationSettings.MainLogs.MediaFieldIsExternalReference OrElse
                                Me.StationSettings.AdvertLogs.MediaFieldIsExternalReference Then
                                    'Check if there is a External ID and update the Media with it
                                    If SafeItem(rdr, "LogMediaExternalReference", CType(Nothing, String)) > "" Then
                                        'Look for the media
                                        Dim mediaId As Integer = _MyriadDatabase.Media.FindMediaIdByExternalReference(SafeItem(rdr, "LogMediaExternalReference", CType(Nothing, String)), True)
                                        ' A found id is written back to the log row. A separate
                                        ' connection is used because cnn still has rdr open.
                                        If mediaId > 0 Then
                                            'Update the Media ID
                                            Try
                                                ' LastModifiedDateUtc is set on the server with
                                                ' GETUTCDATE, so the timestamp comes from the
                                                ' database clock.
                                                Dim sqlString2 As String = "UPDATE [Log] SET MediaID=@MediaId,ItemStatus=@ItemStatus, LastModifiedDateUtc=GETUTCDATE() WHERE [Reference]=@Reference"
                                                sqlString2 = ProcessSqlString(sqlString2)
                                                Using cn2 As SqlConnection = _MyriadDatabase.GetNewDbConnection(False)
                                                    Using cmd2 As New SqlCommand(sqlString2, cn2)
                                                        ' Good is set whether it was already present,
                                                        ' UnknownExternalFile is cleared, and all other
                                                        ' status bits are kept.
                                                        Dim newItemStatus As LogItemStatusEnum = (itm.ItemStatus Or LogItemStatusEnum.Good) And Not LogItemStatusEnum.UnknownExternalFile
                                                        cmd2.Parameters.AddWithValue("@MediaId", mediaId)
                                                        cmd2.Parameters.AddWithValue("@ItemStatus", CInt(newItemStatus))
                                                        cmd2.Parameters.AddWithValue("@Reference", itm.ItemSequence.Reference)
                                                        ' The in-memory item is changed only if the UPDATE
                                                        ' touched a row. Then its status matches the
                                                        ' database, its timing is rebuilt from the found
                                                        ' media, and listeners are told the media was
                                                        ' updated.
                                                        If ExecuteNonQueryRetry(cmd2, 5, 250) > 0 Then
                                                            'No need for sync as its updated from the database
                                                            itm.ItemStatus = newItemStatus
                                                            Dim foundMediaItem As MediaItem = _MyriadDatabase.Media.ReadItem(mediaId, True)
                                                            If foundMediaItem IsNot Nothing Then
                                                                itm.MediaItemTiming = New LogItemTiming.MediaItemTimingClass(foundMediaItem, AttributesStationId)
                                                            End If
                                                            'Raise the event
                                                            RaiseEvent ItemChangedEvent(Me, New ILog.LogItemChangedEventArgs(itm.ItemSequence, ILog.ItemChangeTypeEnum.MediaItemUpdated, Nothing))

                                                        End If
                                                    End Using
                                                End Using
                                            Catch ex As Exception

                                            End Try
                                        End If
                                    End If
                                End If
                            End If

                            ' Missing values fall back to these defaults: Auto chaining, no
                            ' auto-trim, and a play rate of 1.
                            .ChainType = SafeItem(Of LogItemChainTypeEnum)(rdr, "ChainType", LogItemChainTypeEnum.Auto)
                            .Settings = SafeItem(rdr, "Settings", CType(Nothing, String))

                            .FirstInformationString = SafeItem(rdr, "InformationString1", "")
                            .FirstInformation = SafeItem(Of Single)(rdr, "Information1", 0)

                            .AutoTrimMode = SafeItem(Of LogItem.AutoTrimModeEnum)(rdr, "AutoTrimMode", LogItem.AutoTrimModeEnum.None)
                            .AutoTrim = TimeSpan.FromSeconds(SafeItem(Of Double)(rdr, "AutoTrim", 0D))
                            ' A null AutoTrimPlayRate becomes 1, not 0, so a trim rate read from
                            ' the row cannot end up as zero through a null.
                            .AutoTrimPlayRate = SafeItem(Of Double)(rdr, "AutoTrimPlayRate", 1D)

                        End With
                        ' Rows are added in the query's SequenceBase, SequenceIndex order, and
                        ' callers receive that order.
                        logItemTimings.Add(itm)
                    End While
                    rdr.Close()
                    cnn.Close()
                    Return logItemTimings
                End Using
            End Using
        Catch ex As SqlException
            ' Database and other errors both report the same resource message, passing silentMode
            ' through, and return Nothing instead of a partial list.
            ___BRDebug.ReportError(My.Resources.DatabaseResources.OpeningConnectionToDatabaseToReadLogItemsTimingText, ex, silentMode, False)
            Return Nothing
        Catch ex As Exception
            ___BRDebug.ReportError(My.Resources.DatabaseResources.OpeningConnectionToDatabaseToReadLogItemsTimingText, ex, silentMode, False)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' This check is stricter than the one in ReadItemsTiming: a zero base on either side returns
    ''' Nothing. The range and the extra filter go to PrvReadItems with a count of 0.
    ''' </summary>
    Public Function ReadItems(ByVal startSequence As LogItemSequence, ByVal endSequence As LogItemSequence, ByVal additionalInfo As LogItemAdditionalInfoEnum, ByVal additionalWhereSQL As String, silentMode As Boolean) As LogItems Implements ILog.ReadItems
        'Reads all the items in the sequences given

        If (startSequence.SequenceBase = 0 Or endSequence.SequenceBase = 0) Then
            ___BRDebug.Append("No Start Or End SequenceBase specifed when calling ReadItems", DebugMode.Warning, DebugIndent.None)
            Return Nothing
        End If

        Return PrvReadItems(startSequence, endSequence, 0, additionalInfo, additionalWhereSQL, False, silentMode)
    End Function

    ''' <summary>
    ''' The split groups and breaks between two sequences, for the play engine's split lengths.
    ''' </summary>
    Public Function ReadSplitItems(ByVal startSequence As LogItemSequence, ByVal endSequence As LogItemSequence, silentMode As Boolean) As LogItems
        ' The enum values are inserted as integers into a SQL fragment, which reaches PrvReadItems
        ' as additionalWhereSQL.
        Return ReadItems(startSequence, endSequence, LogItemAdditionalInfoEnum.None, $"[ItemType] IN ({CInt(MyriadItemTypes.Group)}, {CInt(MyriadItemTypes.Break)})", silentMode)
    End Function

    ''' <summary>
    ''' The count-based read passes Nothing as the end sequence, so numberItems alone limits the
    ''' result. A zero count or a zero start base returns Nothing. Other counts pass through without
    ''' checks.
    ''' </summary>
    Public Function ReadItems(ByVal startSequence As LogItemSequence, ByVal numberItems As Integer, ByVal additionalInfo As LogItemAdditionalInfoEnum, ByVal additionalWhereSQL As String, silentMode As Boolean) As LogItems Implements ILog.ReadItems
        'Reads all the items to the number specified from the given start sequence.

        If (startSequence.SequenceBase = 0 Or numberItems = 0) Then
            ___BRDebug.Append("No StartSequence Or numberItems specifed when calling ReadItems", DebugMode.Warning, DebugIndent.None)
            Return Nothing
        End If

        Return PrvReadItems(startSequence, Nothing, numberItems, additionalInfo, additionalWhereSQL, False, silentMode)
    End Function

End Class
