' Defines three reports, each a nested ReportBase subclass with its own ReportItem row type, and
' each fills the results list in DoCreateReportWorkAsync. Two of them query SQL Server system
' views through a retrying reader, map each row into an item with SafeItem defaults, and return
' False if cancellation is requested mid-read. The third reads location records from the
' application database, keeps those used in the last 30 days, and builds one summary row per
' network. Each report needs its source field (StationDatabase, ConnectionSettings or
' MyriadDatabase) set before it runs, or it returns False with no rows.
Imports System.Data.SqlClient
Imports CsvHelper.Configuration.Attributes

Imports GaldeLio.Common6

Namespace Reports

    Public Class Database

#Region "Constants"
        ''' <summary>
        ''' Fragmentation threshold, in percent, at or above which an index gets a rebuild
        ''' recommendation; it is also formatted into the report notes.
        ''' </summary>
        Private Const REPORT_PAGE_FRAGMENTATION_PERCENTAGE As Double = 30
        ''' <summary>
        ''' Minimum page count for a recommendation, so small indexes are never flagged: 150 pages
        ''' at 80% gets none, while 200 pages at 30% gets one.
        ''' </summary>
        Private Const REPORT_PAGE_COUNT As Integer = 200
#End Region

#Region "Nested class - DatabaseFileStatsReport"
        ''' <summary>
        ''' Lists fragmentation for the indexes of the station database's tables, worst first, and
        ''' flags the large, badly fragmented ones.
        ''' </summary>
        Public Class DatabaseFileStatsReport
            Inherits ReportBase

