Imports GaldeLio.MyriadDatabaseCore6.Schedule
Imports GaldeLio.MyriadDatabaseCore6.Scheduling
Imports Xunit

Namespace MyriadDatabaseCore6

    ''' <summary>
    ''' The category analysis figures and the schedule window, as the log analysis and the
    ''' schedule screen take them.
    ''' </summary>
    Public Class CategoryAnalysisSummaryTests

        <Fact>
        Public Sub ClearedCountsClearThePlaysPerHourAverage()
            Dim summary As New CategoryAnalysisSummary With {.SchedulableItemCount = 30, .UsedInHoursPerWeekCount = 40, .TotalPlaysCountPerWeek = 120}
            Assert.Equal(3.0, summary.AverageCategoryPlaysPerHour)

            ' An emptied category has its counts set to zero.
            summary.UsedInHoursPerWeekCount = 0
            summary.TotalPlaysCountPerWeek = 0

            Assert.Equal(0.0, summary.AverageCategoryPlaysPerHour)
        End Sub

        <Fact>
        Public Sub ALocalStartOnTheHourIsStoredAsUtc()
            Dim localStart As New Date(2026, 7, 1, 10, 0, 0, DateTimeKind.Local)
            Dim params As New ScheduleLogParams With {.StartDateTimeUtc = localStart}

            Assert.Equal(DateTimeKind.Utc, params.StartDateTimeUtc.Kind)
            Assert.Equal(localStart.ToUniversalTime, params.StartDateTimeUtc)
        End Sub

    End Class

End Namespace
