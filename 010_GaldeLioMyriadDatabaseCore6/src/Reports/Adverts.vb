' Builds two hour-by-day advert reports from a Myriad log for a date range, as lists of
' AdvertReportDay rows made of AdvertReportCell cells. ReadLogAdvertInformationAsync lays out a
' grid widened to whole weeks, with 24 hour cells per day. It then walks the log's display items
' and writes, into the day and hour of each break, how many items came before the next break.
' ReadLogAdvertSchedulingAchievedAsync widens the range to whole local days and reads the matching
' adverts from the database. For each day it emits a heading row and one row per advert comparing
' plays in the log with plays required by the advert line's weekly schedule. Both methods report
' progress and stop on cancellation.
Imports GaldeLio.Common6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6.Adverts
Imports GaldeLio.MyriadMediaEngineCore6


Namespace Reports
Public Class Adverts

    ''' <summary>
    ''' Result of the busy grid read: Breaks holds all rows in display order, and
    ''' HighlightBusyMaxRead is the largest count written to any cell, staying 0 when none is
    ''' written.
    ''' </summary>
    Public Class LogAdvertInformationResult
        Public Property Breaks As List(Of AdvertReportDay)
        Public Property HighlightBusyMaxRead As Integer
    End Class
    ''' <summary>
    ''' Rows come out as one header separator, then a day row per local date, with a separator row
    ''' before each new week; each row has 24 cells indexed by local hour.
    ''' </summary>
    Public Shared Async Function ReadLogAdvertInformationAsync(log As MyriadLog, searchParams As ReadAdvertsParams, viewType As AdvertReportViewTypeEnum, progress As ProgressClass, ct As Threading.CancellationToken) As Task(Of LogAdvertInformationResult)

        Dim startUtc As Date = searchParams.StartDateUtc
        Dim startLocal = startUtc.ToLocalTime
        Dim endUtc As Date = searchParams.EndDateUtc
        Dim endLocal = endUtc.ToLocalTime
        ' Holds the sequence base of the most recent break; until a break is seen it is 0, so any
        ' count gathered before the first break is placed only if that base maps to a date in the
        ' grid.
        Dim lastBreakSequenceBase As Integer

        Dim result As New LogAdvertInformationResult
        result.Breaks = New List(Of AdvertReportDay)

        ' A MinValue start date gives an empty result: no rows and a zero maximum.
        If startLocal.Date = Date.MinValue Then
            ' Not implemented
            Return result
        Else
            ' Widens the range to whole weeks, from the start of the start's week to the last
            ' second of the end's week; e.g. with weeks starting Monday, Wednesday 3rd to Tuesday
            ' 9th becomes Monday 1st 00:00 to Sunday 14th 23:59:59.
            startlocal = startLocal.StartOfWeek.Date
            endlocal = EndLocal.StartOfWeek.Date.AddDays(7).AddSeconds(-1)

            Dim rowHead As New AdvertReportDay
            rowHead.IsSeparator = True
            For i = 0 To 23
                rowhead.Cells.Add(New AdvertReportCell With {.IsSeparator = True})
            Next
            result.Breaks.Add(rowHead)

            Dim rowDate As Date = startLocal
            ' Adds a day row, then advances a day; the exit test runs before the separator test,
            ' so a separator goes between weeks but never after the last day.
            While True
                Dim row As New AdvertReportDay
                For i = 0 To 23
                    row.Cells.Add(New AdvertReportCell)
                Next
                row.RowCaption = rowDate.ToShortDateString
                ' DateLocal is the key later used to find the row for a break's date.
                row.DateLocal = rowDate
                result.Breaks.Add(row)

                rowDate += TimeSpan.FromDays(1)
                If rowDate > endLocal Then Exit While
                If rowDate = rowDate.StartOfWeek Then ' Must be monday
                    row = New AdvertReportDay
                    row.IsSeparator = True
                    For i = 0 To 23
                        row.Cells.Add(New AdvertReportCell With {.IsSeparator = True})
                    Next
                    result.Breaks.Add(row)
                End If

            End While

            ' Read some log items
            rowDate = startLocal

            ' The log is read over the caller's original UTC range, not the widened weeks, so days
            ' added by widening keep empty cells.
            Dim logSequenceStart As New LogItemSequence(LogItemSequence.GetSequenceBaseFromUtcDateTime(searchParams.StartDateUtc), 0)
            Dim logSequenceEnd As New LogItemSequence(LogItemSequence.GetSequenceBaseFromUtcDateTime(searchParams.EndDateUtc), 0)

            Dim readResult = Await Log.ReadDisplayItemsAsync(logSequenceStart, logSequenceEnd, ct, False)
            Dim liDisplay = readResult

            ' busyCounter counts qualifying items since the last break; busyDate holds the
            ' previous counted item's local reference time so repeats can be ignored.
            Dim busyCounter As Integer = 0
            Dim busyDate As Date = Nothing
            If liDisplay?.LogItems IsNot Nothing Then
                For i = 0 To liDisplay.LogItems.Count - 1

                    If ct.IsCancellationRequested Then
                        Exit For
                    End If

                    If progress IsNot Nothing Then
                        ' Progress is updated every tenth item (i = 1, 11, 21 and so on) as a
                        ' percentage of all items read.
                        If i Mod 10 = 1 Then progress.CurrentActionProgress = i / liDisplay.LogItems.Count * 100
                    End If

                    Dim li = liDisplay.LogItems(i)

                    Select Case li.ItemType
                        Case MyriadItemTypes.Song, MyriadItemTypes.Promo
                            Select Case viewType
                                Case AdvertReportViewTypeEnum.BreaksInLog
                                    ' In BreaksInLog mode, items without a reference time each
                                    ' count; items with one count only when it differs from the
                                    ' previous item's, so a run sharing one reference time counts
                                    ' once.
                                    If IsDBNull(li.ReferenceDateTimeUtc) Then
                                        busyCounter += 1
                                    Else

                                        Dim logItemdate = li.ReferenceDateTimeUtc.ToLocalTime

                                        If logItemdate = busyDate Then
                                        Else
                                            busyCounter += 1
                                        End If
                                        busyDate = logItemdate
                                    End If

                                Case AdvertReportViewTypeEnum.AdvertsInLog
                                    ' In AdvertsInLog mode an item counts only if its status has
                                    ' the Good bit set, it is a promo, and it passes each filter
                                    ' the search enables.
                                    If (li.ItemStatus And LogItemStatusEnum.Good) Then
                                    Else
                                        Continue For
                                    End If
                                    If li.ItemType = MyriadItemTypes.Promo Then ' Only want adverts. This excludes indents and PAs
                                    Else
                                        Continue For
                                    End If
                                    If searchParams.UseAdvertiserName Then
                                        If li.Artists Is Nothing OrElse li.Artists(0).ArtistName <> searchParams.AdvertiserName Then
                                            Continue For
                                        End If
                                    End If

                                    If searchParams.UseCategory Then
                                        ' The category filter applies only to items that have a
                                        ' MediaItem; items without one pass it.
                                        If li.MediaItem IsNot Nothing Then
                                            If li.MediaItem.GetFirstAttribute(log.AttributesStationId, AttributeTypeInfo.AttributesTypeEnum.Media) <> searchParams.CategoryNumber Then
                                                Continue For
                                            End If
                                        End If
                                    End If

                                    If searchParams.UseMediaRange Then
                                        ' The media ID range is inclusive at both ends.
                                        If li.MediaId < searchParams.StartMediaId OrElse li.MediaId > searchParams.EndMediaId Then
                                            Continue For
                                        End If
                                    End If
                                    busyCounter += 1

                                ' Any other view type counts nothing, so all cells stay empty.
                                Case Else
                                    Continue For

                            End Select

                        ' On a break, the count gathered since the previous break is written to
                        ' the previous break's local date and hour; e.g. a break in the 14:00 hour
                        ' followed by three counted promos puts 3 in cell 14 of that day when the
                        ' next break arrives.
                        Case MyriadItemTypes.Break
                            If busyCounter > 0 Then
                                Dim brakeSequenceStart = LogItemSequence.GetUtcDateTimeFromSequenceBase(lastBreakSequenceBase).ToLocalTime.Date

                                ' Find the row matching this date
                                Dim row = result.Breaks.Where(Function(d) d.DateLocal = brakeSequenceStart).FirstOrDefault
                                If row IsNot Nothing Then
                                    ' The cell is replaced, not added to, so a later break in the
                                    ' same hour overwrites an earlier one; counts whose date has
                                    ' no row are dropped.
                                    row.Cells(LogItemSequence.GetUtcDateTimeFromSequenceBase(lastBreakSequenceBase).ToLocalTime.Hour) = New AdvertReportCell With {.CellCaption = busyCounter}
                                    If busyCounter > result.HighlightBusyMaxRead Then
                                        result.HighlightBusyMaxRead = busyCounter
                                    End If
                                End If
                            End If
                            ' This break becomes the one that following items are counted against,
                            ' with the counter and repeat tracking reset.
                            lastBreakSequenceBase = li.SequenceBase
                            busyCounter = 0
                            busyDate = Nothing

                        Case Else
                            ' Any other item resets busyDate, so a later item repeating the last
                            ' reference time counts again.
                            busyDate = Nothing

                    End Select


                Next

            End If

            ' Cancellation returns Nothing rather than a partial grid, so callers must handle both
            ' Nothing and the empty result.
            If ct.IsCancellationRequested Then Return Nothing

            ' Flushes the count gathered after the last break, using the same placement rules as
            ' inside the loop.
            If busyCounter > 0 Then
                Dim brakeSequenceStart = LogItemSequence.GetUtcDateTimeFromSequenceBase(lastBreakSequenceBase).ToLocalTime.Date

                ' Find the row matching this date
                Dim row = result.Breaks.Where(Function(d) d.DateLocal = brakeSequenceStart).FirstOrDefault
                If row IsNot Nothing Then
                    row.Cells(LogItemSequence.GetUtcDateTimeFromSequenceBase(lastBreakSequenceBase).ToLocalTime.Hour) = New AdvertReportCell With {.CellCaption = busyCounter}
                    If busyCounter > result.HighlightBusyMaxRead Then
                        result.HighlightBusyMaxRead = busyCounter
                    End If
                End If
            End If

            Return result
        End If


    End Function

    ''' <summary>
    ''' Rows come out per day as a heading separator with three cells, followed by one row per
    ''' advert holding its caption, plays found in the log and plays scheduled.
    ''' </summary>
    Public Shared Async Function ReadLogAdvertSchedulingAchievedAsync(log As MyriadLog, searchParams As ReadAdvertsParams, progress As ProgressClass, ct As Threading.CancellationToken) As Task(Of List(Of AdvertReportDay))

        Dim result As New List(Of AdvertReportDay)

        ' First get a list of adverts covering this date

        searchParams.StartDateUtc = searchParams.StartDateUtc.ToLocalTime.Date.ToUniversalTime
        ' Widens the range to whole local days, from midnight of the start day to 23:59:59 of the
        ' end day, and writes the result back, so the caller's searchParams and the advert read
        ' below both see the widened range.
        searchParams.EndDateUtc = searchParams.EndDateUtc.ToLocalTime.Date.AddDays(1).AddSeconds(-1).ToUniversalTime

        Dim startUtc = searchParams.StartDateUtc
        Dim startLocal = startUtc.ToLocalTime
        Dim endUtc = searchParams.EndDateUtc
        Dim endLocal = endUtc.ToLocalTime

        ' A MinValue start date returns an empty list.
        If startLocal.Date = Date.MinValue Then
            ' Not implemented
            Return result
        Else

            ' Whole days counted, e.g. 1st 00:00 to 3rd 23:59:59 gives 3. This is used only as
            ' the progress divisor.
            Dim totalDays = Int((endLocal - startLocal).TotalDays) + 1

            If progress IsNot Nothing Then
                progress.CurrentActionCaption = My.Resources.DatabaseResources.ReadingAdvertInformationEllipsisText
            End If
            ' No matching adverts returns Nothing, not an empty list.
            Dim advertsMatching = Await log.MyriadDatabase.AdvertsStorage.ReadAdvertsAsync(searchParams, False)
            If advertsMatching.Count = 0 Then
                Return Nothing
            End If

            ' Now read some log items
            Dim thisDate As Date = startLocal

            Dim logItemSequenceStart As New LogItemSequence(LogItemSequence.GetSequenceBaseFromUtcDateTime(searchParams.StartDateUtc), 0)
            ' The end of the log read is taken an hour past the range end.
            Dim logItemSequenceEnd As New LogItemSequence(LogItemSequence.GetSequenceBaseFromUtcDateTime(searchParams.EndDateUtc.AddHours(1)), 0)

            Dim readItemsResult = Await log.ReadDisplayItemsAsync(logItemSequenceStart, logItemSequenceEnd, ct, False)
            ' If nothing could be read, the result is returned empty, without day rows.
            If readItemsResult?.LogItems Is Nothing Then
                Return result
            End If

            ' Counts days handled, for progress; totalDays is the divisor.
            Dim counter As Integer = 0

            ' Create a query to return only adverts items
            Dim queryLogItems = readItemsResult.LogItems.Where(Function(li) (li.ItemStatus And LogItemStatusEnum.Good) AndAlso li.ItemType = MyriadItemTypes.Promo)

            ' endLocal is 23:59:59 of the last day, so that day's midnight still passes; e.g. 1st
            ' to 3rd handles the 1st, 2nd and 3rd.
            While thisDate < endLocal
                If ct.IsCancellationRequested Then
                    Exit While
                End If
                If progress IsNot Nothing Then
                    progress.CurrentActionCaption = String.Format(My.Resources.DatabaseResources.CheckingScheduledAdvertsFor0EllipsisText, thisDate.ToShortDateString)
                End If

                Dim dayHeading As New AdvertReportDay
                dayHeading.IsSeparator = True
                For i = 0 To 2
                    dayHeading.Cells.Add(New AdvertReportCell With {.IsSeparator = True})
                Next
                dayHeading.RowCaption = thisDate.ToString(Globalization.CultureInfo.CurrentCulture.DateTimeFormat.LongDatePattern)
                dayHeading.DateLocal = thisDate
                result.Add(dayHeading)

                ' Check if any adverts have been scheduled to play this day
                Dim sumBreaksFound As Integer = 0
                ' Counts break items whose sequence base equals that of each hour of the day,
                ' starting from local midnight converted to UTC.
                For i = 0 To 23
                    Dim startSequenceThisHour As Integer = LogItemSequence.GetSequenceBaseFromUtcDateTime(thisDate.ToUniversalTime.AddHours(i))
                    Dim thisHourItems = readItemsResult.LogItems.Where(Function(li) li.SequenceBase = startSequenceThisHour AndAlso li.ItemType = MyriadItemTypes.Break)
                    sumBreaksFound += thisHourItems.Count
                Next

                ' A day with no breaks gets the not-scheduled caption in its heading and no advert
                ' rows, and counts toward progress before moving on.
                If sumBreaksFound = 0 Then
                    ' Nothing found for this date
                    dayHeading.Cells(0).CellCaption = My.Resources.DatabaseResources.NotScheduledWithBracketsText
                    dayHeading.IsSeparator = True
                    For Each c In dayHeading.Cells
                        c.IsSeparator = False
                    Next

                    counter += 1
                    If progress IsNot Nothing Then
                        progress.CurrentActionProgress = counter / totalDays * 100
                    End If
                    thisDate += TimeSpan.FromDays(1)
                    Continue While
                End If

                For a = 0 To advertsMatching.Count - 1
                    Dim itemAdvert = advertsMatching(a)

                    Dim firstlogAdvertLineValid As AdvertLine = Nothing

                    ' Get the first advert line valid for The date of the log item
                    For i = 0 To 23
                        ' Tries each hour of the day and keeps the first advert line valid at any
                        ' of them; adverts with no valid line for the day get no row.
                        firstlogAdvertLineValid = itemAdvert.FirstValidAdvertLine(thisDate.ToLocalTime.AddHours(i), log.AttributesStationId)
                        If firstlogAdvertLineValid IsNot Nothing Then Exit For
                    Next
                    If firstlogAdvertLineValid Is Nothing Then
                        ' No advert line valid for this date. Hmm
                        Continue For
                    End If

                    ' Adverts whose media starts after the range end or ends before the range
                    ' start are skipped; the test is against the whole range, not this day, and a
                    ' missing date leaves that side open.
                    If itemAdvert.MediaItem.StartDateTime Is Nothing OrElse itemAdvert.MediaItem.StartDateTime <= searchParams.EndDateUtc.ToLocalTime Then
                    Else
                        Continue For
                    End If
                    If itemAdvert.MediaItem.EndDateTime Is Nothing OrElse itemAdvert.MediaItem.EndDateTime >= searchParams.StartDateUtc.ToLocalTime Then
                    Else
                        Continue For
                    End If

                    Dim advertRow As New AdvertReportDay
                    advertRow.RowCaption = ""
                    advertRow.MediaId = itemAdvert.MediaId
                    advertRow.DateLocal = thisDate

                    For i = 0 To 2
                        advertRow.Cells.Add(New AdvertReportCell)
                    Next
                    advertRow.Cells(0).CellCaption = itemAdvert.MediaItem.ToString

                    ' Look for adverts that might not have been scheduled this day
                    Dim queryLogItemsThisMedia = queryLogItems.Where(Function(li) li.MediaId = itemAdvert.MediaId)

                    Dim sumAdvertsRecorded As Integer = 0
                    ' Plays found are the good promos for this media whose sequence base matches
                    ' one of the day's 24 hours.
                    For i = 0 To 23
                        Dim startSequenceThisHour As Integer = LogItemSequence.GetSequenceBaseFromUtcDateTime(thisDate.ToUniversalTime.AddHours(i))
                        sumAdvertsRecorded += queryLogItemsThisMedia.Where(Function(li) li.SequenceBase = startSequenceThisHour).Count
                    Next
                    advertRow.Cells(1).CellCaption = sumAdvertsRecorded


                    ' Calculate how many adverts were scheduled to play
                    Dim thisHourSchedule As AdvertLineDayAssignment = Nothing

                    Dim sumAdvertsScheduled As Integer = 0
                    ' Now get the required plays
                    thisHourSchedule = firstlogAdvertLineValid.Settings?.WeekAssignment?(thisDate.DayOfWeek)
                    If thisHourSchedule Is Nothing = False Then
                        Dim containsA As Boolean = False
                        Dim containsB As Boolean = False
                        Dim containsC As Boolean = False
                        Dim containsD As Boolean = False
                        Dim containsE As Boolean = False
                        Dim containsF As Boolean = False
                        ' Each hour's RequiredPlays is either a letter A to F, marking the hour as
                        ' part of a range whose plays are counted once per day, or a number read
                        ' with Val; e.g. hours "2", "2", "A", "A" with ARangeRequiredPlays 4 give
                        ' 2 + 2 + 4 = 8. An empty value takes the letter branch and adds nothing.
                        For i = 0 To 23
                            ' Should a specific number of plays be scheduled this hour
                            If "ABCDEF".Contains(thisHourSchedule.Hours(i).RequiredPlays) Then
                                ' Fixed number of plays
                                If containsA = False Then
                                    containsA = (thisHourSchedule.Hours(i).RequiredPlays = "A")
                                End If
                                If containsB = False Then
                                    containsB = (thisHourSchedule.Hours(i).RequiredPlays = "B")
                                End If
                                If containsC = False Then
                                    containsC = (thisHourSchedule.Hours(i).RequiredPlays = "C")
                                End If
                                If containsD = False Then
                                    containsD = (thisHourSchedule.Hours(i).RequiredPlays = "D")
                                End If
                                If containsE = False Then
                                    containsE = (thisHourSchedule.Hours(i).RequiredPlays = "E")
                                End If
                                If containsF = False Then
                                    containsF = (thisHourSchedule.Hours(i).RequiredPlays = "F")
                                End If
                            Else
                                sumAdvertsScheduled += Val(thisHourSchedule.Hours(i).RequiredPlays)
                            End If
                        Next
                        ' Each range used in any hour adds its required plays once, however many
                        ' hours carry its letter.
                        sumAdvertsScheduled += If(containsA, thisHourSchedule.ARangeRequiredPlays, 0)
                        sumAdvertsScheduled += If(containsB, thisHourSchedule.BRangeRequiredPlays, 0)
                        sumAdvertsScheduled += If(containsC, thisHourSchedule.CRangeRequiredPlays, 0)
                        sumAdvertsScheduled += If(containsD, thisHourSchedule.DRangeRequiredPlays, 0)
                        sumAdvertsScheduled += If(containsE, thisHourSchedule.ERangeRequiredPlays, 0)
                        sumAdvertsScheduled += If(containsF, thisHourSchedule.FRangeRequiredPlays, 0)
                    End If

                    advertRow.Cells(2).CellCaption = sumAdvertsScheduled
                    ' The plays-found cell is flagged when it differs from the scheduled count,
                    ' whether under or over.
                    advertRow.Cells(1).IsUnderOrOver = (sumAdvertsRecorded <> sumAdvertsScheduled)
                    result.Add(advertRow)

                Next

                ' Progress counts days, whether or not the day had breaks.
                counter += 1
                If progress IsNot Nothing Then
                    progress.CurrentActionProgress = counter / totalDays * 100
                End If
                thisDate += TimeSpan.FromDays(1)

            End While

            ' Completed
            Return result
        End If

    End Function

End Class

End Namespace
