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

End Class
