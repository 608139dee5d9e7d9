' Two asynchronous reads for a partial log class turn scheduled log data into per-period counts.
' The first builds a grid of day rows aligned to whole weeks. It then queries log entries that
' match one item type and one attribute value, and counts each entry into the row for its local
' date and hour. The second starts an artist-count read and an hour-count read at the same time
' and waits for both. It then merges them with in-memory category item counts into one summary per
' category. Failures come back as an ObjectResult carrying a fail message or a reported exception.
Imports System.ComponentModel
Imports System.Threading
Imports GaldeLio.Common6
Imports GaldeLio.Common6.DatabaseMethods
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadMediaEngineCore6.AttributeTypeInfo
Imports GaldeLio.MyriadDatabaseCore6.MyriadLog

Partial Public Class MyriadLog
    Implements ILog, INotifyPropertyChanged

  ''' <summary>
  ''' Needs MyriadDatabase set, a non-negative StationId, an advert, song or link item type, and a
  ''' start date that is not the default. The returned list holds seven day rows per covered week,
  ''' with a blank row between weeks. A row is appended at the end for any entry whose local date
  ''' has no grid row.
  ''' </summary>
  Public Async Function ReadScheduledLogAttributeHistoryAsync(startDateLocal As Date, endDateLocal As Date,
                                                            itemType As MediaItemTypes,
                                                            attributeType As AttributesTypeEnum,
                                                            attributeNumber As Integer, onlyGoodStatusItems As Boolean, ct As CancellationToken) As Task(Of ObjectResult(Of List(Of ItemDayHourCount)))

    If MyriadDatabase Is Nothing Then Return New ObjectResult(Of List(Of ItemDayHourCount)) With {.FailMessage = My.Resources.DatabaseResources.DatabaseNotSetText}
    If StationId < 0 Then Return New ObjectResult(Of List(Of ItemDayHourCount)) With {.FailMessage = My.Resources.DatabaseResources.StationidNotSetText}

    ' The empty Case lets the three supported types carry on, and every other type fails here.
    Select Case itemType
      Case MediaItemTypes.Advert, MediaItemTypes.Song, MediaItemTypes.Link
      Case Else
        Return New ObjectResult(Of List(Of ItemDayHourCount)) With {.FailMessage = My.Resources.DatabaseResources.ItemHistoryCanOnlyBeDisplayedForSongsLinksAdvertsText}
    End Select

    If startDateLocal = Nothing Then Return New ObjectResult(Of List(Of ItemDayHourCount)) With {.FailMessage = My.Resources.DatabaseResources.StartDateNotSetText}

    Try
      Using con = Await MyriadDatabase.GetNewDbConnectionAsync(ct)

        If con Is Nothing Then Return New ObjectResult(Of List(Of ItemDayHourCount)) With {.FailMessage = My.Resources.DatabaseResources.CouldNotGetConnectionToDatabaseText}
        ' A cancellation seen after connecting returns a result built without a list, as the later
        ' cancellation paths do.
        If ct.IsCancellationRequested = True Then Return New ObjectResult(Of List(Of ItemDayHourCount))

        'We always need to add the starttime to the end as the data doesn't necessarily go to the end of the week.
        'Even then, we show the end of the week
        Dim startDateLocalAdjusted As Date

        startDateLocalAdjusted = StartOfWeek(startDateLocal)
        ' Marks the week start as local time so that the conversion to UTC for the sequence bounds
        ' treats it as local.
        If startDateLocalAdjusted.Kind = DateTimeKind.Unspecified Then startDateLocalAdjusted = Date.SpecifyKind(startDateLocalAdjusted, DateTimeKind.Local)

        Dim endDateLocalAdjusted As Date

        endDateLocalAdjusted = StartOfWeek(endDateLocal).AddDays(7)
        ' Moving to the next week's start and stepping back one second makes the range end
        ' inclusive. If StartOfWeek returns midnight on day D, the end is D+6 at 23:59:59.
        endDateLocalAdjusted = endDateLocalAdjusted.AddSeconds(-1)
        If endDateLocalAdjusted.Kind = DateTimeKind.Unspecified Then endDateLocalAdjusted = Date.SpecifyKind(endDateLocalAdjusted, DateTimeKind.Local)

        Dim dlyHourCount As List(Of ItemDayHourCount)

        'This list holds a row for each day of the weeks covered, with a blank line between the weeks.
        dlyHourCount = New List(Of ItemDayHourCount)
        Dim counter As Date = startDateLocalAdjusted
        Dim dayCount As Integer

        ' Each pass adds seven rows and moves counter to the next week's start. For a two-week
        ' range that gives 7 rows, a blank row, then 7 rows, 15 in all. After the second week
        ' counter is start+14 days, past the end of start+14 days minus one second, so no trailing
        ' blank row is added.
        While counter <= endDateLocalAdjusted
          For dayCount = 1 To 7
            dlyHourCount.Add(New ItemDayHourCount With {.ScheduledDate = counter})
            counter = counter + TimeSpan.FromDays(1)
          Next dayCount

          If counter < endDateLocalAdjusted Then

            'Add an empty line between weeks
            dlyHourCount.Add(New ItemDayHourCount)

          End If

        End While

        Dim strSql As String
        Dim SelectCommand As SqlClient.SqlCommand
        Dim rdr As SqlClient.SqlDataReader

        'Get the actual history log entries that schedule the item
        strSql = "SELECT [Log].SequenceBase FROM [Log] 
