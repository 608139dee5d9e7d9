Option Strict On

Imports System.ComponentModel
Imports System.Runtime.CompilerServices
Imports System.Data.SqlClient
Imports GaldeLio.Common6.Metrics
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6.MediaScheduling
Imports GaldeLio.MyriadDatabaseCore6.Schedule.Rules
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.SmoothStream6

Namespace Schedule
''' <summary>
''' Provides functionality for reading in media based upon a set of scheduling rules. This is a partial class. There are numerous other pieces to this class in other files.
''' </summary>
''' <remarks></remarks>
Partial Public Class Scheduler
    Implements INotifyPropertyChanged
    Protected Friend Sub NotifyPropertyChanged(propName As String)
        ' RaiseEvent does nothing when no handler is attached.
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    Private ReadOnly _ScheduleStorage As Storage

    Private _SchedulingMetrics As SchedulingMetricsInfo
    Friend ReadOnly Property SchedulingMetrics As SchedulingMetricsInfo
        Get
            ' The metrics object is created on first read. Passing Nothing to SetSchedulingMetrics
            ' makes the next read create a fresh one.
            If (Me._SchedulingMetrics Is Nothing) Then
                Me._SchedulingMetrics = New SchedulingMetricsInfo()
            End If

            Return Me._SchedulingMetrics
        End Get
    End Property

    Friend Sub SetSchedulingMetrics(info As SchedulingMetricsInfo)
        Me._SchedulingMetrics = info
    End Sub

#Region "Media by Most Rested SQL"
    ''' <summary>
    ''' Returns information about what is considered to be the most rested item in a given group.
    ''' </summary>
    ''' <remarks>
    ''' This is has similarities to the methods found in <see cref="GetNearestPlaySql "/>; however, it works on a group of media items, not individual. Then it works in such away as to pick out the item in the group that has the least recent date.
    ''' 
    ''' The 'SET ' portion of the @LastPlayDateTime is a little confusing. The @LastPlayDateTime just
    ''' holds a pointer to the last play date time of a given item while traversing the data reader and
    ''' finding the item that is the least recent. There are some additional comments in the GetMediaItemsByMostRestedCategory function
    ''' that should help clarify.
    ''' </remarks>
    Private Const GETCATEGORY_BY_MOSTRESTED_FIELDSQL As String =
            "SELECT  Media.MediaId,Media.ItemTitleId, ItemTitles.ItemTitle,Media.FirstReleaseYear, Media.AlbumId,Media.ContentType as MediaContentType, Media.Ending,Media.MediaStart, Media.MediaEnd,Media.IntroStart,Media.IntroEnd, Media.ExtroStart,Media.TimeStretchOption,  Media.[Length] as MediaLength, Media.LastModifiedDateUtc, Media.CreatedDateUtc,
          Media.StartDateUtc, Media.EndDateUtc, MIN(ABS(DATEDIFF(minute, @comparisonDate, ISNULL([Log].EstimatedStartDateUtc, '2000-01-01 00:00:00')))) AS SepMins,
		  MediaAttributes.StationId, MediaAttributes.AttributeType, MediaAttributes.AttributeNumber,
		  (SELECT MediaArtists.ArtistId AS i
		          FROM MediaArtists WHERE MediaId = Media.MediaId
				  ORDER BY ArtistIndex
				  FOR XML PATH('a'),ROOT ('artists')
          ) AS AllArtists"

    ''' <summary>
    ''' SQL Server only lets HAVING refer to grouped or aggregated columns. That is why
    ''' Media.itemType, the attribute columns and MediaScheduling.NumericValue appear in the GROUP
    ''' BY even though they are not selected. Remove one from the GROUP BY and the HAVING test on it
    ''' fails.
    ''' </summary>
    Private Const GETCATEGORY_BY_MOSTRESTED_FROMSQL As String = " FROM    Media
			LEFT OUTER JOIN ItemTitles ON Media.ItemTitleId = ItemTitles.ItemTitleId
			LEFT OUTER JOIN [Log] ON Media.MediaId = [Log].MediaId
			LEFT OUTER JOIN (SELECT * FROM MediaAttributes WHERE MediaAttributes.StationId=@AttributesStationId) as MediaAttributes ON Media.MediaId = MediaAttributes.MediaId
			LEFT OUTER JOIN (SELECT * FROM MediaScheduling WHERE MediaScheduling.StationId=@AttributesStationId AND MediaScheduling.SchedulingItemType=@SchedulingHourRestrictions) as MediaScheduling ON Media.MediaId = MediaScheduling.MediaId

GROUP BY Media.MediaId,Media.ItemTitleId,Media.FirstReleaseYear, ItemTitles.ItemTitle,Media.AlbumId, Media.ContentType, Media.Ending,Media.MediaStart, Media.MediaEnd,Media.IntroStart,Media.IntroEnd, Media.ExtroStart,Media.TimeStretchOption, Media.[Length], Media.itemType, Media.LastModifiedDateUtc,
           Media.CreatedDateUtc, Media.StartDateUtc, Media.EndDateUtc, MediaAttributes.StationId, MediaAttributes.AttributeType,MediaAttributes.AttributeIndex, MediaAttributes.AttributeNumber
          ,MediaScheduling.NumericValue
          ,MediaScheduling.NumericIntValue1,MediaScheduling.NumericIntValue2,MediaScheduling.NumericIntValue3,MediaScheduling.NumericIntValue4,MediaScheduling.NumericIntValue5,MediaScheduling.NumericIntValue6,MediaScheduling.NumericIntValue7

HAVING  Media.ItemType=@itemType AND (MediaAttributes.StationId=@AttributesStationId
										AND MediaAttributes.AttributeType=@attributeType
										AND MediaAttributes.AttributeNumber=@attributeNumber)

		  AND (Media.StartDateUtc IS NULL OR Media.StartDateUtc <= @startDateTime) AND (Media.EndDateUtc IS NULL OR Media.EndDateUtc >= @endDateTime)
          AND (MediaScheduling.NumericValue=0 OR MediaScheduling.NumericValue IS NULL)
"

    Private Const GETCATEGORY_BY_MOSTRESTED_ORDERBY_SQL As String = " ORDER BY SepMins DESC"


#End Region

#Region "Schedule Instance Precalculated Values and History"

#End Region

#Region "Has Items SQL"

    ''' <summary>
    ''' This sql template is very similar to the read sql however it doesn't read everything,
    ''' simply enough to check if there are any items at all.
    ''' </summary>
    ''' <remarks></remarks>
    Private Const GETCATEGORY_HASITEMS_FIELDSQL As String =
        "SELECT TOP 1 Media.MediaId"

    ''' <summary>
    ''' These are the same filters as the most-rested query, but in a WHERE because nothing is
    ''' grouped. TOP 1 stops at the first matching item.
    ''' </summary>
    Private Const GETCATEGORY_HASITEMS_FROMSQL As [String] = " FROM    Media
			LEFT OUTER JOIN (SELECT * FROM MediaAttributes WHERE MediaAttributes.StationId=@AttributesStationID) as MediaAttributes ON Media.MediaId = MediaAttributes.MediaId
			LEFT OUTER JOIN (SELECT * FROM MediaScheduling WHERE MediaScheduling.StationId=@AttributesStationID AND MediaScheduling.SchedulingItemType=@SchedulingHourRestrictions) as MediaScheduling ON Media.MediaId = MediaScheduling.MediaId

