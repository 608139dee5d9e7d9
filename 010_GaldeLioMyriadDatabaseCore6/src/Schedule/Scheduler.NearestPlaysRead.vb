' Reads the logged play times of one media item, item title, album or artist that lie nearest to a
' test time, and splits them into plays at or before that time and plays after it. The function
' first builds the SQL for the requested history type. The four basic types are written inline.
' The adjacent-day, nearest-play and hour-protection types go to GetAdjacentDaySql,
' GetNearestPlaySql and GetHourProtectionSql, and two of these may add parameters to a shared
' list. It then opens a connection and passes the SQL through the station's shared playout log. It
' binds the common parameters plus the one id that matches the history type, and sorts the
' returned times into a ReadNearestResults. An unset test time, an unhandled type, missing
' sequence ranges, a missing log or any exception all return Nothing, and exceptions are handed to
' ReportError first.
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports GaldeLio.Common6
Imports GaldeLio.MyriadDatabaseCore6.ModGeneral
Imports GaldeLio.MyriadDatabaseCore6.My.Resources
Imports CsvHelper
Imports System.Threading
Imports GaldeLio.MyriadDatabaseCore6.Schedule.Day.DayTestMedia
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadPublicData.Core

Namespace Schedule
Partial Public Class Scheduler
    Implements INotifyPropertyChanged

    ''' <summary>
    ''' Returns Nothing rather than throwing on every failure path, so callers must treat Nothing as
    ''' "no answer" and not as "no plays". A successful read with no matching rows still returns a
    ''' results object.
    ''' </summary>
    Public Shared Async Function ReadNearestPlaysAsync(
        ByVal params As ReadNearestPlaysParams,
        ByVal silentMode As Boolean) _
        As System.Threading.Tasks.Task(Of ReadNearestResults)

        ' MinValue marks an unset test time, and no query can be placed around it.
        If params.TestDateTimeUtc = DateTime.MinValue Then
            Return Nothing
        End If

        ' Collects extra parameters that the adjacent-day and hour-protection builders add. They
        ' are attached to the command before the common parameters.
        Dim ParameterList As New List(Of SqlParameter)

        'Constructs the SQL
        Dim sql As String

        ' A value of zero means "exclude nothing", so the clause is left out. The
        ' @ignoreLogReference and @ignoreMediaId parameters are still bound later in every case.
        ' The media exclusion is used only by the inline album and artist queries.
        Dim IgnoreLogReferenceSql As String = If(params.IgnoreLogReference = 0L, "", " AND [Log].Reference<>@ignoreLogReference ")
        Dim IgnoreMediaIdSql As String = If(params.IgnoreMediaId = 0L, "", " AND [Log].MediaId<>@ignoreMediaId ")

        Select Case params.HistoryType
            Case HistoryTypeEnum.MediaItemHistory
                ' Set1 takes up to @nearestCount plays at or before the test time, newest first,
                ' and Set2 takes up to @nearestCount plays after it, oldest first. With a count of
                ' 2, plays at 08:00 to 12:00 on the hour and a test time of 10:30, Set1 gives
                ' 10:00 and 09:00 and Set2 gives 11:00 and 12:00, and the outer sort returns
                ' 09:00, 10:00, 11:00, 12:00. UNION without ALL also merges identical timestamps
                ' into one row.
                sql = "
SELECT * FROM (
  SELECT TOP (@nearestCount) [Log].EstimatedStartDateUtc
    FROM  [Log]
    WHERE " & If(params.ItemType IsNot Nothing, " [Log].ItemType=@itemType AND ", "") & " [Log].MediaId=@mediaId and [Log].EstimatedStartDateUtc<=@testDate  AND [Log].ItemStatus=@itemStatus
           " & IgnoreLogReferenceSql & " 
    ORDER BY [Log].EstimatedStartDateUtc DESC) as Set1
UNION
 SELECT * FROM(
  SELECT TOP (@nearestCount) [Log].EstimatedStartDateUtc
    FROM  [Log]
    WHERE " & If(params.ItemType IsNot Nothing, " [Log].ItemType=@itemType AND ", "") & " [Log].MediaId=@mediaId and [Log].EstimatedStartDateUtc>@testDate  AND [Log].ItemStatus=@itemStatus
           " & IgnoreLogReferenceSql & " 
    ORDER BY [Log].EstimatedStartDateUtc ASC) as Set2
ORDER BY EstimatedStartDateUtc  ASC"

            Case HistoryTypeEnum.ItemTitleHistory
                'ItemType refers to the item type of the item that is being checked not of the history. ItemType for the history is 11 but ItemTitleId is unique
                sql = "
SELECT * FROM (
  SELECT TOP (@nearestCount) [Log].EstimatedStartDateUtc
    FROM  [Log]
    WHERE " & If(params.ItemType IsNot Nothing, " [Log].ItemType=@itemType AND ", "") & " [Log].ItemTitleId=@ItemTitleId and [Log].EstimatedStartDateUtc<=@testDate  AND [Log].ItemStatus=@itemStatus
           " & IgnoreLogReferenceSql & " 
    ORDER BY [Log].EstimatedStartDateUtc DESC) as Set1
UNION
 SELECT * FROM(
  SELECT TOP (@nearestCount) [Log].EstimatedStartDateUtc
    FROM  [Log]
    WHERE " & If(params.ItemType IsNot Nothing, " [Log].ItemType=@itemType AND ", "") & " [Log].ItemTitleId=@ItemTitleId and [Log].EstimatedStartDateUtc>@testDate  AND [Log].ItemStatus=@itemStatus
           " & IgnoreLogReferenceSql & " 
    ORDER BY [Log].EstimatedStartDateUtc ASC) as Set2
ORDER BY EstimatedStartDateUtc  ASC"

            Case HistoryTypeEnum.ItemAlbumHistory
                ' The album is reached through the Media row of each log entry. Because the WHERE
                ' clause tests Media.AlbumId, log rows with no matching media drop out, despite
                ' the outer join.
                sql = "
SELECT * FROM(
  SELECT TOP (@nearestCount) [Log].EstimatedStartDateUtc
    FROM  [Log] LEFT OUTER JOIN  Media ON [Log].MediaId = Media.MediaId
    WHERE " & If(params.ItemType IsNot Nothing, " [Log].ItemType=@itemType AND ", "") & " Media.AlbumId =@ItemAlbumId and [Log].EstimatedStartDateUtc<=@testDate AND [Log].ItemStatus=@itemStatus
           " & IgnoreLogReferenceSql & " " & IgnoreMediaIdSql & " 
    ORDER BY [Log].EstimatedStartDateUtc DESC) as Set1
UNION
 SELECT * FROM(
  SELECT TOP (@nearestCount) [Log].EstimatedStartDateUtc
    FROM [Log] LEFT OUTER JOIN Media ON [Log].MediaId = Media.MediaId
    WHERE " & If(params.ItemType IsNot Nothing, " [Log].ItemType=@itemType AND ", "") & " Media.AlbumId=@ItemAlbumId and [Log].EstimatedStartDateUtc>@testDate  AND [Log].ItemStatus=@itemStatus
           " & IgnoreLogReferenceSql & " " & IgnoreMediaIdSql & " 
    ORDER BY [Log].EstimatedStartDateUtc ASC) as Set2
ORDER BY EstimatedStartDateUtc  ASC"

            Case HistoryTypeEnum.ArtistHistory
                ' A media item with several artists joins to several MediaArtists rows. Only rows
                ' for @artistId survive, and UNION merges any repeated timestamps.
                sql = "
SELECT * FROM(
  SELECT TOP (@nearestCount) [Log].EstimatedStartDateUtc
    FROM  [Log] LEFT OUTER JOIN  MediaArtists ON [Log].MediaId = MediaArtists.MediaId
    WHERE " & If(params.ItemType IsNot Nothing, " [Log].ItemType=@itemType AND ", "") & " MediaArtists.ArtistId =@artistId and [Log].EstimatedStartDateUtc<=@testDate AND [Log].ItemStatus=@itemStatus
           " & IgnoreLogReferenceSql & " " & IgnoreMediaIdSql & " 
    ORDER BY [Log].EstimatedStartDateUtc DESC) as Set1
UNION
 SELECT * FROM(
  SELECT TOP (@nearestCount) [Log].EstimatedStartDateUtc
    FROM [Log] LEFT OUTER JOIN MediaArtists ON [Log].MediaId = MediaArtists.MediaId
    WHERE " & If(params.ItemType IsNot Nothing, " [Log].ItemType=@itemType AND ", "") & " MediaArtists.ArtistId=@artistId and [Log].EstimatedStartDateUtc>@testDate  AND [Log].ItemStatus=@itemStatus
           " & IgnoreLogReferenceSql & " " & IgnoreMediaIdSql & " 
    ORDER BY [Log].EstimatedStartDateUtc ASC) as Set2
ORDER BY EstimatedStartDateUtc  ASC"

            Case HistoryTypeEnum.MediaItemAdjacentDayHistory, HistoryTypeEnum.ItemTitleAdjacentDayHistory, HistoryTypeEnum.ArtistAdjacentDayHistory, HistoryTypeEnum.ItemAlbumAdjacentDayHistory
                ' The caller's params object is changed here, so the defaults stay on it after the
                ' call.
                If params.AdditionalTestDateTimesUtc Is Nothing Then
                    params.AdditionalTestDateTimesUtc = New List(Of DateTime)
                End If
                ' When no extra times are supplied, the test time one day earlier and one day
                ' later are used. A test at 10:30 therefore also checks 10:30 on the previous and
                ' next day.
                If params.AdditionalTestDateTimesUtc.Count = 0 Then
                    params.AdditionalTestDateTimesUtc.Add(params.TestDateTimeUtc.AddDays(-1))
                    params.AdditionalTestDateTimesUtc.Add(params.TestDateTimeUtc.AddDays(1))
                End If

                ' The builder receives ParameterList so that it can bind the values its SQL needs,
                ' such as the extra test times.
                sql = GetAdjacentDaySql(params, IgnoreLogReferenceSql, ParameterList)

            Case HistoryTypeEnum.MediaItemNearestPlayHistory, HistoryTypeEnum.ItemTitleNearestPlayHistory, HistoryTypeEnum.ArtistNearestPlayHistory, HistoryTypeEnum.ItemAlbumNearestPlayHistory
                ' No parameter list is passed, so this SQL may only use the parameters bound
                ' below.
                sql = GetNearestPlaySql(params, IgnoreLogReferenceSql)

            Case HistoryTypeEnum.MediaItemHourProtection, HistoryTypeEnum.ItemTitleHourProtection, HistoryTypeEnum.ArtistHourProtection, HistoryTypeEnum.ItemAlbumHourProtection
                'For the hour protection check we need to save the current selection from the guide (contains the history checks).
                If HasItems(params.SequenceRanges) = False Then
                    ' Without sequence ranges there is nothing to protect, so no query is run.
                    Return Nothing
                End If

                sql = GetHourProtectionSql(params, IgnoreLogReferenceSql, ParameterList)

            Case HistoryTypeEnum.MediaItemNearestPlayHourProtection, HistoryTypeEnum.ItemTitleNearestPlayHourProtection, HistoryTypeEnum.ArtistNearestPlayHourProtection, HistoryTypeEnum.ItemAlbumNearestPlayHourProtection
                ' Uses the same SQL builder as the nearest-play history types. Only the history
                ' type recorded on the results differs.
                sql = GetNearestPlaySql(params, IgnoreLogReferenceSql)

            Case Else
                ' Unknown history types produce no query and no error report.
                Return Nothing
        End Select

        Try
            ' Both the connection and the command are disposed by Using blocks, including on the
            ' early Return Nothing and on exceptions.
            Using SqlDbConnection As SqlConnection = Await params.Database.GetNewDbConnectionAsync(False)
                ' Without a playout log for the station, the function returns before anything is
                ' executed.
                Dim LogInstance As MyriadLog = params.Database.GetSharedPlayoutLog(params.StationId, silentMode)
                If LogInstance Is Nothing Then
                    Return Nothing
                End If

                ' The SQL that is executed is whatever ProcessSqlString returns for this station's
                ' log, not the text built above.
                sql = LogInstance.ProcessSqlString(sql)

                Using SqlCmd As SqlCommand = SqlDbConnection.CreateCommand
                    SqlCmd.CommandText = sql
                    ' Builder parameters go in first. The names they use must not clash with the
                    ' common ones added below.
                    If HasItems(ParameterList) Then
                        SqlCmd.Parameters.AddRange(ParameterList.ToArray)
                    End If
                    ' Bound only when ItemType is set, which matches the optional ItemType clause
                    ' placed in the SQL.
                    If params.ItemType IsNot Nothing Then SqlCmd.Parameters.AddWithValue("@itemType", params.ItemType)
                    SqlCmd.Parameters.AddWithValue("@nearestCount", params.NearestCount)
                    SqlCmd.Parameters.AddWithValue("@ignoreLogReference", params.IgnoreLogReference)
                    SqlCmd.Parameters.AddWithValue("@ignoreMediaId", params.IgnoreMediaId)

                    ' Only the id column used by the chosen history type is bound. Each case lists
                    ' the basic, adjacent-day, nearest-play, hour-protection and nearest-play
                    ' hour-protection variants of one kind.
                    Select Case params.HistoryType
                        Case HistoryTypeEnum.MediaItemHistory, HistoryTypeEnum.MediaItemAdjacentDayHistory, HistoryTypeEnum.MediaItemNearestPlayHistory, HistoryTypeEnum.MediaItemHourProtection, HistoryTypeEnum.MediaItemNearestPlayHourProtection
                            SqlCmd.Parameters.AddWithValue("@mediaId", params.MediaId)
                        Case HistoryTypeEnum.ItemTitleHistory, HistoryTypeEnum.ItemTitleAdjacentDayHistory, HistoryTypeEnum.ItemTitleNearestPlayHistory, HistoryTypeEnum.ItemTitleHourProtection, HistoryTypeEnum.ItemTitleNearestPlayHourProtection
                            SqlCmd.Parameters.AddWithValue("@ItemTitleId", params.ItemTitleId)
                        Case HistoryTypeEnum.ArtistHistory, HistoryTypeEnum.ArtistAdjacentDayHistory, HistoryTypeEnum.ArtistNearestPlayHistory, HistoryTypeEnum.ArtistHourProtection, HistoryTypeEnum.ArtistNearestPlayHourProtection
                            SqlCmd.Parameters.AddWithValue("@artistId", params.ArtistId)
                        Case HistoryTypeEnum.ItemAlbumHistory, HistoryTypeEnum.ItemAlbumAdjacentDayHistory, HistoryTypeEnum.ItemAlbumNearestPlayHistory, HistoryTypeEnum.ItemAlbumHourProtection, HistoryTypeEnum.ItemAlbumNearestPlayHourProtection
                            SqlCmd.Parameters.AddWithValue("@ItemAlbumId", params.ItemAlbumId)
                    End Select

                    ' ToUniversalTime leaves a Utc value unchanged and converts a Local value. It
                    ' also treats an Unspecified value as local, so callers should pass a time
                    ' whose Kind is set.
                    SqlCmd.Parameters.Add("@testDate", SqlDbType.DateTime2).Value = params.TestDateTimeUtc.ToUniversalTime
                    ' Only log entries with Good status count as plays.
                    SqlCmd.Parameters.AddWithValue("@itemStatus", LogItemStatusEnum.Good)

                    Try
                        Using SqlDataReader As SqlDataReader = Await SqlCmd.ExecuteReaderRetryAsync(5, 250)
                            Dim results As New ReadNearestResults
                            results.HistoryType = params.HistoryType

                            ' ItemNumber records which id was queried, so that results for
                            ' different kinds can be told apart.
                            Select Case params.HistoryType
                                Case HistoryTypeEnum.MediaItemHistory, HistoryTypeEnum.MediaItemAdjacentDayHistory, HistoryTypeEnum.MediaItemNearestPlayHistory, HistoryTypeEnum.MediaItemHourProtection, HistoryTypeEnum.MediaItemNearestPlayHourProtection
                                    results.ItemNumber = params.MediaId
                                Case HistoryTypeEnum.ItemTitleHistory, HistoryTypeEnum.ItemTitleAdjacentDayHistory, HistoryTypeEnum.ItemTitleNearestPlayHistory, HistoryTypeEnum.ItemTitleHourProtection, HistoryTypeEnum.ItemTitleNearestPlayHourProtection
                                    results.ItemNumber = params.ItemTitleId
                                Case HistoryTypeEnum.ArtistHistory, HistoryTypeEnum.ArtistAdjacentDayHistory, HistoryTypeEnum.ArtistNearestPlayHistory, HistoryTypeEnum.ArtistHourProtection, HistoryTypeEnum.ArtistNearestPlayHourProtection
                                    results.ItemNumber = params.ArtistId
                                Case HistoryTypeEnum.ItemAlbumHistory, HistoryTypeEnum.ItemAlbumAdjacentDayHistory, HistoryTypeEnum.ItemAlbumNearestPlayHistory, HistoryTypeEnum.ItemAlbumHourProtection, HistoryTypeEnum.ItemAlbumNearestPlayHourProtection
                                    results.ItemNumber = params.ItemAlbumId
                            End Select

                            While Await SqlDataReader.ReadAsync()
                                ' Rows whose value comes back as DateTime.MinValue are skipped by
                                ' the test that follows.
                                Dim SafeDataItemValue As DateTime = SafeItem(Of DateTime)(SqlDataReader, "EstimatedStartDateUtc", DateTime.MinValue)
                                If SafeDataItemValue > DateTime.MinValue Then
                                    ' Values read from the database usually carry no Kind. Marking
                                    ' them as Utc keeps the clock value unchanged and makes the
                                    ' comparison below and later use treat them as UTC.
                                    If SafeDataItemValue.Kind = DateTimeKind.Unspecified Then
                                        SafeDataItemValue = DateTime.SpecifyKind(SafeDataItemValue, DateTimeKind.Utc)
                                    End If
                                    ' A play exactly at the test time goes to PreviousPlaysUtc,
                                    ' which matches the <= in Set1. With a test time of 10:30, a
                                    ' play at 10:30 is previous and one at 10:31 is next.
                                    If SafeDataItemValue > params.TestDateTimeUtc.ToUniversalTime Then
                                        'This was a future play.
                                        results.NextPlaysUtc.Add(SafeDataItemValue)
                                    Else
                                        'This was a past play
                                        results.PreviousPlaysUtc.Add(SafeDataItemValue)
                                    End If
                                End If
                            End While

                            ' With no rows this still returns a results object, carrying the
                            ' history type and item number but with nothing added to either list.
                            Return results
                        End Using

                    Catch Ex As Exception
                        ' Failures while executing or reading are reported with the id that
                        ' matches the history type. Media items and any other type fall to the
                        ' MediaId message.
                        Select Case params.HistoryType
                            Case HistoryTypeEnum.ItemTitleHistory, HistoryTypeEnum.ItemTitleAdjacentDayHistory,
                                    HistoryTypeEnum.ItemTitleNearestPlayHistory, HistoryTypeEnum.ItemTitleHourProtection, HistoryTypeEnum.ItemTitleNearestPlayHourProtection
                                ReportError(
                                    String.Format(
                                        DatabaseResources.ReadingNearestPlaysForItemTitle0Text,
                                        params.ItemTitleId
                                    ),
                                    Ex,
                                    silentMode,
                                    False
                                )

                            Case HistoryTypeEnum.ItemAlbumHistory, HistoryTypeEnum.ItemAlbumAdjacentDayHistory,
                                    HistoryTypeEnum.ItemAlbumNearestPlayHistory, HistoryTypeEnum.ItemAlbumHourProtection, HistoryTypeEnum.ItemAlbumNearestPlayHourProtection
                                ReportError(
                                    String.Format(
                                        DatabaseResources.ReadingNearestPlaysForAlbum0Text,
                                        params.ItemAlbumId
                                    ),
                                    Ex,
                                    silentMode,
                                    False
                                )

                            Case HistoryTypeEnum.ArtistHistory, HistoryTypeEnum.ArtistAdjacentDayHistory,
                                    HistoryTypeEnum.ArtistNearestPlayHistory, HistoryTypeEnum.ArtistHourProtection, HistoryTypeEnum.ArtistNearestPlayHourProtection
                                ReportError(
                                    String.Format(
                                        DatabaseResources.ReadingNearestPlaysForArtist0Text,
                                        params.ArtistId
                                    ),
                                    Ex,
                                    silentMode,
                                    False
                                )

                            Case Else
                                ReportError(
                                    String.Format(
                                        DatabaseResources.ReadingNearestPlaysForMediaId0Text,
                                        params.MediaId
                                    ),
                                    Ex,
                                    silentMode,
                                    False
                                )

                        End Select
                        ' After reporting, the caller gets Nothing, the same as for an unhandled
                        ' type.
                        Return Nothing
                    End Try
                End Using
            End Using

        Catch Ex As Exception
            ' Catches failures before the query runs, such as opening the connection, fetching the
            ' log or building the command. The message carries both the history type and the
            ' relevant id.
            Select Case params.HistoryType
                Case HistoryTypeEnum.ItemTitleHistory, HistoryTypeEnum.ItemTitleAdjacentDayHistory,
                        HistoryTypeEnum.ItemTitleNearestPlayHistory, HistoryTypeEnum.ItemTitleHourProtection, HistoryTypeEnum.ItemTitleNearestPlayHourProtection
                    ReportError(String.Format(DatabaseResources.GettingConnectionToDatabaseToRead0NearestPlaysFor1Text, params.HistoryType, params.ItemTitleId), Ex, silentMode, False)

                Case HistoryTypeEnum.ItemAlbumHistory, HistoryTypeEnum.ItemAlbumAdjacentDayHistory, HistoryTypeEnum.ItemAlbumNearestPlayHistory, HistoryTypeEnum.ItemAlbumHourProtection, HistoryTypeEnum.ItemAlbumNearestPlayHourProtection
                    ReportError(String.Format(DatabaseResources.GettingConnectionToDatabaseToRead0NearestPlaysFor1Text, params.HistoryType, params.ItemAlbumId), Ex, silentMode, False)

                Case HistoryTypeEnum.ArtistHistory, HistoryTypeEnum.ArtistAdjacentDayHistory, HistoryTypeEnum.ArtistNearestPlayHistory, HistoryTypeEnum.ArtistHourProtection, HistoryTypeEnum.ArtistNearestPlayHourProtection
                    ReportError(String.Format(DatabaseResources.GettingConnectionToDatabaseToRead0NearestPlaysFor1Text, params.HistoryType, params.ArtistId), Ex, silentMode, False)

                Case Else
                    ReportError(String.Format(DatabaseResources.GettingConnectionToDatabaseToRead0NearestPlaysFor1Text, params.HistoryType, params.MediaId), Ex, silentMode, False)

            End Select
            ' Connection-stage failures also end in Nothing, so callers see every failure the same
            ' way.
            Return Nothing
        End Try

    End Function

End Class
End Namespace
