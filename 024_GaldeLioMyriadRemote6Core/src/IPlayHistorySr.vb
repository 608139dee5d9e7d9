Imports GaldeLio.Common6
Imports GaldeLio.MyriadCore6.PlayHistory
Imports ReadDisplayItemsParams = GaldeLio.MyriadDatabaseCore6.IPlayLog.ReadDisplayItemsParams
Imports GaldeLio.MyriadMediaEngineCore6.PlayHistory
Imports System.Threading.Tasks
Imports GaldeLio.MyriadDatabaseCore6.PlayHistory

Public Interface IPlayHistorySr
    ''' <summary>
    ''' Bundles the play log filter, the report format and a flag into one object for
    ''' ReadCopyrightReportWithParams.
    ''' </summary>
    Class ReadCopyrightReportParams
        Public Property PlayLogParams As ReadDisplayItemsParams
        Public Property ReportFormat As CopyrightReportFormat
        Public Property ReturnPlayLogItems As Boolean
    End Class

    Function ReadPlayLogDisplayItems(params As ReadDisplayItemsParams) As Task(Of ObjectResult(Of List(Of PlayLogItemViewModel)))

    Function ReadAvailableCopyrightReportFormats() As Task(Of ObjectResult(Of List(Of CopyrightReportFormat)))
    ''' <summary>
    ''' Takes the same filter and format as separate arguments, without the flag.
    ''' </summary>
    Function ReadCopyrightReport(params As ReadDisplayItemsParams, reportFormat As CopyrightReportFormat) As Task(Of ObjectResult(Of List(Of CopyrightReportResultItem)))
    Function ReadCopyrightReportWithParams(params As ReadCopyrightReportParams) As Task(Of ObjectResult(Of List(Of CopyrightReportResultItem)))
End Interface
