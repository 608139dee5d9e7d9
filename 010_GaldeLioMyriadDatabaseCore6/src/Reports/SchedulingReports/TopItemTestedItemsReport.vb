Imports System.Data.SqlClient
Imports GaldeLio.Common6
Imports GaldeLio.MyriadCore6

Namespace Reports.SchedulingReports

    ''' <summary>
    ''' Counts, for each scheduled hour of the run dates, how often each rule rejected an item of
    ''' one kind, most rejections first.
    ''' </summary>
    Public Class TopItemTestedItemsReport
        Inherits ReportBase

        Public MyriadDatabase As MyriadDatabaseBase
        Public Log As ILog
        Public ItemType As MyriadItemTypes

        Public Overrides ReadOnly Property StationId As Integer
            Get
                Return If(Log Is Nothing, -1, Log.StationId)
            End Get
        End Property

        Public Overrides ReadOnly Property UsesRunDates As Boolean
            Get
                Return True
            End Get
        End Property

        Protected Overrides Async Function DoCreateReportWorkAsync(results As IList(Of ReportItem), progress As ProgressClass, props As Dictionary(Of String, String), metrics As Dictionary(Of String, Double), ct As Threading.CancellationToken) As Threading.Tasks.Task(Of Boolean)
            Try
                Const sqlText = "SELECT [LogSequenceBase],[RuleNumber],COUNT(*) AS RejectedCount FROM [ScheduledRejectedItems] " &
                                "WHERE [StationId]=@StationId AND [ItemType]=@ItemType AND [LogSequenceBase]>=@StartSequenceBase AND [LogSequenceBase]<=@EndSequenceBase " &
                                "GROUP BY [LogSequenceBase],[RuleNumber] ORDER BY [LogSequenceBase],COUNT(*) DESC"
                Using cn = Await DirectCast(MyriadDatabase, MyriadDatabase).GetNewDbConnectionAsync(False), cm = New SqlCommand(sqlText, cn)
                    cm.Parameters.Add("@StationId", SqlDbType.Int).Value = Log.StationId
                    cm.Parameters.Add("@ItemType", SqlDbType.Int).Value = CInt(ItemType)
                    cm.Parameters.Add("@StartSequenceBase", SqlDbType.Int).Value = LogItemSequence.GetSequenceBaseFromUtcDateTime(StartDateUtc)
                    cm.Parameters.Add("@EndSequenceBase", SqlDbType.Int).Value = LogItemSequence.GetSequenceBaseFromUtcDateTime(EndDateUtc)
                    Using dr As SqlDataReader = Await cm.ExecuteReaderAsync(ct)
                        Do While Await dr.ReadAsync(ct)
                            Dim item As New RuleFailsReportItem With {
                                .ScheduledHour = LogItemSequence.GetUtcDateTimeFromSequenceBase(DatabaseMethods.SafeItem(Of Integer)(dr, "LogSequenceBase", 0)).ToLocalTime.ToString("f"),
                                .RuleName = EnumDescription(CType(DatabaseMethods.SafeItem(Of Integer)(dr, "RuleNumber", 0), Schedule.Rules.RuleBase.RuleNumberEnum)),
                                .RejectedCount = DatabaseMethods.SafeItem(Of Integer)(dr, "RejectedCount", 0)}
                            item.FirstColumn = item.ScheduledHour
                            item.SecondColumn = item.RuleName
                            results.Add(item)
                        Loop
                    End Using
                End Using
                Return True
            Catch ex As Exception
                ReportError("reading the rule fails per hour", ex, SilentMode, True)
                Return False
            End Try
        End Function

    End Class

    Public Class RuleFailsReportItem : Inherits ReportItem
        Public Property ScheduledHour As String
        Public Property RuleName As String
        Public Property RejectedCount As Integer
    End Class

End Namespace
