' Builds, for one station, a list of media item counts and average lengths for each item type,
' attribute type and attribute number, each split into schedulable and non-schedulable totals. The
' list is first seeded from the station's attribute definitions. The rows of a grouped attribute
' query are then merged into it, and entries are created for combinations that have no definition.
' A second query adds items lacking a type 1 attribute row to the held entry of their item type.
' Cancellation part way returns whatever has been gathered, while other errors are reported and
' returned as failures.
Imports GaldeLio.Common6
Imports GaldeLio.Common6.DatabaseMethods
Imports GaldeLio.Common6.UI
Imports GaldeLio.Licensing6
Imports GaldeLio.Licensing6.UI
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6.DatabaseMethods
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadMediaEngineCore6.ScheduleMethods
Imports GaldeLio.MyriadMediaEngineCore6.UI
Imports System.Data.SqlClient
Imports System.Threading

Namespace Schedule

    Partial Public Class Storage


        ''' <summary>
        ''' One result entry per item type, attribute type and attribute number, with totals that
        ''' are accumulated across several query rows.
        ''' </summary>
        Public Class ItemCountByAttributeStructure
            ''' <summary>
            ''' The Item's mediaType
            ''' </summary>
            Public Property ItemType As MediaItemTypes

            ''' <summary>
            ''' The AttributeType
            ''' </summary>
            Public Property AttributeType As AttributeTypeInfo.AttributesTypeEnum

            ''' <summary>
            ''' The AttributeNumber
            ''' </summary>
            Public Property AttributeNumber As Integer


            ''' <summary>
            ''' The station's own attribute definition when one matches; otherwise the held
            ''' attribute or a definition built from the enum description and number.
            ''' </summary>
            Public Property AttributeInfo As StationAttribute

            ''' <summary>
            ''' The total number of items in the database without this attribute
            ''' </summary>
            Public NonSchedulableItemCount As Integer

            ''' <summary>
            ''' The total number of mediaItems in the database with this attribute
            ''' </summary>
            Public Property SchedulableItemCount As Integer

            ''' <summary>
            ''' Count-weighted average over every merged row, kept in step with
            ''' SchedulableItemCount; stays zero when no row was merged.
            ''' </summary>
            Public Property SchedulableAverageLength As TimeSpan
            Public Property NonSchedulableAverageLength As TimeSpan

        End Class

        ''' <summary>
        ''' Merges two averages weighted by their counts, working in ticks with integer division, so
        ''' any remainder is dropped. Example: 60s over 2 items plus 120s over 1 item gives
        ''' (120+120)/3 = 80s.
        ''' </summary>
        Private Shared Function CombineAverageLength(currentAverage As TimeSpan, currentCount As Integer, addedAverage As TimeSpan, addedCount As Integer) As TimeSpan
            ' Both counts being zero would divide by zero, so the current average is kept
            ' unchanged.
            If currentCount + addedCount = 0 Then Return currentAverage
            Return TimeSpan.FromTicks((currentAverage.Ticks * currentCount + addedAverage.Ticks * addedCount) \ (currentCount + addedCount))
        End Function


        Public Async Function ReadStationsItemAllAttributesCountsAsync(stationId As Integer, ct As CancellationToken) As Task(Of ObjectResult(Of List(Of ItemCountByAttributeStructure)))


            Dim toReturn As New List(Of ItemCountByAttributeStructure)

            Dim stationAttributesId As Integer

            If _MyriadDatabase Is Nothing Then
                Return New ObjectResult(Of List(Of ItemCountByAttributeStructure)) With {.FailMessage = My.Resources.DatabaseResources.NoDatabaseObjectText}
            Else
                ' The queries are filtered by this attributes id. The held and synthesised
                ' attributes are still built with the raw stationId.
                stationAttributesId = _MyriadDatabase.GetStationAttributesId(stationId)
            End If

            Try
                Using coreDBConnection As SqlConnection = Await _MyriadDatabase.GetNewDbConnectionAsync(ct)

                    ' Seeded entries start at zero, so every defined attribute appears in the
                    ' result even when no media use it.
                    Dim stationAttributes As List(Of StationAttribute) = _MyriadDatabase.ReadStationAttributes(stationAttributesId, MediaItemTypes.Nothing, AttributeTypeInfo.AttributesTypeEnum.Nothing, True)

                    ' Sorted the same way as the SQL ORDER BY. Entries added later for undefined
                    ' combinations are appended after these, out of that order.
                    For Each attribute As StationAttribute In stationAttributes.OrderBy(Function(i) i.ItemType).ThenBy(Function(i) i.AttributeType).ThenBy(Function(i) i.AttributeNumber)

                        toReturn.Add(New ItemCountByAttributeStructure With {.ItemType = attribute.ItemType, .AttributeType = attribute.AttributeType, .AttributeNumber = attribute.AttributeNumber, .AttributeInfo = attribute})
                    Next

                    Try

                        ' The left joins keep media that have no attribute or scheduling row,
                        ' giving null attribute columns. Grouping also by ItemStatus means one
                        ' combination can arrive as several rows, which is why rows are merged
                        ' rather than assigned. NotSchedulable is 1 only when a scheduling row of
                        ' type 1 has NumericValue 1.
                        Dim commandString As String =
                                           "SELECT Media.ItemType, MediaAttributes.AttributeType,MediaAttributes.AttributeNumber, 
