' Lists listener requests from the scheduled log for the run date range. It queries log rows that
' have a media item, carry the request flag and fall inside the range of sequence bases. Each row
' becomes a ScheduledMediaItemReportItem holding the scheduled hour, title, artist, estimated
' start time and a request status. Log must be set before the report runs, because the query text,
' the station and every item's StationId all come from it.
Imports System.Data.SqlClient
Imports GaldeLio.SmoothStream6
Imports GaldeLio.Common6


Namespace Reports.ScheduledLog

    Public Class ScheduledLogListenerRequestsReport
        Inherits ReportBase
        Public MyriadDatabase As MyriadDatabase
        Public Log As MyriadLog

#Region "Overriden functions for ReportBase"
        Public Overrides ReadOnly Property StationId As Integer
            Get
                ' Returns -1 as the station when no log is attached.
                Return If(Log Is Nothing, -1, Log.StationId)
            End Get
        End Property
        Public Overrides ReadOnly Property UsesRunDates As Boolean
            Get
                Return True
            End Get
        End Property
        Public Overrides ReadOnly Property ShowFilters As Boolean
            Get
                Return True
            End Get
        End Property

        Protected Overrides Async Function DoCreateReportWorkAsync(results As IList(Of ReportItem), progress As ProgressClass, props As Dictionary(Of String, String), metrics As Dictionary(Of String, Double), ct As Threading.CancellationToken) As Threading.Tasks.Task(Of Boolean)

            Try
                Dim sqlText = "SELECT [SequenceBase],[ItemTitle],[ArtistName1],[MediaId],[ItemStatus],[ItemFlags],[EstimatedStartDateUtc] FROM [Log] 
WHERE (MediaId<>0) AND ([ItemFlags] & @RequestPositionFlag) = @RequestPositionFlag
AND          ([SequenceBase]>=@StartSequenceBase AND [SequenceBase]<=@EndSequenceBase)
ORDER BY SequenceBase,SequenceIndex"
                ' The raw SQL text is passed through the log before it runs, so the command
                ' executes the log's processed version and not the literal text above.
                sqlText = Log.ProcessSqlString(sqlText)

                Using cn = Await MyriadDatabase.GetNewDbConnectionAsync(False), cm = New SqlCommand(sqlText, cn)
                    ' Both run dates are turned into sequence bases. The WHERE clause keeps bases
                    ' between them, with both ends included, and the rows are ordered by base and
                    ' then by index.
                    cm.Parameters.Add("@StartSequenceBase", SqlDbType.Int).Value = LogItemSequence.GetSequenceBaseFromUtcDateTime(StartDateUtc)
                    cm.Parameters.Add("@EndSequenceBase", SqlDbType.Int).Value = LogItemSequence.GetSequenceBaseFromUtcDateTime(EndDateUtc)
                    ' The flag test compares the masked value with the mask itself, so a row is
                    ' kept only when every bit of this value is set in ItemFlags.
                    cm.Parameters.Add("@RequestPositionFlag", SqlDbType.Int).Value = 512
                    Using dr As SqlDataReader = Await cm.ExecuteReaderAsync
                        Do While Await dr.ReadAsync
                            Dim item As New ScheduledMediaItemReportItem With {
                                .StationId = Log.StationId
                            }
                            ' The sequence base is turned back into its UTC hour and then shown in
                            ' local time, using the full date, short time format.
                            Dim scheduledHour As Date = LogItemSequence.GetUtcDateTimeFromSequenceBase(DatabaseMethods.SafeItem(Of Integer)(dr, "SequenceBase", 0))
                            scheduledHour = scheduledHour.ToLocalTime
                            item.ScheduledHour = scheduledHour.ToString("f")
                            item.ItemTitle = DatabaseMethods.SafeItem(dr, "ItemTitle", "")
                            item.ItemSubTitle = DatabaseMethods.SafeItem(dr, "ArtistName1", "")
                            item.MediaId = DatabaseMethods.SafeItem(Of Integer)(dr, "MediaId", 0)
                            item.EstimatedStartDateTimeUtc = DatabaseMethods.SafeItem(Of Date)(dr, "EstimatedStartDateUtc", Date.MinValue)
                            ' A missing start date falls back to Date.MinValue before the local
                            ' conversion and trimming.
                            item.EstimatedStartDateTime = TrimmedTime(item.EstimatedStartDateTimeUtc.ToLocalTime.TimeOfDay, TrimTimeParts.LMinsSecs)
                            Dim itemFlags As LogItemFlagsEnum = DatabaseMethods.SafeItem(Of LogItemFlagsEnum)(dr, "ItemFlags", Nothing)
                            ' Unmatched takes priority over fulfilled when both flags are set. A
                            ' row with neither flag is shown as pending.
                            If itemFlags.HasFlag(LogItemFlagsEnum.RequestUnmatched) Then
                                item.Status = "No request found"
                            ElseIf itemFlags.HasFlag(LogItemFlagsEnum.RequestFulfilled) Then
                                item.Status = "Requested"
                            Else
                                item.Status = "(Pending)"
                            End If
                            results.Add(item)
                        Loop
                    End Using
                End Using

                Return True

            Catch ex As Exception
                ' On any failure the error is reported and False is returned, and any rows already
                ' added stay in results.
                ReportError("reading Listener Requests from the Scheduled Log", ex, SilentMode, True)
                Return False
            Finally

            End Try

        End Function

#End Region

    End Class


End Namespace