#Region "Nested class - DatabaseFileStatsReportItem"
            Public Class DatabaseFileStatsReportItem
                Inherits ReportItem

                Public Property TableName As String
                Public Property IndexName As String
                Public Property Fragmentation As Double
                ''' <summary>
                ''' Ignore keeps this formatted text out of CSV output, so only the raw
                ''' Fragmentation number is exported.
                ''' </summary>
                <Ignore>
                Public ReadOnly Property FragmentationPercentage As String
                    Get
                        ' F0 rounds to a whole number, so 37.6 becomes "38%".
                        Return Fragmentation.ToString("F0") & "%"
                    End Get
                End Property
                Public Property PageCount As Integer
                ''' <summary>
                ''' Left as Nothing unless both thresholds are met in the read loop.
                ''' </summary>
                Public Property Recommendation As String

            End Class
#End Region

            Public Overrides ReadOnly Property UsesRunDates As Boolean = False
            ''' <summary>
            ''' Must be assigned before the report runs; if it is Nothing the work returns False.
            ''' </summary>
            Public StationDatabase As MyriadDatabase
            Public Overrides ReadOnly Property StationId As Integer = -1

            Sub New()
                TitlePrefix = My.Resources.DatabaseResources.DatabaseFileStatisticsReportText
                ' The threshold goes through ToInvariantString so the notes show it the same way
                ' in every culture.
                NotesText = String.Format(My.Resources.DatabaseResources.InformationYouShouldConsiderUsingSqlRebuildIndexOptionMoreThan0FragmentationContactGaldeLioForInformationOnScriptsThatCanDoThisAutomaticallyText, ToInvariantString(REPORT_PAGE_FRAGMENTATION_PERCENTAGE), REPORT_PAGE_COUNT)
            End Sub

            ''' <summary>
            ''' Uses two Try levels: a failure getting the connection is reported and returns False,
            ''' but a failure while querying or reading is reported and still returns True, keeping
            ''' the rows added before the error.
            ''' </summary>
            Protected Overrides Async Function DoCreateReportWorkAsync(results As IList(Of ReportItem), progress As ProgressClass, props As Dictionary(Of String, String), metrics As Dictionary(Of String, Double), ct As Threading.CancellationToken) As Task(Of Boolean)
                If StationDatabase Is Nothing Then
                    Return False
                End If
                Dim db As MyriadDatabase = StationDatabase
                Try
                    Dim conn As SqlConnection = Await db.GetNewDbConnectionAsync(False)
                    Using conn
                        'http://stackoverflow.com/a/28453889
                        'https://www.mssqltips.com/sqlservertip/2641/seeing-fragmentation-by-using-dmv-in-sql-server-for-given-sql-server-table/
                        Using comm As New SqlCommand("SELECT dbtables.[name] as 'TableName', dbindexes.[name] as 'IndexName',indexstats.avg_fragmentation_in_percent as 'Fragmentation',indexstats.page_count as 'PageCount'
FROM sys.dm_db_index_physical_stats (DB_ID(), NULL, NULL, NULL, NULL) AS indexstats
INNER JOIN sys.tables dbtables on dbtables.[object_id] = indexstats.[object_id]
INNER JOIN sys.schemas dbschemas on dbtables.[schema_id] = dbschemas.[schema_id]
INNER JOIN sys.indexes AS dbindexes ON dbindexes.[object_id] = indexstats.[object_id]
AND indexstats.index_id = dbindexes.index_id
WHERE indexstats.database_id = DB_ID() AND indexstats.page_count>2 
ORDER BY indexstats.avg_fragmentation_in_percent desc", conn)
                            ' The query is limited to the current database and to indexes over 2
                            ' pages, and its descending fragmentation order is kept in the
                            ' results.
                            Try
                                ' ExecuteReaderRetryAsync is called with 5 and 250 as its retry
                                ' arguments.
                                Using r As SqlDataReader = Await ExecuteReaderRetryAsync(comm, 5, 250)
                                    Do While Await r.ReadAsync()
                                        ' Checked once per row; rows already added stay in
                                        ' results, but False marks the run as not completed.
                                        If ct.IsCancellationRequested Then
                                            Return False
                                        End If
                                        Dim resultitem As New DatabaseFileStatsReportItem
                                        With resultitem
                                            .TableName = SafeItem(r, "TableName", "")
                                            .IndexName = SafeItem(r, "IndexName", "")
                                            .Fragmentation = SafeItem(Of Double)(r, "Fragmentation", 0)
                                            ' page_count is read as Double and CInt rounds it to
                                            ' the nearest integer.
                                            .PageCount = CInt(SafeItem(Of Double)(r, "PageCount", 0))
                                            ' Both comparisons are inclusive, so exactly 200 pages
                                            ' at exactly 30% is flagged.
                                            If .PageCount >= REPORT_PAGE_COUNT AndAlso .Fragmentation >= REPORT_PAGE_FRAGMENTATION_PERCENTAGE Then
                                                .Recommendation = My.Resources.DatabaseResources.RebuildIndexText
                                            End If
                                        End With
                                        results.Add(resultitem)
                                    Loop
                                End Using
                            Catch ex As Exception
                                ' No Return here, so execution continues to Return True with a
                                ' partial or empty list.
                                ReportError(My.Resources.DatabaseResources.ReadingStatisticsFromDatabaseThisMayBeBecauseYouDoNotHavePermissionsToReadInfoFromDatabaseText, ex, SilentMode)
                            End Try
                        End Using
                    End Using
                Catch ex As Exception
                    ReportError(My.Resources.DatabaseResources.GettingConnectionToDatabaseToReadDatabaseStatisticsText, ex, SilentMode)
                    Return False
                End Try
                Return True
            End Function
        End Class
#End Region

#Region "Nested class - DatabaseFilesInformationReport"
        ''' <summary>
        ''' Lists data and log files for the databases on the server, not just one database, so it
        ''' uses a server-level connection.
        ''' </summary>
        Public Class DatabaseFilesInformationReport
            Inherits ReportBase

#Region "Nested class - DatabaseFilesInfoReportItem"

            Public Class DatabaseFilesInformationReportItem
                Inherits ReportItem

                Public Property DatabaseName As String
                ''' <summary>
                ''' The numeric type and size are hidden from CSV, and their caption properties are
                ''' exported instead.
                ''' </summary>
                <Ignore>
                Public Property DatabaseFileType As Integer
                Public ReadOnly Property DatabaseFileTypeCaption As String
                    Get
                        ' In sys.master_files type 0 is data and 1 is the transaction log; any
                        ' other value is shown with its number in brackets.
                        Select Case DatabaseFileType
                            Case 0
                                Return Global.GaldeLio.MyriadDatabaseCore6.My.Resources.GeneralResources.DatabaseText
                            Case 1
                                Return My.Resources.DatabaseResources.TransactionLogText
                            Case Else
                                Return String.Format(My.Resources.DatabaseResources.FileType0WithBracketsText, DatabaseFileType)
                        End Select
                    End Get
                End Property
                <Ignore>
                Public Property Size As Integer
                Public ReadOnly Property SizeCaption As String
                    Get
                        ' Size is already whole megabytes, converted when the row is read.
                        Return Size.ToString() & " MB"
                    End Get
                End Property

            End Class
#End Region

            Public Overrides ReadOnly Property UsesRunDates As Boolean = False
            Public Overrides ReadOnly Property StationId As Integer = -1
            ''' <summary>
            ''' Must be assigned before the report runs; if it is Nothing the work returns False.
            ''' </summary>
            Public ConnectionSettings As SqlConnectionSettings

            Sub New()
                TitlePrefix = My.Resources.DatabaseResources.DatabaseFilesInformationReportText
                NotesText = My.Resources.DatabaseResources.InformationIfThereAreNoResultsShownDoNotHaveEnoughPermissionsToAnalyseDatabaseFilesText
            End Sub

            Protected Overrides Async Function DoCreateReportWorkAsync(results As IList(Of ReportItem), progress As ProgressClass, props As Dictionary(Of String, String), metrics As Dictionary(Of String, Double), ct As Threading.CancellationToken) As Task(Of Boolean)
                If ConnectionSettings Is Nothing Then
                    Return False
                End If
                Dim settings As GaldeLio.Common6.SqlConnectionSettings = ConnectionSettings
                Try
                    ' A server connection is needed because sys.databases and sys.master_files
                    ' span all databases.
                    Dim conn As SqlConnection = Await settings.GetServerConnectionAsync(False, SilentMode)
                    Using conn
                        Using comm As New SqlCommand("SELECT      sys.databases.name as [DatabaseName],sys.master_files.type as [FileType], size as [DatabaseSize]
FROM        sys.databases   
  JOIN        sys.master_files  ON  sys.databases.database_id=sys.master_files.database_id  
ORDER BY    sys.databases.name ", conn)
                            Try
                                Using r As SqlDataReader = Await ExecuteReaderRetryAsync(comm, 5, 250)
                                    Do While Await r.ReadAsync()
                                        If ct.IsCancellationRequested Then
                                            Return False
                                        End If
                                        Dim resultitem As New DatabaseFilesInformationReportItem
                                        With resultitem
                                            .DatabaseName = SafeItem(r, "DatabaseName", "")
                                            .DatabaseFileType = SafeItem(Of Integer)(r, "FileType", 0)
                                            ' size counts 8 KB pages, so multiplying by 8 gives KB
                                            ' and dividing by 1024 gives MB. The / is
                                            ' floating-point division, and CInt rounds: 1000 pages
                                            ' gives 8000 / 1024 = 7.8125, shown as 8 MB.
                                            .Size = CInt((SafeItem(Of Integer)(r, "DatabaseSize", 0) * 8 / 1024))
                                        End With
                                        results.Add(resultitem)
                                    Loop
                                End Using
                            Catch ex As Exception
                                ' As in the fragmentation report, a read failure is reported but
                                ' the run still returns True.
                                ReportError(My.Resources.DatabaseResources.ReadingDatabaseFileInfoThisMayBeBecauseYouDoNotHavePermissionsToReadInfoFromSqlServerText, ex, SilentMode)
                            End Try
                        End Using
                    End Using
                Catch ex As Exception
                    ReportError(My.Resources.DatabaseResources.GettingConnectionToDatabaseToReadDatabaseFileInfoText, ex, SilentMode)
                    Return False
                End Try
                Return True
            End Function
        End Class
#End Region

#Region "Nested class - SoftwareVersionSummaryReport"
        ''' <summary>
        ''' Produces one row per network summarising the software types and versions seen at
        ''' locations active in the last 30 days.
        ''' </summary>
        Public Class SoftwareVersionSummaryReport
            Inherits ReportBase

#Region "Nested class - SoftwareVersionSummaryReportItem"

            Public Class SoftwareVersionSummaryReportItem
                Inherits ReportItem

                Public Sub New()

                    'Used by CSV writer
                End Sub

                ''' <summary>
                ''' A Nothing network name becomes an empty string for both Reference and
                ''' NetworkName.
                ''' </summary>
                Public Sub New(networkName As String)
                    Reference = If(networkName, "")
                    Me.NetworkName = If(networkName, "")
                End Sub

                Public Property NetworkName As String
                Public Property LocationName As String

                Public Property SoftwareInformation As List(Of LocationInfo)
                Public Property SoftwareSummary As String
                Public Property VersionSummary As String

                Public Overrides Function ToString() As String
                    Return String.Format("{0} ({1}) : {2}", LocationName, NetworkName, SoftwareSummary)
                End Function

            End Class
#End Region

            Public Overrides ReadOnly Property UsesRunDates As Boolean = False
            Public Overrides ReadOnly Property ShowGroupBy As Boolean = False
            Public Overrides ReadOnly Property ShowAlternatingRowColors As Boolean = True
            ''' <summary>
            ''' Declared as MyriadDatabaseBase, but the work DirectCasts it to MyriadDatabase, so it
            ''' must hold that type or the cast throws InvalidCastException.
            ''' </summary>
            Public MyriadDatabase As MyriadDatabaseBase
            Public Overrides ReadOnly Property StationId As Integer = -1

            Protected Overrides Async Function DoCreateReportWorkAsync(results As IList(Of ReportItem), progress As ProgressClass, props As Dictionary(Of String, String), metrics As Dictionary(Of String, Double), ct As Threading.CancellationToken) As Task(Of Boolean)

                If MyriadDatabase Is Nothing Then
                    Return False
                End If

                Dim locations As List(Of LocationInfo) = Await DirectCast(MyriadDatabase, MyriadDatabase).ReadLocationInfosAsync(Nothing, Nothing, SilentMode)

                If locations IsNot Nothing AndAlso locations.Any Then

                    ' The cutoff is local midnight 30 days before today, converted to UTC, and the
                    ' comparison is strict. Ordering by the software type description before
                    ' grouping keeps locations within each network in that description order.
                    Dim groups = From l As LocationInfo In locations Where l.LastUsedUtc > Date.Now.Date.AddDays(-30).ToUniversalTime Order By EnumFunctions.EnumDescription(l.SoftwareType) Group By NetworkName = l.NetworkName Into locationSoftware = Group

                    ' Networks are emitted sorted by name, and ToList evaluates the grouping query
                    ' once.
                    For Each bf In (From b In groups Order By b.NetworkName).ToList

                        Dim networkItem As New SoftwareVersionSummaryReportItem(bf.NetworkName)

                        With networkItem
                            .SoftwareInformation = bf.locationSoftware.ToList
                            If bf.locationSoftware.Any Then
                                ' LocationName comes from the location with the lowest
                                ' SoftwareType enum value, which can differ from the description
                                ' order used for the summaries.
                                networkItem.LocationName = (From location In bf.locationSoftware Order By location.SoftwareType).FirstOrDefault.LocationName
                            End If
                            Dim softwareTypes As New List(Of String)
                            Dim versionNumbers As New List(Of String)
                            For Each sw As LocationInfo In bf.locationSoftware
                                Dim swDescription As String = EnumFunctions.EnumDescription(sw.SoftwareType)
                                ' In VB string comparison Nothing equals "", so both missing and
                                ' empty versions produce "?".
                                If sw.ApplicationVersion > "" Then
                                    versionNumbers.Add($"v{sw.ApplicationVersion}")
                                Else
                                    versionNumbers.Add("?")
                                End If
                                softwareTypes.Add(swDescription)
                            Next
                            ' Types and versions are added in the same loop, and "?" stands in for
                            ' missing versions, so line n of each summary describes the same
                            ' location.
                            .SoftwareSummary = String.Join(vbCrLf, softwareTypes).Trim
                            .VersionSummary = String.Join(vbCrLf, versionNumbers).Trim
                        End With

                        results.Add(networkItem)

                    Next

                End If

                ' Returns True even when no locations are found, giving an empty report rather
                ' than a failure.
                Return True

            End Function

        End Class
#End Region

    End Class

End Namespace
