' The application areas and event numbers that the database writes to the directory's event
' history. The numbers are stored with each event, so members are only ever appended.
Public Class SecurityLogging

    Public Enum AppAreaIdsEnum
        ScheduledLog = 1
        MediaWall = 2
        ScheduleManager = 3
        SchedulingClockAssignmentEdit = 4
        EditMode = 5
    End Enum

    Public Enum ScheduledLogEventIdsEnum
        LogAdded = 1
        LogRemoved = 2
        LogInsert = 3
        VoiceInsert = 4
        LogAdvertsMerged = 5
        QaeChangeMode = 6
        DirectoryBroadcastOperatorCommand = 7
        AiVoiceLinkSpeechCreated = 8
    End Enum

    Public Enum MediaWallEventIdsEnum
        Written = 1
        Copied = 2
        SetMediaItem = 3
        MediaItemEdited = 4
        ImportedMediaFile = 5
        ImportedTransportFile = 6
    End Enum

    ''' <summary>
    ''' What was done to a record, as the event number of an area without its own events enum.
    ''' </summary>
    Public Enum LoggingActionType
        Added = 1
        Modified = 2
        Deleted = 3
    End Enum

    ''' <summary>
    ''' The staff function edited in an EditMode event.
    ''' </summary>
    Public Enum StaffFunctions
        ClockAssignments = 1
    End Enum

    ''' <summary>
    ''' An application area registered in the directory, with the enum of the events it records
    ''' (Nothing where the area's events are not listed by an enum).
    ''' </summary>
    Public Class ApplicationAreaInfo
        Public Property AppAreaId As AppAreaIdsEnum
        Public Property EventsEnum As Type
    End Class

    ''' <summary>
    ''' Every application area of the database, in number order.
    ''' </summary>
    Public Shared Function GetAllApplicationAreas() As List(Of ApplicationAreaInfo)
        Dim areas As New List(Of ApplicationAreaInfo)
        For Each id As AppAreaIdsEnum In [Enum].GetValues(GetType(AppAreaIdsEnum))
            Dim eventsEnum As Type = Nothing
            Select Case id
                Case AppAreaIdsEnum.ScheduledLog
                    eventsEnum = GetType(ScheduledLogEventIdsEnum)
                Case AppAreaIdsEnum.MediaWall
                    eventsEnum = GetType(MediaWallEventIdsEnum)
            End Select
            areas.Add(New ApplicationAreaInfo With {.AppAreaId = id, .EventsEnum = eventsEnum})
        Next
        Return areas
    End Function

End Class
