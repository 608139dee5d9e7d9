Imports System.Runtime.CompilerServices

''' <summary>
''' Weekday and weekend steps that the drive-time and adjacent-day rules use. Saturday and Sunday
''' are the weekend. A UTC date is judged by its local day, as the rules judge the test time.
''' </summary>
Public Module CultureInfoExtensions

    <Extension>
    Public Function IsWeekend(day As DayOfWeek) As Boolean
        Return day = DayOfWeek.Saturday OrElse day = DayOfWeek.Sunday
    End Function

    ''' <summary>
    ''' The nearest earlier weekday, at the same time of day.
    ''' </summary>
    <Extension>
    Public Function GetPreviousWeekday(value As Date) As Date
        Return StepToDay(value, -1, False)
    End Function

    <Extension>
    Public Function GetNextWeekday(value As Date) As Date
        Return StepToDay(value, 1, False)
    End Function

    <Extension>
    Public Function GetPreviousWeekendDay(value As Date) As Date
        Return StepToDay(value, -1, True)
    End Function

    <Extension>
    Public Function GetNextWeekendDay(value As Date) As Date
        Return StepToDay(value, 1, True)
    End Function

    Private Function StepToDay(value As Date, direction As Integer, weekend As Boolean) As Date
        Dim result = value.AddDays(direction)
        Do Until LocalDayOfWeek(result).IsWeekend = weekend
            result = result.AddDays(direction)
        Loop
        Return result
    End Function

    Private Function LocalDayOfWeek(value As Date) As DayOfWeek
        Return If(value.Kind = DateTimeKind.Utc, value.ToLocalTime, value).DayOfWeek
    End Function

End Module
