' Declares asynchronous report runs, each taking its own parameter type and returning a list
' inside an ObjectResult.
Imports GaldeLio.Common6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.Reports
Imports GaldeLio.MyriadDatabaseCore6.Reports.PlayLog.MostPlayedReport
Imports GaldeLio.MyriadDatabaseCore6.Reports.ScheduledLog
Imports GaldeLio.MyriadDatabaseCore6.Reports.SchedulingReports
Imports System.Threading.Tasks

Public Interface IReportsSr
    ''' <summary>
    ''' Inside this interface, this name hides the imported base class of the same name, so the base
    ''' has to be named in full from Global; the class adds a UTC start and end.
    ''' </summary>
    Class MostPlayedReportParams : Inherits Global.GaldeLio.MyriadDatabaseCore6.Reports.PlayLog.MostPlayedReport.MostPlayedReportParams
        Public Property StartDateTimeUtc As Date
        Public Property EndDateTimeUtc As Date
    End Class

    Function RunDuplicateMediaReport(params As DuplicateMediaReportParams) As Task(Of ObjectResult(Of List(Of DuplicateMediaResult)))
    Function RunTopItemTestedItemsReport(params As TopItemTestedItemsReportParams) As Task(Of ObjectResult(Of List(Of ReportItem)))
    ''' <summary>
    ''' Resolves to the nested class above, so callers pass the UTC range.
    ''' </summary>
    Function RunMostPlayedItemsReport(params As MostPlayedReportParams) As Task(Of ObjectResult(Of List(Of ReportItem)))
    Function RunClockAssignmentsReport(params As ClockAssignmentsReportParams) As Task(Of ObjectResult(Of List(Of ReportItem)))
    Function RunAiVoiceLinkCreationReport(params As AiVoiceLinkCreationReportParams) As Task(Of ObjectResult(Of List(Of ReportItem)))
End Interface
