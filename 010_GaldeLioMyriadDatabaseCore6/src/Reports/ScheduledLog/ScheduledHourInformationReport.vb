' Builds a report grid with one row per day and 24 hourly cells, showing which hours of a
' station's log have been scheduled. DoCreateReportWorkAsync reads hour-start items from Log for
' the report range. It can also query the database for a count of flagged link and song items in
' each hour. It then walks day by day over whole weeks, filling HourInformationReportItem rows and
' adding a separator row before each new week. HourInformationHeader holds each row's title, and
' HourInformation holds the values of each hourly cell.
Namespace Reports.ScheduledLog
Public Class ScheduledHourInformationReport
    Inherits ReportBase

    Public MyriadDatabase As MyriadDatabaseBase
    Public Log As ILog

    Private _UsesRunDates As Boolean = True

    Private _ShowAlternatingRowColors As Boolean = False

    ''' <summary>
    ''' Returns -1 while no log is assigned, so the station is known only once Log is set.
    ''' </summary>
    Public Overrides ReadOnly Property StationId As Integer
        Get
            If Log Is Nothing Then
                Return -1
            Else
                Return Log.StationId
            End If
        End Get
    End Property

    Public Overrides ReadOnly Property UsesRunDates As Boolean
        Get
            Return _UsesRunDates
        End Get
    End Property

    Public Overrides ReadOnly Property ShowAlternatingRowColors As Boolean
        Get
            Return _ShowAlternatingRowColors
        End Get
    End Property

    Public Class HourInformationReportItem

        Inherits ReportItem

        Public Property Header As New HourInformationHeader

        Public Property ScheduledDateLocal As DateTime

        Public Property HourStatus As New List(Of HourInformation)

        Public Sub New()

        End Sub

        ''' <summary>
        ''' Pre-fills exactly 24 empty cells, so the report loop can index HourStatus(h) directly
        ''' for hours 0 to 23. The parameterless constructor leaves HourStatus empty.
        ''' </summary>
        Public Sub New(scheduledDateLocal As DateTime, scheduledDayString As String)
            Me.ScheduledDateLocal = scheduledDateLocal

            For h = 0 To 23
                HourStatus.Add(New HourInformation)
            Next

            Me.FirstColumn = scheduledDayString

            Header.RowTitle = scheduledDayString
        End Sub
    End Class

    ''' <summary>
    ''' Creates the report content.
    ''' Rows are added to results.
    ''' </summary>
    Protected Overrides Async Function DoCreateReportWorkAsync(results As IList(Of ReportItem),
                                                               progress As Common6.ProgressClass,
                                                               props As Dictionary(Of String, String),
                                                               metrics As Dictionary(Of String, Double),
                                                               ct As Threading.CancellationToken) As Task(Of Boolean)

        ' Without a log there is nothing to read, so the report ends with no rows.
        If Me.Log Is Nothing Then
            Return False
        End If

        Dim Log As ILog = Me.Log

        ' Yielding lets the caller continue before any reading starts.
        Await Task.Yield

        If progress IsNot Nothing Then

            progress.CurrentActionCaption = String.Format(My.Resources.DatabaseResources.ReadingHourInformationFromToText,
                StartDateUtc.ToLocalTime().ToString("f"), EndDateUtc.ToLocalTime().ToString("f"))
            progress.CurrentActionProgress = 0
        End If

        Dim HourStartItems = Await Log.ReadHourStartItemsAsync(StartDateUtc, EndDateUtc, ct, False)
        ' A cancelled read returns False before any rows are added.
        If ct.IsCancellationRequested Then
            Return False
        End If

        ' The grid spans from the start of the week holding the first local date to six days after
        ' the start of the week holding the last, so only whole weeks are shown.
        Dim firstDate As Date = ModGeneral.StartOfWeek(StartDateUtc.ToLocalTime.Date)
        Dim lastDate As Date = ModGeneral.StartOfWeek(EndDateUtc.ToLocalTime.Date).AddDays(6)
        Dim LocalDate As Date

        Dim BadCounts As New Dictionary(Of Integer, Integer)

        ' Counts are looked up only for a concrete MyriadDatabase with at least one hour-start
        ' item. Otherwise every UnscheduledItemCount stays 0.
        If TypeOf MyriadDatabase Is MyriadDatabase Then
            If HourStartItems IsNot Nothing AndAlso HourStartItems.Count > 0 Then
                Dim mp As MyriadDatabase = CType(MyriadDatabase, MyriadDatabase)
                Try
                    Using nDBConnection = Await mp.GetNewDbConnectionAsync(False)

                        ' Counts Log rows of item type 3 or 7 whose status has bit 1 set, grouped
                        ' by SequenceBase. The range is bounded by the SequenceBase values of the
                        ' first and last hour-start items.
                        Dim SQL As String = "SELECT COUNT(Reference) AS BadCount, SequenceBase " & vbNewLine &
                                "FROM [Log]" & vbNewLine &
                                "WHERE        (ItemType = @LinkType OR ItemType = @SongType) AND (ItemStatus & 1 = 1)" & vbNewLine &
                                "AND          ([SequenceBase]>=@StartSequenceBase AND [SequenceBase]<=@EndSequenceBase)" & vbNewLine &
                                "GROUP BY SequenceBase" & vbNewLine &
                                "order by SequenceBase"
                        ' Lets a MyriadLog rewrite the query text before it runs.
                        If TypeOf Me.Log Is MyriadLog Then
                            SQL = CType(Me.Log, MyriadLog).ProcessSqlString(SQL)
                        End If
                        Using nDbCommand As New SqlClient.SqlCommand(SQL, nDBConnection)

                            nDbCommand.Parameters.AddWithValue("@LinkType", 3)
                            nDbCommand.Parameters.AddWithValue("@SongType", 7)

                            nDbCommand.Parameters.Add("@StartSequenceBase", SqlDbType.Int).Value = HourStartItems.First.SequenceBase

                            nDbCommand.Parameters.Add("@EndSequenceBase", SqlDbType.Int).Value = HourStartItems.Last.SequenceBase

                            Using dataReader1 As SqlClient.SqlDataReader = Await Common6.DatabaseMethods.ExecuteReaderRetryAsync(nDbCommand, 5, 250)
                                Do While Await dataReader1.ReadAsync()
                                    ' GROUP BY gives each SequenceBase only once, so Add does not
                                    ' meet a duplicate key. Missing columns fall back to 0.
                                    BadCounts.Add(Common6.DatabaseMethods.SafeItem(Of Integer)(dataReader1, "SequenceBase", 0), Common6.DatabaseMethods.SafeItem(Of Integer)(dataReader1, "BadCount", 0))
                                Loop
                            End Using
                        End Using
                    End Using
                Catch ex As Exception
                End Try
            End If
        End If


        LocalDate = firstDate
        ' Cancellation stops the walk early, but the method still returns True with the rows
        ' already added.
        Do Until LocalDate > lastDate Or ct.IsCancellationRequested
            ' A separator is added only when a row already exists, so the first week has none.
            If results.Count > 0 AndAlso ModGeneral.StartOfWeek(LocalDate) = LocalDate Then
                Dim placeholder = New HourInformationReportItem(LocalDate, String.Format(Localisation.My.Resources.DateTimeResources.Week0Text, ModGeneral.GetIso8601WeekOfYear(LocalDate)))
                placeholder.Header.IsSeparatorRow = True
                placeholder.HourStatus.ForEach(Sub(i) i.IsSeparator = True)
                results.Add(placeholder)
            End If
            Dim t = New HourInformationReportItem(LocalDate, LocalDate.ToLongDateString)
            For h = 0 To 23
                ' Matches on exact equality between the item's UTC start and local midnight plus h
                ' hours, converted to UTC. Hours with no match keep their blank cell.
                Dim item = HourStartItems.FirstOrDefault(Function(h1) (h1.HourStartDateTimeUtc = LocalDate.AddHours(h).ToUniversalTime))
                If item IsNot Nothing Then
                    'found hour status
                    With item
                        t.HourStatus(h).HourMode = .HourMode
                        t.HourStatus(h).ShowTitle = .ShowName
                        t.HourStatus(h).CreatedDate = .CreatedDateTime.ToLocalTime.ToString("f")

                        If CBool(.HourFlags And LogItemFlagsEnum.HourScheduled) Then
                            t.HourStatus(h).Scheduled = True
                            ' Adverts are marked as merged only inside an hour that is already
                            ' flagged as scheduled.
                            If CBool(.HourFlags And LogItemFlagsEnum.HourAdvertsMerged) Then
                                t.HourStatus(h).AdvertsMerged = True
                            End If
                        End If
                        ' When no count exists for the hour's SequenceBase, TryGetValue writes 0
                        ' into the cell.
                        BadCounts.TryGetValue(.SequenceBase, t.HourStatus(h).UnscheduledItemCount)

                    End With
                End If
            Next
            results.Add(t)
            LocalDate = LocalDate + TimeSpan.FromDays(1)
        Loop

        ' Clears only the local copy; the Log field keeps its value.
        Log = Nothing

        Return True

    End Function

End Class

Public Class HourInformationHeader
    Public Property IsSeparatorRow As Boolean

    Public Property RowTitle As String

End Class

''' <summary>
''' Values for one hourly cell. CreatedDate is kept as a local time string already formatted with
''' "f".
''' </summary>
Public Class HourInformation
    Public Property IsSeparator As Boolean
    Public Property ShowTitle As String
    Public Property HourMode As DbCoreShared.QaeModeEnum
    Public Property CreatedDate As String
    Public Property Scheduled As Boolean
    Public Property AdvertsMerged As Boolean
    Public Property UnscheduledItemCount As Integer

End Class
End Namespace
