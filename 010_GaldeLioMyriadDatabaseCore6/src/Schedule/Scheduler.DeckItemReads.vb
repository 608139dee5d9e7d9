' Reads every deck entry for one station, item type and category from the database and turns each
' row into a CategoryItem that pairs its deck state with its media info. One of two SQL texts is
' chosen by server version, and both return the same column names. PerStationAttrs comes back as
' XML from the older text and as comma and pipe delimited text from the newer one. Rows are read
' in one pass, filtered by the media-info fill step and sorted by deck position at the end.
Option Explicit On
Option Strict On

Imports System.Data.SqlClient
Imports GaldeLio.Common6
Imports GaldeLio.Common6.Utilities
Imports GaldeLio.Directory6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6.Directory
Imports GaldeLio.MyriadDatabaseCore6.Media
Imports GaldeLio.MyriadDatabaseCore6.Schedule.Stopset
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadMediaEngineCore6.DirectoryConstants

Namespace Schedule
Partial Public Class Scheduler
    Implements System.ComponentModel.INotifyPropertyChanged

#Region " Reading Schedulable Items "

#Region " Reading " 
#Region " Category "
    ''' <summary>
    ''' Returns Nothing when there is no database object or when anything inside the Try throws.
    ''' Returns an empty list when the category has no deck rows, so callers must treat Nothing and
    ''' an empty list differently.
    ''' </summary>
    Friend Async Function ReadDeckItemsAsync(itemType As MediaItemTypes, categoryNumber As Integer, stationId As Integer, destinationDateTimeUtc As Date?, generator As Random, silentMode As Boolean) As Task(Of List(Of CategoryItem))
        ___BRDebug.EnterMethod2(DebugMode.Scheduling, "")

        If Me._ScheduleStorage.MyriadDatabase Is Nothing Then
            ___BRDebug.ExitMethod2(DebugMode.Scheduling, "No DB Object")
            Return Nothing
        End If

        ' Deck rows are filtered by stationId, but attribute and scheduling rows use this
        ' looked-up id instead. The call sits outside the Try, so an exception here reaches the
        ' caller instead of being reported below.
        Dim attributesStationId As Integer = Me._ScheduleStorage.MyriadDatabase.GetStationAttributesId(stationId)
        Try

            Using dbConn = Await Me._ScheduleStorage.MyriadDatabase.GetNewDbConnectionAsync(False)
                ' The older text uses correlated subqueries that run once per deck row. FOR XML
                ' PATH('') joins the artist ids, each with a leading comma. SUBSTRING from
                ' position 2 drops that first comma and keeps up to 10000 characters. The
                ' HourRestrictions subquery takes a single row using TOP 1 with no ORDER BY. It
                ' builds the value with +, so under SQL Server's default settings any NULL part
                ' makes the whole value NULL.
                Const commandString8 = "SELECT      MediaDeck.MediaId, MediaDeck.CategoryIndex, MediaDeck.CategoryNumber, MediaDeck.Position,
            MediaDeck.CurTimesTested, MediaDeck.AvgTimesTestedBeforeSchedule, MediaDeck.NumTimesInAverage, MediaDeck.CurTimesPlayed,
			Media.ItemTitleId,Media.FirstReleaseYear,SUBSTRING((SELECT ','+ CONVERT(nvarchar, MediaArtists.ArtistId) as [text()]
                                                    FROM MediaArtists
                                                    WHERE MediaId = MediaDeck.MediaId
                                                    ORDER BY ArtistIndex
                                                    FOR XML PATH('')
                                                  ),2,10000) AS AllArtists,

										  (SELECT MediaAttributes.StationId AS s, MediaAttributes.AttributeType AS t, MediaAttributes.AttributeIndex AS i,
												  MediaAttributes.AttributeNumber AS n, MediaAttributes.ThrowDepth AS d, MediaAttributes.ThrowCount AS c, MediaAttributes.InPacket as p
													FROM MediaAttributes
													WHERE MediaAttributes.MediaId=MediaDeck.MediaId AND MediaAttributes.StationId=@attributesStationId
													ORDER BY MediaAttributes.AttributeType,MediaAttributes.AttributeIndex
													FOR XML PATH('a'),ROOT ('attrs')) AS PerStationAttrs,

                                          (SELECT TOP 1 CAST(MediaScheduling.NumericIntValue1 AS varchar) +',' +
             											CAST(MediaScheduling.NumericIntValue2 AS varchar) +',' +
             											CAST(MediaScheduling.NumericIntValue3 AS varchar) +',' +
             											CAST(MediaScheduling.NumericIntValue4 AS varchar) +',' +
             											CAST(MediaScheduling.NumericIntValue5 AS varchar) +',' +
             											CAST(MediaScheduling.NumericIntValue6 AS varchar) +',' +
             											CAST(MediaScheduling.NumericIntValue7 AS varchar) + '|' +
             											CAST(MediaScheduling.NumericValue AS varchar) + '|' + 
             											MediaScheduling.StringValue
             											  FROM MediaScheduling
             											  WHERE MediaScheduling.MediaId=MediaDeck.MediaId AND MediaScheduling.StationId=@attributesStationId
                                                                AND MediaScheduling.SchedulingItemType=@SchedulingItemType) AS HourRestrictions,

			Media.ContentType AS MediaContentType, Media.AlbumId, Media.MediaStart,Media.MediaEnd, Media.[Length] AS MediaLength,Media.IntroStart,Media.IntroEnd,Media.ExtroStart,Media.Ending,
            Media.StartDateUtc,Media.EndDateUtc,Media.TimeStretchOption

FROM        MediaDeck LEFT JOIN Media ON MediaDeck.MediaId = Media.MediaId

WHERE       (MediaDeck.StationId = @StationId) AND (MediaDeck.ItemType = @itemType) AND (MediaDeck.CategoryNumber = @categoryNumber)"
                ' The newer text builds each aggregate once for the whole category through CTEs.
                ' DeckMedia limits the aggregates to media that appear in this deck. STRING_AGG
                ' with WITHIN GROUP needs a server that supports it, which is why the version
                ' check below picks this text. For example, artists 12 at index 0 and 7 at index 1
                ' give AllArtists "12,7". Each attribute becomes seven comma-separated fields, and
                ' the attributes are joined with '|' in type-then-index order. In Sched, CONCAT
                ' turns NULL parts into empty strings, giving a value like
                ' "1,2,3,4,5,6,7|0.5|text". ROW_NUMBER plus the rn = 1 join keeps at most one
                ' scheduling row per media, so deck rows are never duplicated.
                Const commandString = "
WITH Deck AS
(
    SELECT
        md.MediaId,
        md.CategoryIndex,
        md.CategoryNumber,
        md.Position,
        md.CurTimesTested,
        md.AvgTimesTestedBeforeSchedule,
        md.NumTimesInAverage,
        md.CurTimesPlayed
    FROM dbo.MediaDeck md
    WHERE md.StationId      = @StationId
      AND md.ItemType       = @itemType
      AND md.CategoryNumber = @categoryNumber
),
DeckMedia AS
(
    SELECT DISTINCT d.MediaId
    FROM Deck d
),
ArtistsAgg AS
(
    SELECT
        ma.MediaId,
        STRING_AGG(CONVERT(nvarchar(20), ma.ArtistId), ',')
            WITHIN GROUP (ORDER BY ma.ArtistIndex) AS AllArtists
    FROM dbo.MediaArtists ma
    INNER JOIN DeckMedia dm ON dm.MediaId = ma.MediaId
    GROUP BY ma.MediaId
),
AttrsAgg AS
(
    SELECT
        a.MediaId,
        STRING_AGG(
            CONCAT(
                CAST(a.StationId       AS varchar(20)), ',',
                CAST(a.AttributeType   AS varchar(20)), ',',
                CAST(a.AttributeIndex  AS varchar(20)), ',',
                CAST(a.AttributeNumber AS varchar(20)), ',',
                CAST(a.ThrowDepth      AS varchar(20)), ',',
                CAST(a.ThrowCount      AS varchar(20)), ',',
                CAST(a.InPacket        AS varchar(5))
            ),
            '|'
        ) WITHIN GROUP (ORDER BY a.AttributeType, a.AttributeIndex) AS PerStationAttrs
    FROM dbo.MediaAttributes a
    INNER JOIN DeckMedia dm ON dm.MediaId = a.MediaId
    WHERE a.StationId = @attributesStationId
    GROUP BY a.MediaId
),
Sched AS
(
    SELECT
        ms.MediaId,
        CONCAT(
            CAST(ms.NumericIntValue1 AS varchar(20)), ',',
            CAST(ms.NumericIntValue2 AS varchar(20)), ',',
            CAST(ms.NumericIntValue3 AS varchar(20)), ',',
            CAST(ms.NumericIntValue4 AS varchar(20)), ',',
            CAST(ms.NumericIntValue5 AS varchar(20)), ',',
            CAST(ms.NumericIntValue6 AS varchar(20)), ',',
            CAST(ms.NumericIntValue7 AS varchar(20)), '|',
            CAST(ms.NumericValue      AS varchar(50)), '|',
            ms.StringValue
        ) AS HourRestrictions,
        ROW_NUMBER() OVER (PARTITION BY ms.MediaId ORDER BY (SELECT NULL)) AS rn
    FROM dbo.MediaScheduling ms
    INNER JOIN DeckMedia dm ON dm.MediaId = ms.MediaId
    WHERE ms.StationId = @attributesStationId
      AND ms.SchedulingItemType = @SchedulingItemType
)
SELECT
    d.MediaId,
    d.CategoryIndex,
    d.CategoryNumber,
    d.Position,
    d.CurTimesTested,
    d.AvgTimesTestedBeforeSchedule,
    d.NumTimesInAverage,
    d.CurTimesPlayed,

    m.ItemTitleId,
    m.FirstReleaseYear,

    aa.AllArtists,
    at.PerStationAttrs,
    s.HourRestrictions,

    m.ContentType AS MediaContentType,
    m.AlbumId,
    m.MediaStart,
    m.MediaEnd,
    m.[Length] AS MediaLength,
    m.IntroStart,
    m.IntroEnd,
    m.ExtroStart,
    m.Ending,
    m.StartDateUtc,
    m.EndDateUtc,
    m.TimeStretchOption
FROM Deck d
LEFT JOIN dbo.Media m       ON m.MediaId = d.MediaId
LEFT JOIN ArtistsAgg aa     ON aa.MediaId = d.MediaId
LEFT JOIN AttrsAgg at       ON at.MediaId = d.MediaId
LEFT JOIN Sched s           ON s.MediaId = d.MediaId AND s.rn = 1;
"

                Dim commandToUse As String
                If Me._ScheduleStorage.MyriadDatabase.IsSqlServerSql14OrHigher Then
                    commandToUse = commandString
                Else
                    commandToUse = commandString8
                End If

                ' The list is filled in reader order and sorted later, because neither query has
                ' an ORDER BY.
                Dim returnValue As New List(Of CategoryItem)

                Using dbCmd As New SqlCommand(commandToUse, dbConn)

                    dbCmd.Parameters.AddWithValue("@stationid", stationId)
                    dbCmd.Parameters.AddWithValue("@attributesStationId", attributesStationId)
                    dbCmd.Parameters.AddWithValue("@itemType", CInt(itemType))
                    dbCmd.Parameters.AddWithValue("@categoryNumber", categoryNumber)
                    ' Both texts use this value to limit MediaScheduling rows to the Hours
                    ' scheduling type, which feeds the HourRestrictions column.
                    dbCmd.Parameters.AddWithValue("@SchedulingItemType", MediaItemScheduling.SchedulingItemTypeEnum.Hours)

                    Using rdr = Await dbCmd.ExecuteReaderRetryAsync(5, 250)

                        Do While Await rdr.ReadAsync()
                            ' Neither query selects StationId or ItemType, so they are copied from
                            ' the arguments before the reader fill. Every item in the result
                            ' therefore carries the requested station and type.
                            Dim newItem As New CategoryItem With {.MediaDeckItem = New MediaDeckItem}
                            With newItem.MediaDeckItem
                                .StationId = stationId
                                .ItemType = itemType
                            End With

                            Storage.FillMediaDeckItemFromReader(rdr, newItem.MediaDeckItem)

                            '' Add the media info.
                            newItem.MediaInfo = New MediaItemInfo With {.MediaId = newItem.MediaDeckItem.MediaId}
                            '' Populate it.
                            Dim filled = FillMediaInfoFromRecordset(newItem.MediaInfo,
                                                                    rdr,
                                                                    attributesStationId,
                                                                    destinationDateTimeUtc,
                                                                    True,
                                                                    generator,
                                                                    silentMode)

                            ' When the fill reports False, the row is dropped silently, so the
                            ' result can hold fewer items than the deck has rows.
                            If filled Then
                                returnValue.Add(newItem)
                            End If
                        Loop
                    End Using '' Reader.
                End Using '' Command

                ' OrderBy is a stable sort, so items with equal Position keep the order in which
                ' the reader returned them. For example, positions 3, 1, 3 come back as 1, 3, 3,
                ' with the two 3s in reader order.
                returnValue = returnValue.OrderBy(Function(i) i.MediaDeckItem.Position).ToList

                ___BRDebug.ExitMethod2(DebugMode.Scheduling, "Returning " & returnValue.Count)
                Return returnValue

            End Using '' DB Connection.

        Catch ex As Exception
            ' Any failure in connecting, running the query or filling an item ends here. Items
            ' already read are discarded and Nothing is returned. silentMode is forwarded so the
            ' caller decides how the error is reported.
            ___BRDebug.ReportError(My.Resources.DatabaseResources.OpeningConnectionToDatabaseToReadSchedulingDecksText, ex, silentMode, False)
            ___BRDebug.ExitMethod2(DebugMode.Scheduling, "")

            Return Nothing

        End Try

    End Function

#End Region ' Category

#End Region ' Reading

#End Region ' Reading Schedulable Items 

End Class

End Namespace