WHERE Media.ItemType=@itemType AND (MediaAttributes.StationId=@AttributesStationID
										AND MediaAttributes.AttributeType=@attributeType
										AND MediaAttributes.AttributeNumber=@attributeNumber)

		  AND (Media.StartDateUtc IS NULL OR Media.StartDateUtc <= @startDateTime) AND (Media.EndDateUtc IS NULL OR Media.EndDateUtc >= @endDateTime)
          AND (MediaScheduling.NumericValue=0 OR MediaScheduling.NumericValue IS NULL)
"

#End Region

#Region "Previously selected items, history info"

#End Region

#Region "Previously selected items"

#Region "Previously selected item Caches"


#End Region

#Region "Separations"

#End Region

#Region "Schedule Rules Cache"

    Private _DefaultStationRules As Rules.StationRules
#End Region

#Region " Content Organization by Schedule + Rotations Plus"

    ''' <summary>
    ''' If true then this is an instance of schedule plus. Set this equal to the default quanity rule criteria schedule plus schedule plus concept.
    ''' </summary>
    Friend IsSchedulePlusEnabled As Boolean

#End Region

#End Region

#Region "Cache by item id, used for separation rules"

#End Region

#Region "Cache by item id, used for hour protection rules"

#End Region

#Region "Artist and Item history (See the history naming convention for database objects)"

    Private _ArtistGroups As List(Of ArtistGroupInfo)

#End Region

#Region "Getting nearest plays SQL"

    ''' <summary>
    ''' Computes the separation in seconds between two dates without regard to their dates. This is
    ''' only looking at the time of day.
    ''' </summary>
    ''' <param name="itemPlayTimeUtc"></param>
    ''' <returns></returns>
    ''' <remarks>
    ''' This is necessary for getting the separation of an item repeated throughout the day without 
    ''' regard to what day it was on. This is necessary when computing the time separation between nearest
    ''' plays. This only takes into account the time of day and not what day it was played on.
    ''' </remarks>
    Private Function GetNearestPlaySeparationSeconds(itemPlayTimeUtc As DateTime, todayLocal As DateTime) As Integer

        ' ToLocalTime treats an Unspecified Kind as UTC and leaves a Local Kind unchanged.
        Dim playTimeLocal = itemPlayTimeUtc.ToLocalTime()
        ' The play's time of day is moved onto todayLocal's date, so only clock times are
        ' compared. The result lies between 0 and 86399 seconds. For example, a play at 14:30:00
        ' local compared with 10:00:00 today gives 16200. Milliseconds of the play time are
        ' dropped.
        Dim playingThatDayLocal As DateTime = New DateTime(todayLocal.Year, todayLocal.Month, todayLocal.Day, playTimeLocal.Hour, playTimeLocal.Minute, playTimeLocal.Second)
        Dim deltaSpan As Double = Math.Abs((playingThatDayLocal - todayLocal).TotalSeconds)

        Return CInt(deltaSpan)
    End Function

    Private Function GetDriveTimeSequenceRanges(protectionRule As HourProtectionRule, protectAgainstHours As List(Of (Integer, Integer)), schedulingTestTimeLocal As DateTime) As List(Of (Integer, Integer))

        Dim retList = New List(Of (Integer, Integer))

        ' protectAgainstHours needs at least one (startHour, endHour) pair, because First() throws
        ' InvalidOperationException on an empty list. The first pair is treated as the morning
        ' range and the last as the evening range. With a single pair, both refer to the same
        ' hours.
        If (IsInRange(schedulingTestTimeLocal.Hour, protectAgainstHours.First().Item1, protectAgainstHours.First().Item2)) Then

            'That means that we're within the weekday range. This is a slightly different case in that we're testing separate ranges for the weekday in both the morning and the evening.
            Dim lastElement = protectAgainstHours.Last
            Dim currentEveningStartLocal = schedulingTestTimeLocal.Date.AddHours(lastElement.Item1)
            ' AddSeconds(3599) makes the end hour inclusive to its last second. For the pair (16,
            ' 18) the range is 16:00:00 to 18:59:59 local time.
            Dim currentEveningEndLocal = schedulingTestTimeLocal.Date.AddHours(lastElement.Item2).AddSeconds(3599)

            'Add in our current evening range, covers the current time frame in the current day.
            retList.Add((sequenceStart:=LogItemSequence.GetSequenceBaseFromUtcDateTime(currentEveningStartLocal.ToUniversalTime()),
                             sequenceEnd:=LogItemSequence.GetSequenceBaseFromUtcDateTime(currentEveningEndLocal.ToUniversalTime())))

            Dim previousEveningStartLocal, previousEveningEndLocal As DateTime

            ' The rule number decides how the adjacent evening is found. Weekday drive-time rules
            ' use the previous-weekday helper, weekend drive-time rules use the
            ' previous-weekend-day helper, and any other rule uses the calendar day before.
            Select Case protectionRule.RuleNumber

                Case RuleBase.RuleNumberEnum.SongDriveTimeWeekdayHourProtection, RuleBase.RuleNumberEnum.SongTitleDriveTimeWeekdayHourProtection,
                     RuleBase.RuleNumberEnum.SongArtistDriveTimeWeekdayHourProtection, RuleBase.RuleNumberEnum.SongArtistGroupDriveTimeWeekdayHourProtection,
                     RuleBase.RuleNumberEnum.SongAlbumDriveTimeWeekdayHourProtection

                    'Now we have to find what the previous night's time frame would be.
                    previousEveningStartLocal = CultureInfoExtensions.GetPreviousWeekday(currentEveningStartLocal)
                    previousEveningEndLocal = CultureInfoExtensions.GetPreviousWeekday(currentEveningEndLocal)

                    'Add in the previous evening's range. This covers the time frame from last evening.
                    retList.Add((
                        sequenceStart:=LogItemSequence.GetSequenceBaseFromUtcDateTime(previousEveningStartLocal.ToUniversalTime()),
                        sequenceEnd:=LogItemSequence.GetSequenceBaseFromUtcDateTime(previousEveningEndLocal.ToUniversalTime())))

                Case RuleBase.RuleNumberEnum.SongDriveTimeWeekendHourProtection, RuleBase.RuleNumberEnum.SongTitleDriveTimeWeekendHourProtection,
                     RuleBase.RuleNumberEnum.SongArtistDriveTimeWeekendHourProtection, RuleBase.RuleNumberEnum.SongArtistGroupDriveTimeWeekendHourProtection,
                     RuleBase.RuleNumberEnum.SongAlbumDriveTimeWeekendHourProtection

                    'Now we have to find what the previous night's time frame would be.
                    previousEveningStartLocal = CultureInfoExtensions.GetPreviousWeekendDay(currentEveningStartLocal)
                    previousEveningEndLocal = CultureInfoExtensions.GetPreviousWeekendDay(currentEveningEndLocal)

                    'Add in the previous evening's range.
                    retList.Add((
                        sequenceStart:=LogItemSequence.GetSequenceBaseFromUtcDateTime(previousEveningStartLocal.ToUniversalTime()),
                        sequenceEnd:=LogItemSequence.GetSequenceBaseFromUtcDateTime(previousEveningEndLocal.ToUniversalTime())))
                ' AddDays works on the local clock value, so the hours stay the same across a
                ' daylight-saving change. ToUniversalTime then shifts the UTC sequence bases by
                ' the offset that applies on that day.
                Case Else

                    'Now we have to find what the previous day's time frame would be.
                    previousEveningStartLocal = currentEveningStartLocal.AddDays(-1)
                    previousEveningEndLocal = currentEveningEndLocal.AddDays(-1)

                    'Add in the previous evening's range. This covers the time frame from last evening.
                    retList.Add((
                        sequenceStart:=LogItemSequence.GetSequenceBaseFromUtcDateTime(previousEveningStartLocal.ToUniversalTime()),
                        sequenceEnd:=LogItemSequence.GetSequenceBaseFromUtcDateTime(previousEveningEndLocal.ToUniversalTime())))

            End Select
        Else

            'This is a simple case as we're within the evening. We'll just look at what our previous day is. The previous day only needs to look at the morning time frame.
            Dim firstElement = protectAgainstHours.First()
            ' In the evening branch, the adjacent range lies on the following day's morning rather
            ' than the previous evening.
            Dim currentMorningStartLocal = schedulingTestTimeLocal.Date.AddHours(firstElement.Item1)
            Dim currentMorningEndLocal = schedulingTestTimeLocal.Date.AddHours(firstElement.Item2).AddSeconds(3599)

            'Add in our current morning range, covers the current time frame in the current day.
            retList.Add((sequenceStart:=LogItemSequence.GetSequenceBaseFromUtcDateTime(currentMorningStartLocal.ToUniversalTime()),
                             sequenceEnd:=LogItemSequence.GetSequenceBaseFromUtcDateTime(currentMorningEndLocal.ToUniversalTime())))

            Dim nextMorningStartLocal, nextMorningEndLocal As DateTime
            Select Case protectionRule.RuleNumber

                Case RuleBase.RuleNumberEnum.SongDriveTimeWeekdayHourProtection, RuleBase.RuleNumberEnum.SongTitleDriveTimeWeekdayHourProtection,
                     RuleBase.RuleNumberEnum.SongArtistDriveTimeWeekdayHourProtection, RuleBase.RuleNumberEnum.SongArtistGroupDriveTimeWeekdayHourProtection,
                     RuleBase.RuleNumberEnum.SongAlbumDriveTimeWeekdayHourProtection

                    'Now we have to find what the next morning's time frame will be.
                    nextMorningStartLocal = CultureInfoExtensions.GetNextWeekday(currentMorningStartLocal)
                    nextMorningEndLocal = CultureInfoExtensions.GetNextWeekday(currentMorningEndLocal)

                    'Add in the next morning's range. This covers the time frame of the next morning.
                    retList.Add((
                        sequenceStart:=LogItemSequence.GetSequenceBaseFromUtcDateTime(nextMorningStartLocal.ToUniversalTime()),
                        sequenceEnd:=LogItemSequence.GetSequenceBaseFromUtcDateTime(nextMorningEndLocal.ToUniversalTime())))

                Case RuleBase.RuleNumberEnum.SongDriveTimeWeekendHourProtection, RuleBase.RuleNumberEnum.SongTitleDriveTimeWeekendHourProtection,
                     RuleBase.RuleNumberEnum.SongArtistDriveTimeWeekendHourProtection, RuleBase.RuleNumberEnum.SongArtistGroupDriveTimeWeekendHourProtection,
                     RuleBase.RuleNumberEnum.SongAlbumDriveTimeWeekendHourProtection

                    'Now we have to find what the next morning's time frame will be.
                    nextMorningStartLocal = CultureInfoExtensions.GetNextWeekendDay(currentMorningStartLocal)
                    nextMorningEndLocal = CultureInfoExtensions.GetNextWeekendDay(currentMorningEndLocal)

                    'Add in the next morning's range. This covers the time frame of the next morning.
                    retList.Add((
                        sequenceStart:=LogItemSequence.GetSequenceBaseFromUtcDateTime(nextMorningStartLocal.ToUniversalTime()),
                        sequenceEnd:=LogItemSequence.GetSequenceBaseFromUtcDateTime(nextMorningEndLocal.ToUniversalTime())))
                Case Else

                    'Now we have to find what the next day's time frame would be.
                    nextMorningStartLocal = currentMorningStartLocal.AddDays(1)
                    nextMorningEndLocal = currentMorningEndLocal.AddDays(1)

                    'Add in the next morning's range. This covers the time frame of the next morning.
                    retList.Add((
                        sequenceStart:=LogItemSequence.GetSequenceBaseFromUtcDateTime(nextMorningStartLocal.ToUniversalTime()),
                        sequenceEnd:=LogItemSequence.GetSequenceBaseFromUtcDateTime(nextMorningEndLocal.ToUniversalTime())))
            End Select

        End If

        ' Both branches always add exactly two ranges, with the current day first and the adjacent
        ' day second.
        Return retList
    End Function
    ''' <summary>
    ''' Returns the chunk of SQL necessary for determining when a given chunk of media was last played within the
    ''' 23:59:59 window relative to the test date time for a given rule.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks>
    ''' This only applies to rules that are within the '23:59:59' range relative to the test date time.
    ''' </remarks>
    Private Shared Function GetAdjacentDaySql(params As ReadNearestPlaysParams, ignoreRefSql As String, sqlParameters As List(Of SqlParameter)) As String

        Dim refColumn As String
        ' Only the four adjacent-day history types produce SQL; any other type returns an empty
        ' string.
        Select Case params.HistoryType

            Case HistoryTypeEnum.MediaItemAdjacentDayHistory
                ' NameOf ties the SQL column name to the record property name, so renaming the
                ' property changes the column the query uses.
                refColumn = NameOf(LogRecord.MediaId)
            Case HistoryTypeEnum.ItemTitleAdjacentDayHistory
                refColumn = NameOf(MediaListRecord.ItemTitleId)
            Case HistoryTypeEnum.ItemAlbumAdjacentDayHistory
                refColumn = "ItemAlbumId"
            Case HistoryTypeEnum.ArtistAdjacentDayHistory
                refColumn = NameOf(ArtistHistoryRecord.ArtistId)
            Case Else
                Return ""
        End Select

        Dim resultSql = ""
        ' At least one additional test date is expected, since the wrapping SELECT below encloses
        ' whatever this loop builds.
        For index = 0 To params.AdditionalTestDateTimesUtc.Count - 1

            Dim testDateTimeUtc = params.AdditionalTestDateTimesUtc(index)

            Dim testDateParamName = $"@testDate{index}"
            Dim testDateStartParamName = $"@SequenceStart{index}"
            Dim testDateEndParamName = $"@SequenceEnd{index}"

            'We need to add the union command here to form a continuos statement.
            If (index > 0) Then
                ' The UNION separator goes before every member except the first.
                resultSql = resultSql & vbCrLf & " UNION " & vbCrLf
            End If
            ' Each member sits in its own derived table so that its TOP and ORDER BY stay together.
            resultSql = resultSql & "SELECT * FROM ( "

            ' Artist and album plays are matched through a join, while every other history type
            ' compares a [Log] column directly.
            If (params.HistoryType = HistoryTypeEnum.ArtistAdjacentDayHistory) Then

                resultSql = resultSql & $" " & vbCrLf &
$"SELECT TOP(@nearestCount) [Log].EstimatedStartDateUtc,ABS(DATEDIFF(minute, {testDateParamName}, ISNULL([Log].EstimatedStartDateUtc, '2000-01-01 00:00:00'))) AS SepMins " & vbCrLf &
$"FROM  [Log] LEFT OUTER JOIN  MediaArtists ON [Log].MediaId = MediaArtists.MediaId{Constants.vbCrLf}" &
$"WHERE {If(params.ItemType.HasValue, " [Log].ItemType=@itemType AND ", "")}" +
               $" MediaArtists.ArtistId =@artistId {Constants.vbCrLf}    AND " +
               $"([Log].SequenceBase>={testDateStartParamName} AND [Log].SequenceBase<={testDateEndParamName})  {Constants.vbCrLf}" +
               $"    AND [Log].ItemStatus=@itemStatus {ignoreRefSql}{Constants.vbCrLf}" +
               $"ORDER BY SepMins ASC "

            ElseIf (params.HistoryType = HistoryTypeEnum.ItemAlbumAdjacentDayHistory) Then

                resultSql = resultSql & $" " & vbCrLf &
$"SELECT TOP(@nearestCount) [Log].EstimatedStartDateUtc,ABS(DATEDIFF(minute, {testDateParamName}, ISNULL([Log].EstimatedStartDateUtc, '2000-01-01 00:00:00'))) AS SepMins " & vbCrLf &
$"FROM  [Log] LEFT OUTER JOIN  Media ON [Log].MediaId = Media.MediaId{Constants.vbCrLf}" &
$"WHERE {If(params.ItemType.HasValue, " [Log].ItemType=@itemType AND ", "")}" +
               $" Media.AlbumId =@ItemAlbumId{Constants.vbCrLf}    AND " +
               $"([Log].SequenceBase>={testDateStartParamName} AND [Log].SequenceBase<={testDateEndParamName})  {Constants.vbCrLf}" +
               $"    AND [Log].ItemStatus=@itemStatus {ignoreRefSql}{Constants.vbCrLf}" +
               $"ORDER BY SepMins ASC "

            Else ' All other views on the LOG table.

                resultSql = resultSql & $"{Constants.vbCrLf}" &
$"SELECT TOP(@nearestCount) [Log].EstimatedStartDateUtc,ABS(DATEDIFF(minute, {testDateParamName}, ISNULL([Log].EstimatedStartDateUtc, '2000-01-01 00:00:00'))) AS SepMins " & vbCrLf &
$"FROM  [Log]{Constants.vbCrLf}" &
$"WHERE {If(params.ItemType.HasValue, " [Log].ItemType=@itemType AND ", "")} [Log].{refColumn}=@{refColumn} " +
               $"{Constants.vbCrLf}" +
               $"    AND " +
               $"([Log].SequenceBase>={testDateStartParamName} AND [Log].SequenceBase<={testDateEndParamName})  {Constants.vbCrLf}" +
               $"    AND [Log].ItemStatus=@itemStatus {ignoreRefSql}{Constants.vbCrLf}" +
               $"ORDER BY SepMins ASC "
            End If
            resultSql = resultSql & $" ) as u{index}"

            ' Parameter names carry the loop index so each UNION member gets its own values. The
            ' window is the test date plus and minus Separation, and both ends are inclusive. With
            ' a 2 hour separation and a 10:00 UTC test date, the bounds are the sequence bases of
            ' 08:00 and 12:00 UTC.
            sqlParameters.AddRange({
                New SqlParameter(testDateParamName, SqlDbType.DateTime2) With {.Value = testDateTimeUtc},
                New SqlParameter(testDateStartParamName, SqlDbType.Int) With {.Value = LogItemSequence.GetSequenceBaseFromUtcDateTime(testDateTimeUtc.Subtract(params.Separation))},
                New SqlParameter(testDateEndParamName, SqlDbType.Int) With {.Value = LogItemSequence.GetSequenceBaseFromUtcDateTime(testDateTimeUtc.Add(params.Separation))}
                }
                )
        Next

        'Wrap the UNION statements in a select with a alias so that we can properly reorder them.
        resultSql = $"SELECT * FROM  ( {resultSql} ) as t ORDER BY SepMins ASC"

        Return resultSql
    End Function
    ''' <summary>
    ''' Returns the chunk of SQL necessary for determining when a given chunk of media was last played relative
    ''' to the test date time for a given rule.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks>
    ''' This method doesn't attempt to scope the reference time sent down in the @testDate parameter. That would be handled with a different method.
    ''' </remarks>
    Private Shared Function GetNearestPlaySql(params As ReadNearestPlaysParams, ignoreRefSql As String) As String

        ' Returns up to @nearestCount plays at or before @testDate (newest first) plus up to
        ' @nearestCount plays after it (oldest first). With @nearestCount = 2 that is at most 4
        ' rows, sorted ascending. UNION, not UNION ALL, keeps rows with the same
        ' EstimatedStartDateUtc only once.
        Dim refColumn As String
        Select Case params.HistoryType

            Case HistoryTypeEnum.MediaItemNearestPlayHistory, HistoryTypeEnum.MediaItemNearestPlayHourProtection
                refColumn = NameOf(LogRecord.MediaId)
            Case HistoryTypeEnum.ItemTitleNearestPlayHistory, HistoryTypeEnum.ItemTitleNearestPlayHourProtection
                refColumn = NameOf(MediaListRecord.ItemTitleId)
            Case HistoryTypeEnum.ItemAlbumNearestPlayHistory, HistoryTypeEnum.ItemAlbumNearestPlayHourProtection
                refColumn = "ItemAlbumId"
                ' Each half sits in a derived table because SQL Server accepts ORDER BY inside a
                ' UNION member only within a subquery that has TOP. The outer ORDER BY then sorts
                ' the combined rows.
                Return $"
