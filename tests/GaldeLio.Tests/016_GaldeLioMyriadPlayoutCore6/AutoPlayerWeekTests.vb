Imports System.Globalization
Imports GaldeLio.MyriadPlayoutCore6
Imports Xunit

Public Class AutoPlayerWeekTests

    ''' <summary>
    ''' The auto-player places its schedule by the second of the week, counted from the culture's
    ''' first weekday.
    ''' </summary>
    <Fact>
    Public Sub SecondInWeek_CountsFromTheCulturesFirstDay()
        Dim saved As CultureInfo = CultureInfo.CurrentCulture
        ' Wednesday 16 December 2026, 01:00.
        Dim wednesday As New Date(2026, 12, 16, 1, 0, 0)
        Try
            CultureInfo.CurrentCulture = New CultureInfo("en-GB")
            Assert.Equal(2 * 86400 + 3600, modAutoPlayer6.SecondInWeek(wednesday))
            ' Sunday is the last day of a Monday-first week.
            Assert.Equal(6 * 86400 + 3600, modAutoPlayer6.SecondInWeek(New Date(2026, 12, 20, 1, 0, 0)))
            CultureInfo.CurrentCulture = New CultureInfo("en-US")
            Assert.Equal(3 * 86400 + 3600, modAutoPlayer6.SecondInWeek(wednesday))
            Assert.Equal(0, modAutoPlayer6.SecondInWeek(New Date(2026, 12, 13)))
        Finally
            CultureInfo.CurrentCulture = saved
        End Try
    End Sub

    <Fact>
    Public Sub Between_IsInclusiveAndEmptyWhenReversed()
        Assert.True(modAutoPlayer6.Between(10, 10, 20))
        Assert.True(modAutoPlayer6.Between(20, 10, 20))
        Assert.False(modAutoPlayer6.Between(20.5, 10, 20))
        Assert.False(modAutoPlayer6.Between(15, 20, 10))
    End Sub

End Class
