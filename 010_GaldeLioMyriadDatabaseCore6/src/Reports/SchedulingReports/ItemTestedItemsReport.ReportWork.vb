Imports System.Data.SqlClient
Imports GaldeLio.Common6
Imports GaldeLio.MyriadCore6

Namespace Reports.SchedulingReports

    ''' <summary>
    ''' Lists the items the scheduler tested and rejected, as kept in ScheduledRejectedItems when the
    ''' station keeps its tested items: for one log item (LogItem, MediaItemsInLog), or for one media
    ''' item over the run dates (Item, MediaItemHours).
    ''' </summary>
    Partial Public Class ItemTestedItemsReport
        Inherits ReportBase

        Public MyriadDatabase As MyriadDatabase
        Public Log As MyriadLog
        Public LogItem As LogItem
        Public MediaItem As MyriadMediaEngineCore6.MediaItem

        Private ReadOnly _ReportType As ReportTypeEnum

        Public Sub New(reportType As ReportTypeEnum)
            _ReportType = reportType
        End Sub

        Private ReadOnly Property IsLogItemReport As Boolean
            Get
                Return _ReportType = ReportTypeEnum.LogItem OrElse _ReportType = ReportTypeEnum.MediaItemsInLog
            End Get
        End Property

        Public Overrides ReadOnly Property StationId As Integer
            Get
                Return If(Log Is Nothing, -1, Log.StationId)
            End Get
        End Property

        Public Overrides ReadOnly Property UsesRunDates As Boolean
            Get
                Return Not IsLogItemReport
            End Get
        End Property

        Protected Overrides Async Function DoCreateReportWorkAsync(results As IList(Of ReportItem), progress As ProgressClass, props As Dictionary(Of String, String), metrics As Dictionary(Of String, Double), ct As Threading.CancellationToken) As Threading.Tasks.Task(Of Boolean)
            Try
                Dim sqlText = "SELECT r.[LogSequenceBase],r.[RuleNumber],r.[PassNumber],r.[MediaId],r.[RelatedItemId1],r.[RelatedDateUtc],m.[DisplayAs],m.[DisplayBy] " &
                              "FROM [ScheduledRejectedItems] r LEFT JOIN [Media] m ON m.[MediaId]=r.[MediaId] "
                If IsLogItemReport Then
                    sqlText &= "WHERE r.[LogReference]=@LogReference ORDER BY r.[PassNumber],r.[Reference]"
                Else
                    sqlText &= "WHERE r.[StationId]=@StationId AND r.[MediaId]=@MediaId AND r.[LogSequenceBase]>=@StartSequenceBase AND r.[LogSequenceBase]<=@EndSequenceBase " &
                               "ORDER BY r.[LogSequenceBase],r.[PassNumber]"
                End If

                Using cn = Await MyriadDatabase.GetNewDbConnectionAsync(False), cm = New SqlCommand(sqlText, cn)
                    If IsLogItemReport Then
                        cm.Parameters.Add("@LogReference", SqlDbType.Int).Value = LogItem.Reference
                    Else
                        cm.Parameters.Add("@StationId", SqlDbType.Int).Value = Log.StationId
                        cm.Parameters.Add("@MediaId", SqlDbType.Int).Value = MediaItem.MediaId
                        cm.Parameters.Add("@StartSequenceBase", SqlDbType.Int).Value = LogItemSequence.GetSequenceBaseFromUtcDateTime(StartDateUtc)
                        cm.Parameters.Add("@EndSequenceBase", SqlDbType.Int).Value = LogItemSequence.GetSequenceBaseFromUtcDateTime(EndDateUtc)
                    End If
                    Using dr As SqlDataReader = Await cm.ExecuteReaderAsync(ct)
                        Do While Await dr.ReadAsync(ct)
                            Dim item As New TestedItemReportItem With {
                                .MediaId = DatabaseMethods.SafeItem(Of Integer)(dr, "MediaId", 0),
                                .Title = DatabaseMethods.SafeItem(dr, "DisplayAs", ""),
                                .Artist = DatabaseMethods.SafeItem(dr, "DisplayBy", ""),
                                .RuleName = EnumDescription(CType(DatabaseMethods.SafeItem(Of Integer)(dr, "RuleNumber", 0), Schedule.Rules.RuleBase.RuleNumberEnum)),
                                .PassNumber = DatabaseMethods.SafeItem(Of Integer)(dr, "PassNumber", 0),
                                .ScheduledHour = LogItemSequence.GetUtcDateTimeFromSequenceBase(DatabaseMethods.SafeItem(Of Integer)(dr, "LogSequenceBase", 0)).ToLocalTime.ToString("f")}
                            ' The related item and date say what the rejected item clashed with.
                            Dim relatedId = DatabaseMethods.SafeItem(Of Integer)(dr, "RelatedItemId1", 0)
                            Dim relatedDateUtc = DatabaseMethods.SafeItem(Of Date)(dr, "RelatedDateUtc", Date.MinValue)
                            item.Details = String.Join(" ", {If(relatedId <> 0, relatedId.ToString, ""), If(relatedDateUtc > Date.MinValue, relatedDateUtc.ToLocalTime.ToString("g"), "")}).Trim
                            item.Reference = item.MediaId
                            item.FirstColumn = item.Title
                            item.SecondColumn = item.RuleName
                            results.Add(item)
                        Loop
                    End Using
                End Using
                Return True
            Catch ex As Exception
                ReportError("reading the tested items", ex, SilentMode, True)
                Return False
            End Try
        End Function

    End Class

    ''' <summary>
    ''' One rejected item: what it was, which rule rejected it, on which pass and hour.
    ''' </summary>
    Public Class TestedItemReportItem : Inherits ReportItem
        Public Property MediaId As Integer
        Public Property Title As String
        Public Property Artist As String
        Public Property RuleName As String
        Public Property PassNumber As Integer
        Public Property Details As String
        Public Property ScheduledHour As String
    End Class

End Namespace