COUNT(Media.MediaId) AS Count,
AVG( IIF(Media.MediaStart is null, Media.ExtroStart,Media.extrostart-Media.MediaStart)) as AverageLength
,IIF(MediaScheduling.NumericValue=1,1,0) as NotSchedulable

FROM Media 
    LEFT OUTER JOIN MediaAttributes ON Media.MediaId = MediaAttributes.MediaId AND ((MediaAttributes.StationId=@StationId))
	LEFT OUTER JOIN MediaScheduling ON Media.MediaId = MediaScheduling.MediaId AND ((MediaScheduling.StationId=@StationId) AND (MediaScheduling.SchedulingItemType = 1))
GROUP BY Media.ItemStatus, Media.ItemType, MediaAttributes.AttributeType, MediaAttributes.AttributeNumber,IIF(MediaScheduling.NumericValue=1,1,0)
HAVING         (ItemStatus is NULL or ItemStatus<>@NotItemStatus)
ORDER BY ItemType,AttributeType,AttributeNumber"

                        Dim readBasicInfoCommand As New SqlCommand(commandString, coreDBConnection)


                        Using readBasicInfoCommand

                            ' Bound to the attributes id; the same value fills every @StationId in
                            ' the query.
                            readBasicInfoCommand.Parameters.AddWithValue("@Stationid", stationAttributesId)
                            readBasicInfoCommand.Parameters.Add("@NotItemStatus", SqlDbType.Int).Value = 32768

                            ' Only this first query goes through the retrying reader helper; the
                            ' second query calls ExecuteReaderAsync directly.
                            Using resultReader As SqlDataReader = Await DatabaseMethods.ExecuteReaderRetryAsync(readBasicInfoCommand, ct, 5, 250)

                                Do While Await resultReader.ReadAsync(ct)

                                    ' Null columns from the outer joins fall back to these
                                    ' defaults. Media with no attribute row therefore gather under
                                    ' attribute type 0, number 0 for their item type.
                                    Dim currentItemType As MediaItemTypes = SafeItem(resultReader, NameOf(ItemCountByAttributeStructure.ItemType), MediaItemTypes.Nothing)
                                    Dim currentAttributeType As AttributeTypeInfo.AttributesTypeEnum = SafeItem(resultReader, NameOf(ItemCountByAttributeStructure.AttributeType), 0)
                                    Dim currentAttributeNumber As Integer = SafeItem(resultReader, NameOf(ItemCountByAttributeStructure.AttributeNumber), 0)

                                    ' Returns -1 when no entry yet exists for this combination.
                                    Dim toUpdateIndexNumber As Integer = toReturn.FindIndex(Function(i) i.ItemType = currentItemType AndAlso i.AttributeType = currentAttributeType AndAlso i.AttributeNumber = currentAttributeNumber)

                                    If toUpdateIndexNumber < 0 Then

                                        Dim newAttribute As StationAttribute = stationAttributes.FirstOrDefault(Function(i) i.ItemType = currentItemType AndAlso i.AttributeType = currentAttributeType AndAlso i.AttributeNumber = currentAttributeNumber)

                                        ' Reached when the database holds a combination that the
                                        ' station definitions do not include.
                                        If newAttribute Is Nothing Then
                                            'Since mediaStatus in Slate is no longer an attribute but is in Myriad it is being used differently. 
                                            If currentAttributeType = 1 AndAlso currentAttributeNumber = 0 Then

                                                newAttribute = MediaEngCoreShared.GetHeldAttribute(stationId, currentItemType)

                                            Else
                                                ' The name is built from the enum description plus
                                                ' the number, for example a description followed by
                                                ' " 3".
                                                newAttribute = New StationAttribute(stationId, currentItemType, currentAttributeType, currentAttributeNumber, $"{EnumFunctions.EnumDescription(currentAttributeType)} {currentAttributeNumber}")

                                            End If
                                        End If

                                        toReturn.Add(New ItemCountByAttributeStructure With {.ItemType = currentItemType, .AttributeType = currentAttributeType, .AttributeNumber = currentAttributeNumber, .AttributeInfo = newAttribute})

                                        ' The new entry is the last one, so its index is Count -
                                        ' 1.
                                        toUpdateIndexNumber = toReturn.Count - 1

                                    End If

                                    With toReturn(toUpdateIndexNumber)

                                        Dim recordCount As Integer = SafeItem(resultReader, "Count", 0)

                                        ' The query value is read as seconds; a null average
                                        ' becomes 0.0.
                                        Dim averageAudioDuration As TimeSpan = TimeSpan.FromSeconds(SafeItem(resultReader, "AverageLength", 0.0))


                                        ' The Integer 0 or 1 is converted to Boolean, so any
                                        ' non-zero value counts as non-schedulable.
                                        If SafeItem(resultReader, "NotSchedulable", 0) Then
                                            ' The average is combined before the count is
                                            ' increased, because CombineAverageLength needs the
                                            ' count from before this row.
                                            .NonSchedulableAverageLength = CombineAverageLength(.NonSchedulableAverageLength, .NonSchedulableItemCount, averageAudioDuration, recordCount)
                                            .NonSchedulableItemCount += recordCount
                                        Else
                                            .SchedulableAverageLength = CombineAverageLength(.SchedulableAverageLength, .SchedulableItemCount, averageAudioDuration, recordCount)
                                            .SchedulableItemCount += recordCount

                                        End If

                                    End With

                                Loop

                            End Using

                        End Using

                        ' Counts, per item type, the media that have no type 1 attribute row for
                        ' this station, excluding the same item status as the first query.
                        Dim commandString2 As String = "SELECT 
    M.ItemType,
    COUNT(*) AS MissingAttributeCount
