' Lists every scheduled occurrence of one media item in a station's log within the run dates. One
' SQL query selects log rows with that MediaId whose SequenceBase falls between the bases derived
' from StartDateUtc and EndDateUtc, ordered by sequence. Each row becomes a
' ScheduledMediaItemReportItem carrying its scheduled hour, titles, estimated start time and a
' status text. MyriadDatabase, Log and a positive MediaId must be set first; errors go through
' ReportError and end the work with False.
Imports System.Threading

Imports GaldeLio.Common6
Imports GaldeLio.Common6.DatabaseMethods
Imports GaldeLio.MyriadDatabaseCore6.My
Imports GaldeLio.MyriadDatabaseCore6.My.Resources

Imports GaldeLio.MyriadCore6

Namespace Reports.ScheduledLog

    Public Class ScheduledMediaItemReport
        Inherits ReportBase

        Public MyriadDatabase As MyriadDatabase
        Public Log As MyriadLog
        Public MediaId As Integer

        Public Overrides ReadOnly Property StationId As Integer
            Get
                If Log Is Nothing Then Return -1
                Return Log.StationId
            End Get
        End Property

        Public Overrides ReadOnly Property UsesRunDates As Boolean = True
        Protected Overrides Async Function DoCreateReportWorkAsync(results As IList(Of ReportItem), progress As ProgressClass, props As Dictionary(Of String, String), metrics As Dictionary(Of String, Double), ct As CancellationToken) As Task(Of Boolean)

            ' Paired with ExitMethod2 on every path: explicitly on the early return below, and
            ' through the Finally for paths inside the Try.
            EnterMethod2(DebugMode.NoConstraints, $"MediaId: {MediaId}")

            ' A zero or negative MediaId fails without touching the database.
            If MediaId <= 0 Then
                ExitMethod2(DebugMode.NoConstraints, "Invalid mediaID")
                Return False
            End If

            Try
                Dim Sql As String = "SELECT [SequenceBase],[ItemTitle],[ArtistName1],[ItemStatus],[ItemFlags],[EstimatedStartDateUtc],[PlayingState],[PlayedDateUtc],[FailureCode] FROM [Log] 
WHERE MediaId=@MediaId
AND          ([SequenceBase]>=@StartSequenceBase AND [SequenceBase]<=@EndSequenceBase)
ORDER BY SequenceBase,SequenceIndex"
                Sql = Log.ProcessSqlString(Sql)

                Try

                    ' The connection and the command are both disposed when the Using block ends,
                    ' including when the read throws.
                    Using DbConn = Await MyriadDatabase.GetNewDbConnectionAsync(False), DbCmd = New SqlClient.SqlCommand(Sql, DbConn)

                        DbCmd.Parameters.AddWithValue("@MediaId", MediaId)

                        ' The WHERE clause treats both sequence-base bounds as inclusive.
                        DbCmd.Parameters.Add("@StartSequenceBase", SqlDbType.Int).Value = LogItemSequence.GetSequenceBaseFromUtcDateTime(StartDateUtc)
                        DbCmd.Parameters.Add("@EndSequenceBase", SqlDbType.Int).Value = LogItemSequence.GetSequenceBaseFromUtcDateTime(EndDateUtc)

                        Using rdr = Await DbCmd.ExecuteReaderAsync()

                            Do While Await rdr.ReadAsync

                                Dim dd = New ScheduledMediaItemReportItem With {
                                    .StationId = Log.StationId
                                }
                                Dim dr As ScheduledMediaItemReportItem

                                ' SequenceBase is converted back to the hour's UTC date and shown
                                ' in local time; a missing value falls back to 0 before
                                ' conversion.
                                dd.ScheduledHour = LogItemSequence.GetUtcDateTimeFromSequenceBase(SafeItem(Of Integer)(rdr, "SequenceBase", 0)).ToLocalTime.ToString("f")
                                dd.ItemTitle = SafeItem(rdr, "ItemTitle", "")
                                dd.ItemSubTitle = SafeItem(rdr, "ArtistName1", "")
                                dd.MediaId = MediaId

                                ' A missing estimated start falls back to DateTime.MinValue.
                                dd.EstimatedStartDateTimeUtc = SafeItem(Of DateTime)(rdr, "EstimatedStartDateUtc", DateTime.MinValue)
                                dr = dd
                                dr.EstimatedStartDateTime = TrimmedTime(dr.EstimatedStartDateTimeUtc.ToLocalTime.TimeOfDay, TrimTimeParts.LMinsSecs)
                                ' Later steps overwrite earlier ones. A NoAvailablePlayer failure
                                ' is set first, then any playing state above None replaces it, and
                                ' a played date is used only when there is no playing state.
                                Dim failureCode = SafeItem(Of LogItemFailureCodeFlags)(rdr, "FailureCode", LogItemFailureCodeFlags.None)
                                If failureCode = LogItemFailureCodeFlags.NoAvailablePlayer Then
                                    dr.Status = failureCode.EnumDescription
                                End If
                                Dim playingState = SafeItem(Of LogItemPlayingStateEnum)(rdr, "PlayingState", LogItemPlayingStateEnum.None)
                                If playingState > LogItemPlayingStateEnum.None Then
                                    dr.Status = playingState.EnumDescription
                                Else
                                    ' Nothing for a DateTime is DateTime.MinValue, so this holds
                                    ' only when a played date later than that was read.
                                    If SafeItem(Of DateTime)(rdr, "PlayedDateUtc", DateTime.MinValue) > Nothing Then
                                        dr.Status = MediaResources.PlayedText
                                    End If
                                End If

                                results.Add(dr)

                            Loop

                        End Using

                    End Using

                Catch Err As Exception

                    ' Covers failures while opening the connection or reading rows; the outer
                    ' handler covers errors before that, such as while preparing the SQL.
                    ReportError(String.Format(MediaResources.ReadingListMediaItemsThatHave0AsListMemberText, MediaId), Err, SilentMode, True)

                    Return False

                End Try

            Catch Err As Exception

                ReportError(String.Format(MediaResources.ReadingListMediaItemsThatAreConnectedWithMediaId0Text, MediaId), Err, SilentMode, True)

                Return False

            Finally

                ExitMethod2(DebugMode.NoConstraints, "")

            End Try

            ' Reached only when every row was read without error; an empty result still returns
            ' True.
            Return True

        End Function

    End Class

End Namespace