SELECT * FROM (
  SELECT TOP (@nearestCount) [Log].EstimatedStartDateUtc
    FROM  [Log] LEFT OUTER JOIN  Media ON [Log].MediaId = Media.MediaId
    WHERE {If(params.ItemType.HasValue, " [Log].ItemType=@itemType AND ", "")} Media.AlbumId =@ItemAlbumId  AND [Log].EstimatedStartDateUtc<=@testDate  
    AND [Log].ItemStatus=@itemStatus {ignoreRefSql}
    ORDER BY [Log].EstimatedStartDateUtc DESC) as Set1
UNION
 SELECT * FROM(
  SELECT TOP (@nearestCount) [Log].EstimatedStartDateUtc
    FROM  [Log] LEFT OUTER JOIN  Media ON [Log].MediaId = Media.MediaId
    WHERE {If(params.ItemType.HasValue, " [Log].ItemType=@itemType AND ", "")} Media.AlbumId =@ItemAlbumId  and [Log].EstimatedStartDateUtc>@testDate  
    AND [Log].ItemStatus=@itemStatus {ignoreRefSql}
    ORDER BY [Log].EstimatedStartDateUtc ASC) as Set2
ORDER BY EstimatedStartDateUtc  ASC"

            Case HistoryTypeEnum.ArtistNearestPlayHistory, HistoryTypeEnum.ArtistNearestPlayHourProtection
                refColumn = NameOf(ArtistHistoryRecord.ArtistId)
                'There are union sql commands to make sure we get the entries before and after the test date, and the closest in time to the test date (both positive, negative in time)
                Return $"
