Namespace Reports.SchedulingReports

    ''' <summary>
    ''' The report of the items the scheduler considered and tested for a log item, an item or a
    ''' media item's hours.
    ''' </summary>
    Partial Public Class ItemTestedItemsReport

        Public Enum ReportTypeEnum
            LogItem
            Item
            MediaItemsInLog
            MediaItemHours
        End Enum

    End Class

End Namespace
