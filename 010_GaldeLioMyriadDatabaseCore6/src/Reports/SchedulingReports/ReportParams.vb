Imports GaldeLio.MyriadCore6

Namespace Reports.SchedulingReports

    ''' <summary>
    ''' What the top tested items report is run for, when it is run on the Remote Edit Server: the
    ''' station, the kind of log item and the hours.
    ''' </summary>
    Public Class TopItemTestedItemsReportParams
        Public Property StationId As Integer
        Public Property ItemType As MyriadItemTypes
        Public Property StartDateUtc As Date
        Public Property EndDateUtc As Date
    End Class

    ''' <summary>
    ''' What the clock assignments report is run for, when it is run on the Remote Edit Server.
    ''' </summary>
    Public Class ClockAssignmentsReportParams
        Public Property StationId As Integer
        Public Property StartDateUtc As Date
        Public Property EndDateUtc As Date
    End Class

End Namespace
