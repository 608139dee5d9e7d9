' Adds a UTC start and end date to a schedule element.
Namespace Schedule
    Public Interface IScheduleElementDateLimited
        Inherits IScheduleElement

        Property StartDateTimeUtc As Date
        Property EndDateTimeUtc As Date
    End Interface
End Namespace
