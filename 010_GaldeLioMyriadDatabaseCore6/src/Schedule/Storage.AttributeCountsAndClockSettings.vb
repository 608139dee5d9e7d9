' Counts a station's media items grouped by an attribute, and fills a new clock from the chosen
' clock settings, both inside the partial Storage class. The count method maps the public station
' id to the attributes id, runs one grouped SQL query, and labels each row from the station's
' attribute list, making a placeholder label when none matches. The clock method either switches
' the clock type and stops, or resets the clock, converts it to advanced, and then places advert
' breaks (with optional links) at fixed minute marks, recomputing item start times after each
' insert.
Imports System.Threading
Imports GaldeLio.Common6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadMediaEngineCore6.AttributeTypeInfo
Imports GaldeLio.MyriadPublicData.Core
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions
Imports GaldeLio.MyriadDatabaseCore6.Schedule.Rules
Imports GaldeLio.Common6.DatabaseMethods
Imports GaldeLio.Directory6
Imports System.Data.Common
Imports System.Threading.Tasks
Imports GaldeLio.IlmClient

Namespace Schedule

    Partial Public Class Storage : Implements INotifyPropertyChanged

        ''' <summary>
        ''' Returns one entry per attribute number of the GroupByAttributeType, holding the count of
        ''' distinct media of the item type that carry the requested primary attribute. On
        ''' cancellation it returns whatever rows were already read.
        ''' </summary>
        Public Async Function ReadStationsItemCountsByAttributeAsync(stationId As Integer, params As ReadStationsItemCountsByAttributesParams, ct As Threading.CancellationToken) As Task(Of ObjectResult(Of List(Of ItemCountByAttributeStructure)))
            ' A missing params object or database fails early, before any connection is opened.
            If params Is Nothing Then
                Return New ObjectResult(Of List(Of ItemCountByAttributeStructure)) With {.FailMessage = My.Resources.DatabaseResources.NoParametersProvidedText}
            End If
            Dim returnList As New List(Of ItemCountByAttributeStructure)

            If _MyriadDatabase Is Nothing Then
                Return New ObjectResult(Of List(Of ItemCountByAttributeStructure)) With {.FailMessage = My.Resources.DatabaseResources.NoDatabaseObjectText}
            End If
            ' The query filters on this internal attributes id, but the placeholder
            ' StationAttribute objects built below use the public stationId.
            Dim internalStationId As Integer = Me._MyriadDatabase.GetStationAttributesId(stationId)
            Try
                Dim oConnection As SqlConnection = Await _MyriadDatabase.GetNewDbConnectionAsync(ct)

                Using oConnection
                    ' Read once before the loop; each row is matched against this list rather than
                    ' by another query.
                    Dim stationAttributes As List(Of StationAttribute) = _MyriadDatabase.ReadStationAttributes(internalStationId, -1, -1, True)
                    Try
                        ' Primary type 1 with number 0 has a special meaning: it selects media
                        ' with no type-1 attribute for the station at all. The LEFT JOIN keeps
                        ' media that lack the grouping attribute; they form a NULL group, which
                        ' the ORDER BY sorts after every numbered group.
                        Dim query As String = "Select
    s.AttributeNumber AS SecondaryAttributeNumber, 
    COUNT(DISTINCT m.MediaID) AS MediaCount
FROM dbo.Media AS m
LEFT JOIN dbo.MediaAttributes AS s
  ON s.MediaID      = m.MediaID
 AND s.StationId    = @StationID
 AND s.AttributeType = @SecondaryAttributeType
WHERE m.ItemType = @ItemType
  AND (
        
        (
          @PrimaryAttributeType = 1
          AND @PrimaryAttributeNumber = 0
          AND NOT EXISTS (
                SELECT 1
                FROM dbo.MediaAttributes AS p0
                WHERE p0.MediaID   = m.MediaID
                  AND p0.StationId = @StationID
                  AND p0.AttributeType = 1
          )
        )
        
        OR EXISTS (
              SELECT 1
              FROM dbo.MediaAttributes AS p
              WHERE p.MediaID        = m.MediaID
                AND p.StationId      = @StationID
                AND p.AttributeType  = @PrimaryAttributeType
                AND p.AttributeNumber= @PrimaryAttributeNumber
        )
      )
GROUP BY s.AttributeNumber
ORDER BY
    CASE WHEN s.AttributeNumber IS NULL THEN 1 ELSE 0 END,
    s.AttributeNumber;
;"
                        Dim oCommand As New SqlCommand(query, oConnection)
                        Using oCommand
                            ' Each placeholder in the query is bound here; the item type is passed
                            ' as its integer value.
                            oCommand.Parameters.AddWithValue("@StationId", internalStationId)
                            oCommand.Parameters.AddWithValue("@ItemType", CInt(params.ItemType))
                            oCommand.Parameters.AddWithValue("@PrimaryAttributeType", params.PrimaryAttributeType)
                            oCommand.Parameters.AddWithValue("@PrimaryAttributeNumber", params.PrimaryAttributeNumber)
                            oCommand.Parameters.AddWithValue("@SecondaryAttributeType", params.GroupByAttributeType)

                            Dim oReader As SqlDataReader = Await ExecuteReaderRetryAsync(oCommand, ct)
                            Using oReader

                                ' The token is checked on every read, so cancelling mid-read
                                ' leaves returnList partly filled for the catch below.
                                While Await oReader.ReadAsync(ct)
                                    Dim attributeList As List(Of StationAttribute) = stationAttributes

                                    ' The query's NULL group has no number of its own. It is read
                                    ' with the fallback value 0, so it lines up with the number-0
                                    ' naming path below.
                                    Dim attributeNumber As Integer = SafeItem(Of Integer)(oReader, "secondaryAttributeNumber", 0)
                                    Dim mediaItemMediaCount As Integer = SafeItem(Of Integer)(oReader, "MediaCount", 0)
                                    ' A match needs the number, the grouping attribute type and
                                    ' the item type to agree, because the list holds attributes
                                    ' for every type.
                                    Dim attributeStructure As StationAttribute = attributeList.FirstOrDefault(Function(x) x.AttributeNumber = attributeNumber AndAlso x.AttributeType = params.GroupByAttributeType AndAlso x.ItemType = params.ItemType)

                                    ' When the station defines no such attribute, a label is made
                                    ' up. For number 0 with Category grouping it is the held
                                    ' attribute. For number 0 otherwise it reads "<No …>", and for
                                    ' other numbers it is the type description plus the number,
                                    ' e.g. "… 7".
                                    If attributeStructure Is Nothing Then
                                        If attributeNumber = 0 Then
                                            If params.GroupByAttributeType = AttributesTypeEnum.Category Then
                                                attributeStructure = MediaEngCoreShared.GetHeldAttribute(stationId, params.ItemType)

                                            Else
                                                attributeStructure = New StationAttribute(stationId, params.ItemType, params.GroupByAttributeType, 0, $"<No {EnumDescription(params.GroupByAttributeType)}>")
                                            End If
                                        Else
                                            attributeStructure = New StationAttribute(stationId, params.ItemType, params.GroupByAttributeType, attributeNumber, $"{EnumDescription(params.GroupByAttributeType)} {attributeNumber}")
                                        End If
                                    End If

                                    ' The distinct media count from the query is stored in
                                    ' NonSchedulableItemCount.
                                    returnList.Add(New ItemCountByAttributeStructure With {
                                                   .ItemType = params.ItemType,
                                                   .AttributeType = params.GroupByAttributeType,
                                                   .AttributeNumber = attributeNumber,
                                                   .AttributeInfo = attributeStructure,
                                                   .NonSchedulableItemCount = mediaItemMediaCount})

                                End While
                            End Using
                        End Using
                    Catch ex As OperationCanceledException
                        'CancellationToken has been cancelled
                        If returnList.Count = 0 Then
                            ' Cancellation before any row arrives is reported as a failure. Once
                            ' rows exist, the partial list is returned as a success.
                            Return New ObjectResult(Of List(Of ItemCountByAttributeStructure)) With {.FailMessage = My.Resources.DatabaseResources.CancelledBeforeAnyCountsWereReadText}

                        Else
                            Return New ObjectResult(Of List(Of ItemCountByAttributeStructure))(returnList)
                        End If

                    Catch ex As Exception
                        ' Query or read errors are reported and returned with the exception, and
                        ' no partial list is kept.
                        Dim errState As String = ___BRDebug.ReportError("reading basic database mediaItem counts", ex)
                        Return New ObjectResult(Of List(Of ItemCountByAttributeStructure))(errState, ex)

                    End Try

                    ' Normal completion returns the full list in query order: numbered groups
                    ' ascending, the NULL group last.
                    Return New ObjectResult(Of List(Of ItemCountByAttributeStructure))(returnList)
                End Using

            Catch ex As OperationCanceledException
                ' Cancellation while the connection is being opened gives a result built with no
                ' list and no fail message.
                Return New ObjectResult(Of List(Of ItemCountByAttributeStructure))

            Catch ex As Exception
                ' Errors from opening the connection or reading station attributes are reported
                ' separately from query errors.
                Dim errState As String = ___BRDebug.ReportError("opening a connection to the database to reads the Station Attributes", ex)
                Return New ObjectResult(Of List(Of ItemCountByAttributeStructure))(errState, ex)
            End Try
        End Function

        ''' <summary>
        ''' Simple and AdvancedEmpty settings only switch the clock type. Any other type rebuilds
        ''' the clock from station defaults and can insert advert breaks.
        ''' </summary>
        Public Async Function PopulateClockWithSettingsAsync(clock As Clock, settings As NewClockSettings) As Task(Of BooleanResult)
            If clock Is Nothing OrElse settings Is Nothing Then
                Return New BooleanResult(False, My.Resources.DatabaseResources.NoClockOrSettingsProvidedText)
            End If
            If settings.ClockType = NewClockTypeEnum.Simple Then
                ' Items are cleared only when the clock changes to simple; a clock that is already
                ' simple keeps its items.
                If clock.ClockType <> ClockInfo.ClockTypeEnum.SimpleClock Then
                    clock.ClockItems.Clear()
                    clock.ClockType = ClockInfo.ClockTypeEnum.SimpleClock
                End If
                Return BooleanResult.TrueResult

            ElseIf settings.ClockType = NewClockTypeEnum.AdvancedEmpty Then
                ' AdvancedEmpty keeps the existing items and only changes the type.
                clock.ClockType = ClockInfo.ClockTypeEnum.AdvancedClock
                Return BooleanResult.TrueResult
            End If
            Dim stationDefaultRules As StationRules = Await ReadDefaultStationRulesAsync(clock.StationId, True)


            ' Null-propagation leaves these criteria as Nothing when the station has no default
            ' rules or settings.
            Dim criteria As New AllItemTypeCategoryCriteria
            criteria.SongCategoryCriteria = stationDefaultRules?.Settings?.SongCategoryCriteria
            criteria.LinkCategoryCriteria = stationDefaultRules?.Settings?.LinkCategoryCriteria
            criteria.VirtualSongCategoryCriteria = stationDefaultRules?.Settings?.VirtualSongCategoryCategories

            ' The clock is reset to an empty simple clock so that ConvertToAdvancedClock below
            ' starts from a known state.
            clock.ClockType = ClockInfo.ClockTypeEnum.SimpleClock
            clock.ClockItems.Clear()
            clock.Settings.UseStartAutoHook = False
            clock.Settings.UseStartWithMediaId = False
            clock.Settings.UseFinishWithMediaId = False
            clock.Settings.UseAutoAddLinkInterval = settings.UseAutoAddLinkInterval
            clock.Settings.AutoAddLinkInterval = settings.AutoAddLinkInterval

            Dim StationSettings As StationSettings = Me._MyriadDatabase.GetStationSettings(clock.StationId, True)
            ' Two minutes is used unless the station sets a positive estimated advert break
            ' length.
            Dim advertsDuration As TimeSpan = TimeSpan.FromMinutes(2)
            If StationSettings IsNot Nothing AndAlso StationSettings.Scheduling.EstimatedAdvertBreakDuration > TimeSpan.Zero Then
                advertsDuration = StationSettings.Scheduling.EstimatedAdvertBreakDuration
            End If
            Dim totalAdvertsDuration As TimeSpan = TimeSpan.FromSeconds(settings.NumberAdvertBreaks * advertsDuration.TotalSeconds)
            ' Advert time is taken out of the hour. For example, 3 breaks of 2 minutes give 6
            ' minutes, so the minimum duration is 54 minutes.
            clock.Settings.MinimumDuration = TimeSpan.FromMinutes(60) - totalAdvertsDuration
            clock.ConvertToAdvancedClock(Me.MyriadDatabase)
            ' Start times must be current before the break loop compares them with the break
            ' marks.
            Await UpdateClockItemsStartTimesAsync(clock, criteria)

            'Add advert breaks and links around them.
            If settings.UseAutoAddAdvertBreaks Then
                ' At least one break is placed when auto-add is on. A count above 4 matches no
                ' Case, so the list stays empty and no breaks are added.
                Dim advertBreakCount As Integer = Math.Max(1, settings.NumberAdvertBreaks)
                Dim advertBreakPoints As New List(Of TimeSpan)
                Select Case advertBreakCount
                    Case 1
                        advertBreakPoints.Add(TimeSpan.FromMinutes(30))
                    Case 2
                        advertBreakPoints.Add(TimeSpan.FromMinutes(20))
                        advertBreakPoints.Add(TimeSpan.FromMinutes(40))
                    Case 3
                        advertBreakPoints.Add(TimeSpan.FromMinutes(20))
                        advertBreakPoints.Add(TimeSpan.FromMinutes(40))
                        advertBreakPoints.Add(TimeSpan.FromMinutes(58))
                    Case 4
                        advertBreakPoints.Add(TimeSpan.FromMinutes(15))
                        advertBreakPoints.Add(TimeSpan.FromMinutes(30))
                        advertBreakPoints.Add(TimeSpan.FromMinutes(45))
                        advertBreakPoints.Add(TimeSpan.FromMinutes(58))
                End Select
                If advertBreakPoints.Count > 0 Then
                    Dim clockItemIndex As Integer = 0
                    Dim adBreakTime As TimeSpan = advertBreakPoints.FirstOrDefault
                    Dim prevItemType As MyriadItemTypes?
                    Dim advertBreaksAdded As Integer
                    ' The loop walks the items and inserts one break per mark, in mark order. If
                    ' the items run out first, the remaining marks are dropped.
                    Do While advertBreakPoints.Count > 0 AndAlso clockItemIndex < clock.ClockItems.Count
                        'find the next clockItemIndex at or after the Ad break time.
                        Dim startsAfterAdBreakTime As Boolean = False
                        Dim nextItemType As MyriadItemTypes? = Nothing
                        ' The 58-minute mark is always the last in its table, and it is placed
                        ' after the final item rather than searched for.
                        If adBreakTime = TimeSpan.FromMinutes(58) Then
                            'check if the item finishing at 58.00.00 or starting at 57.?.? is a link type. We cannot check what the returned links are.
                            prevItemType = clock.ClockItems.LastOrDefault()?.ItemType
                            clockItemIndex = clock.ClockItems.Count
                            startsAfterAdBreakTime = True
                            nextItemType = Nothing
                        Else

                            Dim trackingClockItem As LogItem = clock.ClockItems(clockItemIndex)
                            ' The 45-second allowance places a break before an item that starts
                            ' just short of the mark. An item at 19:30 plus 45 s is 20:15, which
                            ' passes the 20-minute mark, so the break goes before it.
                            If CDate(trackingClockItem.EstimatedStartDateTimeUtc).AddSeconds(45).TimeOfDay >= adBreakTime Then
                                startsAfterAdBreakTime = True
                            End If
                            nextItemType = trackingClockItem.ItemType
                        End If

                        If startsAfterAdBreakTime Then
                            ' The reference time holds the break mark as an offset from
                            ' Date.MinValue. For example, the 40-minute mark becomes MinValue plus
                            ' 40 minutes.
                            Dim breakRefDate As Date = Date.MinValue.Add(adBreakTime)
                            If settings.AddLinksAroundAdvertBreaks Then
                                ' A pre-break link is skipped when the item before is already a
                                ' link, which avoids two links in a row.
                                If Not prevItemType.HasValue OrElse prevItemType.Value <> MyriadItemTypes.Link Then
                                    clock.ClockItems.Insert(clockItemIndex, New LogItem With {
                                        .ItemType = MyriadItemTypes.Link,
                                        .ItemStatus = LogItemStatusEnum.Advert_Break_Link_Pre_Advert_Break_SHOULD_BE_adgap_A_Single_Advert_Break})
                                    clockItemIndex += 1
                                    prevItemType = MyriadItemTypes.Link
                                End If

                            End If
                            clock.ClockItems.Insert(clockItemIndex, New LogItem With {
                                   .ItemType = MyriadItemTypes.AdvertBreak,
                                   .ItemStatus = LogItemStatusEnum.ADVERT_ADVERT_BREAK_TO_BE_CALCULATED,
                                   .ReferenceDateTimeUtc = breakRefDate})
                            prevItemType = MyriadItemTypes.AdvertBreak
                            clockItemIndex += 1
                            advertBreaksAdded += 1

                            ' A post-break link is added only when a following item exists and is
                            ' not a link, so the 58-minute break never gets one.
                            If settings.AddLinksAroundAdvertBreaks AndAlso nextItemType.HasValue AndAlso nextItemType.Value <> MyriadItemTypes.Link Then
                                clock.ClockItems.Insert(clockItemIndex, New LogItem With {
                                       .ItemType = MyriadItemTypes.Link,
                                       .ItemStatus = LogItemStatusEnum.Advert_Break_Link_Pre_Advert_Break_SHOULD_BE_adgap_A_Single_Advert_Break})
                                prevItemType = MyriadItemTypes.Link
                                clockItemIndex += 1
                            End If
                            ' Inserts shift later items, so start times are recomputed before the
                            ' next mark is tested.
                            Await UpdateClockItemsStartTimesAsync(clock, criteria)
                            advertBreakPoints.RemoveAt(0)
                            If advertBreakPoints.Count = 0 Then
                                Exit Do
                            End If
                            adBreakTime = advertBreakPoints.FirstOrDefault
                        End If
                        ' After an insert, the index points at the item that triggered the break.
                        ' This records that item as the previous one and steps past it.
                        prevItemType = clock.ClockItems(clockItemIndex).ItemType
                        clockItemIndex += 1
                    Loop
                    ' One last recompute covers the case where the loop ended without an insert on
                    ' its final pass.
                    Await UpdateClockItemsStartTimesAsync(clock, criteria)

                End If
            End If

            Return BooleanResult.TrueResult

        End Function

    End Class

End Namespace