SELECT * FROM (
  SELECT TOP (@nearestCount) [Log].EstimatedStartDateUtc
    FROM  [Log] LEFT OUTER JOIN  MediaArtists ON [Log].MediaId = MediaArtists.MediaId
    WHERE {If(params.ItemType.HasValue, " [Log].ItemType=@itemType AND ", "")} MediaArtists.ArtistId =@artistId  AND [Log].EstimatedStartDateUtc<=@testDate  
    AND [Log].ItemStatus=@itemStatus {ignoreRefSql}
    ORDER BY [Log].EstimatedStartDateUtc DESC) as Set1
UNION
 SELECT * FROM(
  SELECT TOP (@nearestCount) [Log].EstimatedStartDateUtc
    FROM  [Log] LEFT OUTER JOIN  MediaArtists ON [Log].MediaId = MediaArtists.MediaId
    WHERE {If(params.ItemType.HasValue, " [Log].ItemType=@itemType AND ", "")} MediaArtists.ArtistId =@artistId  and [Log].EstimatedStartDateUtc>@testDate  
    AND [Log].ItemStatus=@itemStatus {ignoreRefSql}
    ORDER BY [Log].EstimatedStartDateUtc ASC) as Set2
ORDER BY EstimatedStartDateUtc  ASC"

            Case Else
                Return ""
        End Select

        'There are union sql commands to make sure we get the entries before and after the test date, and the closest in time to the test date (both positive, negative in time)
        Return $"