FROM Media AS M
LEFT JOIN MediaAttributes AS MA
    ON MA.MediaID     = M.MediaID
   AND MA.StationID   = @StationID
   AND MA.AttributeType = 1
WHERE 
    COALESCE(M.ItemStatus, 0) <> @NotItemStatus
    AND MA.MediaID IS NULL  -- no matching attribute row (type 1) for this station
GROUP BY 
    M.ItemType
ORDER BY 
    M.ItemType;"

                        Dim readHeldItemsCommand As New SqlCommand(commandString2, coreDBConnection)


                        Using readHeldItemsCommand

                            readHeldItemsCommand.Parameters.AddWithValue("@StationID", stationAttributesId)
                            readHeldItemsCommand.Parameters.Add("@NotItemStatus", SqlDbType.Int).Value = 32768

                            Using resultReader As SqlDataReader = Await readHeldItemsCommand.ExecuteReaderAsync(ct)

                                Do While Await resultReader.ReadAsync(ct)

                                    Dim currentItemType As MediaItemTypes = SafeItem(resultReader, NameOf(ItemCountByAttributeStructure.ItemType), CType(0, MediaItemTypes))

                                    Select Case currentItemType
                                        ' Only these four item types are added to the held
                                        ' entries; rows for other types are skipped.
                                        Case MediaItemTypes.Audio, MediaItemTypes.Video, MediaItemTypes.StationID, MediaItemTypes.MusicTrack

                                            Dim itemCount As Integer = SafeItem(resultReader, "MissingAttributeCount", 0)

                                            If itemCount > 0 Then

                                                ' Matches the held attribute entry (type 1,
                                                ' number 0) of that item type.
                                                Dim existing As ItemCountByAttributeStructure = toReturn.FirstOrDefault(Function(i) i.ItemType = currentItemType AndAlso i.AttributeType = 1 AndAlso i.AttributeNumber = 0)

                                                ' The first query may already have created the held
                                                ' entry, either from a definition or from a row with
                                                ' type 1, number 0.
                                                If existing IsNot Nothing Then
                                                    ' Only the count changes here;
                                                    ' NonSchedulableAverageLength is left as it was,
                                                    ' because this query returns no lengths.
                                                    existing.NonSchedulableItemCount += itemCount
                                                Else
                                                    ' Added as the held attribute (type 1, number 0)
                                                    ' when no held entry exists for the item type.
                                                    Dim newAttribute As New ItemCountByAttributeStructure With {.ItemType = currentItemType, .AttributeInfo = MediaEngCoreShared.GetHeldAttribute(stationId, currentItemType), .AttributeType = 1, .AttributeNumber = 0, .SchedulableItemCount = 0, .NonSchedulableItemCount = itemCount, .SchedulableAverageLength = TimeSpan.Zero, .NonSchedulableAverageLength = TimeSpan.Zero}

                                                    ' New held entries have zero averages and a
                                                    ' schedulable count of zero.
                                                    toReturn.Add(newAttribute)

                                                End If

                                            End If

                                    End Select

                                Loop

                            End Using
                        End Using

                    Catch ex As OperationCanceledException
                        ' The list is seeded before any query runs, so it is empty here only when
                        ' the station has no definitions and no row has been merged yet. Otherwise
                        ' the partial counts are returned as a success.
                        If toReturn.Count = 0 Then
                            Return New ObjectResult(Of List(Of ItemCountByAttributeStructure))() With {.FailMessage = My.Resources.DatabaseResources.CancelledBeforeAnyCountsWereReadText}
                        Else
                            Return New ObjectResult(Of List(Of ItemCountByAttributeStructure))(toReturn)
                        End If
                    Catch ex As Exception
                        ' ReportError supplies the message that is returned with the exception.
                        Dim failMessage As String = ReportError($"reading basic database mediaItem counts", ex, True, False)
                        Return New ObjectResult(Of List(Of ItemCountByAttributeStructure))(failMessage, ex)
                    End Try

                End Using

                ' Reached only once both queries have finished and the connection has been
                ' disposed.
                Return New ObjectResult(Of List(Of ItemCountByAttributeStructure))(toReturn)

            Catch ex As OperationCanceledException
                ' Cancellation while the connection opens or the definitions are read returns a
                ' result built with no list and no message.
                Return New ObjectResult(Of List(Of ItemCountByAttributeStructure))()
            Catch ex As Exception
                ' Covers failures while opening the connection or reading the station attributes,
                ' before the inner Try is entered.
                Dim failMessage As String = ReportError("opening a connection to the database to reads the Station Attributes", ex, True, False)
                Return New ObjectResult(Of List(Of ItemCountByAttributeStructure))(failMessage, ex)
            End Try

        End Function

    End Class

End Namespace