WHERE [Log].ItemType=@ItemType 
and [Log].SequenceBase>=@StartSequence AND [Log].SequenceBase<=@EndSequence"

        If onlyGoodStatusItems = True Then
          strSql += " AND [Log].ItemStatus=@itemStatus  "
        End If

        ' The attribute column is chosen by the enum value plus one, so a value of 0 selects
        ' Information1. Only an integer is formatted into the SQL, and the attribute value itself
        ' is passed as a parameter.
        strSql += String.Format(" AND Information{0}=@Information", CInt(attributeType) + 1)

        strSql += " ORDER BY [Log].SequenceBase,[Log].SequenceIndex "
        strSql = ProcessSqlString(strSql)

        SelectCommand = New SqlClient.SqlCommand(strSql, con)

        Using SelectCommand

          SelectCommand.Parameters.AddWithValue("@ItemType", CInt(itemType))
          SelectCommand.Parameters.AddWithValue("@Information", attributeNumber)
          ' Both bounds are converted to UTC before being turned into sequence bases, and the
          ' WHERE clause includes both ends.
          SelectCommand.Parameters.AddWithValue("@StartSequence", LogItemSequence.GetSequenceBaseFromUtcDateTime(startDateLocalAdjusted.ToUniversalTime))
          SelectCommand.Parameters.AddWithValue("@EndSequence", LogItemSequence.GetSequenceBaseFromUtcDateTime(endDateLocalAdjusted.ToUniversalTime))
          ' This parameter is added under the same condition as the ItemStatus clause, so the two
          ' stay paired.
          If onlyGoodStatusItems = True Then SelectCommand.Parameters.AddWithValue("@itemStatus", LogItemStatusEnum.Good)

          Try
            rdr = Await SelectCommand.ExecuteReaderAsync(ct)

            Using rdr
              Dim rowToUpdate As ItemDayHourCount
              Dim timeLocal As DateTime

              rowToUpdate = Nothing

              While Await rdr.ReadAsync(ct)

                ' A missing SequenceBase reads as 0 through SafeItem's default. The sequence base
                ' is turned back into UTC and then into local time so it matches the local dates
                ' in the grid.
                timeLocal = LogItemSequence.GetUtcDateTimeFromSequenceBase(SafeItem(Of Integer)(rdr, "SequenceBase", 0)).ToLocalTime

                ' Rows arrive ordered by SequenceBase, so entries on the same day reuse the cached
                ' row. When the cache is Nothing, the comparison yields Nothing, which If treats
                ' as False, and the cache stays Nothing.
                If rowToUpdate?.ScheduledDate <> timeLocal.Date Then rowToUpdate = Nothing

                If rowToUpdate Is Nothing Then

                  ' The lookup matches the local date and also requires a non-Nothing HourCount. A
                  ' date outside the grid, such as one shifted across a boundary by the local
                  ' conversion, gets a new row appended after the grid.
                  rowToUpdate = dlyHourCount.Where(Function(row) row.ScheduledDate = timeLocal.Date AndAlso row.HourCount IsNot Nothing).FirstOrDefault
                  If rowToUpdate Is Nothing Then
                    rowToUpdate = New ItemDayHourCount With {.ScheduledDate = timeLocal.Date}
                    dlyHourCount.Add(rowToUpdate)
                  End If

                End If

                ' HourCount is indexed by local hour, 0 to 23. The first hit in an hour creates an
                ' entry built with 1 as its first argument. An entry whose play count is 0 is set
                ' to 1, and any other entry is incremented, so each log entry adds one play.
                If rowToUpdate.HourCount(timeLocal.Hour) Is Nothing Then
                  rowToUpdate.HourCount(timeLocal.Hour) = New ItemDayHourCount.HourCountClass(1, 0)
                ElseIf rowToUpdate.HourCount(timeLocal.Hour).ItemPlayCount = 0 Then
                  rowToUpdate.HourCount(timeLocal.Hour).ItemPlayCount = 1
                Else
                  rowToUpdate.HourCount(timeLocal.Hour).ItemPlayCount += 1
                End If

              End While

            End Using

          Catch ex As TaskCanceledException

            ' A cancelled read returns a result with no list rather than reporting an error.
            Return New ObjectResult(Of List(Of ItemDayHourCount))

          Catch ex As Exception

            ' The reported error text becomes the result's message, with the exception attached.
            Dim err As New ObjectResult(Of List(Of ItemDayHourCount))(___BRDebug.ReportError("reading the Scheduled Log History from the database", ex, True, False), ex)
            Return err

          End Try

        End Using

        ' Cancellation is checked once more after reading, so a cancelled call returns no partial
        ' grid.
        If ct.IsCancellationRequested = True Then Return New ObjectResult(Of List(Of ItemDayHourCount))

        'Return
        Return New ObjectResult(Of List(Of ItemDayHourCount))(dlyHourCount)

      End Using

    Catch ex As OperationCanceledException
      Return New ObjectResult(Of List(Of ItemDayHourCount))

    Catch ex As Exception
      Dim err As New ObjectResult(Of List(Of ItemDayHourCount))(___BRDebug.ReportError("opening a connection to the database to read the Scheduled Log History", ex, True, False), ex)
      Return err

    End Try

  End Function

  ''' <summary>
  ''' Uses _AttributesStationId, not StationId. The hour and play counts cover only the week that
  ''' contains startDateLocal. Any exception, including one thrown by either awaited task, is
  ''' reported and returned as a failed result.
  ''' </summary>
  Public Async Function ReadCategoryAnalysisSummaryAsync(startDateLocal As Date, endDateLocal As Date, itemType As MediaItemTypes, ct As CancellationToken) As Task(Of ObjectResult(Of Schedule.CategoriesAnalysisResults))

        Try

            Dim tasks As List(Of Task)

            tasks = New List(Of Task)

            Dim artistCountsTask As Task(Of ObjectResult(Of List(Of Schedule.Storage.ReadStationArtistCountsResult)))
            artistCountsTask = MyriadDatabase.ScheduleStorage.ReadStationArtistCountByAttributeAsync(_AttributesStationId,
                                                                                        itemType,
                                                                                        AttributesTypeEnum.Category,
                                                                                        ct)
            tasks.Add(artistCountsTask)

            Dim hourCountsTask As Task(Of ObjectResult(Of List(Of ReadAttributesCountResult)))
            Dim startWeekUTC As Date
            Dim endWeekUTC As Date
            'Find out how many different hours each category appears on
            startWeekUTC = StartOfWeek(startDateLocal).ToUniversalTime
            ' The window runs from the week start to seven days later minus one minute, so a start
            ' of D at 00:00 UTC ends at D+6 23:59.
            endWeekUTC = startWeekUTC.AddDays(7).AddMinutes(-1)
            hourCountsTask = ReadAttributeCountsForHoursAsync(startWeekUTC, endWeekUTC, CType(itemType, MyriadItemTypes), ReadAttributeCountsEnum.Category, ct)
            tasks.Add(hourCountsTask)

            ' If either task faults, this Await throws and control goes to the Catch below.
            Await Task.WhenAll(tasks)

            'In-memory library stuff
            MyriadDatabase.ScheduleStorage.ReadStationsItemCounts(_AttributesStationId, False)
            Dim readCountResults As List(Of Schedule.Storage.ItemCountStructure)
            readCountResults = MyriadDatabase.ScheduleStorage.GetAllCategoryInfoForItemType(_AttributesStationId, itemType)

            Dim artistCountResults As List(Of Schedule.Storage.ReadStationArtistCountsResult)
            artistCountResults = artistCountsTask.Result.Result
            ' A Nothing list from the artist read is treated as failure, and that read's fail
            ' message is passed on.
            If artistCountResults Is Nothing Then Return New ObjectResult(Of Schedule.CategoriesAnalysisResults) With {.FailMessage = artistCountsTask.Result.FailMessage}

            Dim playsOnMoreThanOneHourCounts As List(Of ReadAttributesCountResult)
            playsOnMoreThanOneHourCounts = hourCountsTask.Result.Result
            If playsOnMoreThanOneHourCounts Is Nothing Then Return New ObjectResult(Of Schedule.CategoriesAnalysisResults) With {.FailMessage = hourCountsTask.Result.FailMessage}

            Dim result As New Schedule.CategoriesAnalysisResults
            result.Categories = New List(Of Schedule.CategoryAnalysisSummary)
            Dim summary As Schedule.CategoryAnalysisSummary

            For Each Item In readCountResults

                ' For an empty category, an existing summary with the same number is zeroed.
                ' Otherwise nothing is added, so a category with no items does not appear unless
                ' it was added earlier.
                summary = result.Categories.FirstOrDefault(Function(c) c.CategoryNumber = Item.ItemCategory)
                Dim aArtistCount As Schedule.Storage.ReadStationArtistCountsResult
                Dim aPlayCount As ReadAttributesCountResult

                If Item.GetAllItemsCount = 0 Then
                    If summary IsNot Nothing Then
                        summary.SchedulableItemCount = 0
                        summary.NonSchedulableItemCount = 0
                        summary.ArtistCount = 0
                        summary.UsedInHoursPerWeekCount = 0
                        summary.TotalPlaysCountPerWeek = 0
                    End If
                    Continue For
                End If

                aArtistCount = artistCountResults.FirstOrDefault(Function(a) a.AttributeNumber = Item.ItemCategory)
                aPlayCount = playsOnMoreThanOneHourCounts.FirstOrDefault(Function(c) c.AttributeNumber = Item.ItemCategory)

                ' A category missing from the artist or hour results gets 0 for those counts, not
                ' a failure.
                summary = New Schedule.CategoryAnalysisSummary With {.CategoryNumber = Item.ItemCategory,
                                                               .Attribute = MyriadDatabase.GetStationAttribute(_AttributesStationId, itemType, AttributesTypeEnum.Category, Item.ItemCategory),
                      .SchedulableItemCount = Item.DeckItemCount,
                      .NonSchedulableItemCount = Item.NonSchedulableItemCount,
                      .ArtistCount = If(aArtistCount IsNot Nothing, aArtistCount.UniqueArtistCount, 0),
                      .UsedInHoursPerWeekCount = If(aPlayCount?.HourCount, 0), .TotalPlaysCountPerWeek = If(aPlayCount?.PlayCount, 0)}
                result.Categories.Add(summary)

            Next

            ' Without this sort, categories keep the order returned by
            ' GetAllCategoryInfoForItemType.
            If MyriadDatabase.DatabaseSettings.Media.SortAttributesAlphabetically = True Then
                'Sort the categories alphabetically
                result.Categories = result.Categories.OrderBy(Function(cat) cat.Attribute.Name).ToList

            End If

            Return New ObjectResult(Of Schedule.CategoriesAnalysisResults)(result)

        Catch ex As Exception
            Dim err As New ObjectResult(Of Schedule.CategoriesAnalysisResults)(___BRDebug.ReportError("reading the Category Analysis Summary", ex, True, False), ex)
            Return err

        End Try

  End Function

End Class