SELECT * FROM (
  SELECT TOP (@nearestCount) [Log].EstimatedStartDateUtc
    FROM  [Log]
    WHERE {If(params.ItemType.HasValue, " [Log].ItemType=@itemType AND ", "")} [Log].{refColumn}=@{refColumn} AND [Log].EstimatedStartDateUtc<=@testDate  
    AND [Log].ItemStatus=@itemStatus {ignoreRefSql}
    ORDER BY [Log].EstimatedStartDateUtc DESC) as Set1
UNION
 SELECT * FROM(
  SELECT TOP (@nearestCount) [Log].EstimatedStartDateUtc
    FROM  [Log]
    WHERE {If(params.ItemType.HasValue, " [Log].ItemType=@itemType AND ", "")} [Log].{refColumn}=@{refColumn} and [Log].EstimatedStartDateUtc>@testDate  
    AND [Log].ItemStatus=@itemStatus {ignoreRefSql}
    ORDER BY [Log].EstimatedStartDateUtc ASC) as Set2
ORDER BY EstimatedStartDateUtc  ASC"
    End Function
    ''' <summary>
    ''' This is a helper method that will take the sql provided by <see cref="GetNearestPlaySql(ReadNearestPlaysParams, String)"/>
    ''' and then modify it such that the search is limited to an <see cref="SequenceRanges"/>.
    ''' </summary>
    ''' <param name="params">What rule plus parameters are we building this sql for?</param>
    ''' <param name="ignoreRefSql">Which reference to ignore in the case of a single item repeating rule.</param>
    ''' <param name="sqlParameters">Parameters that need to be applied to our sql are placed here. The caller is responsible for adding these.</param>
    ''' <returns></returns>
    ''' <remarks>
    ''' This sql returns the items that overlap the hour protection window.
    ''' 
    ''' The sql parameters that are returned here are based upon the ending index of the <see cref="ReadNearestPlaysParams.SequenceRanges"/> collection.
    ''' The number of parameters also depends upon the range ending index. There is a parameter for the sequence start and the ending. This is more or
    ''' less generic among all of the sql items that rely upon items within the hour protection.
    ''' 
    ''' In most cases the <see cref="ReadNearestPlaysParams.SequenceRanges"/> collection will be exactly one item because the most common case
    ''' is a sequence that corresponded to the current hour time frame. If we've crossed an underlying logging day boundary then there can be two sequence
    ''' ranges (one at the end of the day and one at the beginning of the day).
    ''' </remarks>
    Private Shared Function GetHourProtectionSql(params As ReadNearestPlaysParams, ignoreRefSql As String, sqlParameters As List(Of SqlParameter)) As String

        Const rangeBase As String = "[Log].SequenceBase"
        Dim refColumn As String
        ' The @itemType test is present only when ItemType has a value, and the caller supplies
        ' @nearestCount, @itemStatus and the reference parameter.
        Dim rangeSql As String = $" FROM  [Log] WHERE {If(params.ItemType.HasValue, " [Log].ItemType=@itemType AND ", "")} "
        Select Case params.HistoryType

            Case HistoryTypeEnum.MediaItemHourProtection
                refColumn = NameOf(LogRecord.MediaId)
                rangeSql += $" [Log].{refColumn}=@{refColumn}"

            Case HistoryTypeEnum.ItemTitleHourProtection
                refColumn = NameOf(LogRecord.ItemTitleId)
                rangeSql += $" [Log].{refColumn}=@{refColumn}"

            Case HistoryTypeEnum.ItemAlbumHourProtection
                refColumn = NameOf(LogRecord.AlbumId)
                ' Album protection replaces the whole FROM clause with a join on Media and matches
                ' on @ItemAlbumId.
                rangeSql = $" FROM  [Log] LEFT OUTER JOIN  Media ON [Log].MediaId = Media.MediaId WHERE {If(params.ItemType.HasValue, " [Log].ItemType=@itemType AND ", "")} Media.AlbumId =@ItemAlbumId "

            Case HistoryTypeEnum.ArtistHourProtection
                refColumn = NameOf(ArtistHistoryRecord.ArtistId)
                rangeSql = $" FROM  [Log] LEFT OUTER JOIN  MediaArtists ON [Log].MediaId = MediaArtists.MediaId WHERE {If(params.ItemType.HasValue, " [Log].ItemType=@itemType AND ", "")} MediaArtists.ArtistId =@artistId "
            Case Else
                Return ""
        End Select

        ' The opening parenthesis groups the OR'd sequence ranges. Without it, an OR would escape
        ' the reference and ItemStatus filters.
        Dim resultSql As String = $"SELECT TOP (@nearestCount) [Log].EstimatedStartDateUtc {rangeSql} AND ("

        'Walk through all of the sequence ranges adding sql commands.
        For index As Integer = 0 To params.SequenceRanges.Count - 1

            Const seqStartParam As String = "@SequenceStart"
            Const seqEndParam As String = "@SequenceEnd"
            Dim sequenceContextRange = params.SequenceRanges(index)

            Dim sequenceStartParam As String = $"{seqStartParam}{index}"
            Dim sequenceEndParam As String = $"{seqEndParam}{index}"

            'Adds a separator before the next range.
            If (index > 0) Then
                resultSql += " OR "
            End If

            'Adds in an SQL statement to scope the testing to some period of time. This is used for lookbacks in support of schedule plus.
            resultSql += $" ([Log].SequenceBase>={sequenceStartParam} AND [Log].SequenceBase<={sequenceEndParam}) "
            ' Item1 is the start and Item2 the end of the range, and both ends are inclusive.
            ' These parameters use the same @SequenceStart/@SequenceEnd names as the adjacent-day
            ' query.
            sqlParameters.Add(New SqlParameter(sequenceStartParam, SqlDbType.Int) With {.Value = sequenceContextRange.Item1})
            sqlParameters.Add(New SqlParameter(sequenceEndParam, SqlDbType.Int) With {.Value = sequenceContextRange.Item2})
        Next

        ' ignoreRefSql is spliced in as raw text after the ItemStatus test, so it must be empty or
        ' start with its own AND.
        resultSql += $") AND [Log].ItemStatus=@itemStatus {ignoreRefSql}"
        Return resultSql
    End Function

#End Region


End Class

End Namespace
