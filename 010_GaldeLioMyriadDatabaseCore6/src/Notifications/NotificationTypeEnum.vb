' Numeric notification type codes, grouped in ranges of a thousand, where each range opens with a
' Base member ending in 000 and its specific types sit above it. For example,
' LicenseExpiryImminent at 11101 falls under LicensingBase at 11000. Every member except Unknown
' carries a Description attribute with display text. Several range bases equal the values in
' NotificationClassEnum, such as AutoImporterBase and AutoImporter at 200000.
Imports System.ComponentModel

Namespace Notifications
    Public Enum NotificationTypeEnum
        ''' <summary>
        ''' Zero is the default for an unset value and is the only member here without a
        ''' Description.
        ''' </summary>
        Unknown = 0

        ' Version 11xxx - Licensing
        <Description("Licensing Notifications")> LicensingBase = 11000
        ''' <summary>
        ''' A specific type's range base follows by integer division: 11101 \ 1000 = 11, and 11 *
        ''' 1000 = 11000, which is LicensingBase.
        ''' </summary>
        <Description("License will expire imminently")> LicenseExpiryImminent = 11101

        ' Version 51xxx - MediaWall
        <Description("MediaWall")> MediaWallPlaybackBase = 51000

        'Version 99xxx custom
        <Description("Custom Notifications triggered from Commands")> CustomCommandsBase = 99000
        ''' <summary>
        ''' The ten custom types run from 99101 to 99110, so custom number n is 99100 plus n; for
        ''' example, custom 7 is 99107.
        ''' </summary>
        <Description("Custom 1")> CustomCommandNotification1 = 99101
        <Description("Custom 2")> CustomCommandNotification2 = 99102
        <Description("Custom 3")> CustomCommandNotification3 = 99103
        <Description("Custom 4")> CustomCommandNotification4 = 99104
        <Description("Custom 5")> CustomCommandNotification5 = 99105
        <Description("Custom 6")> CustomCommandNotification6 = 99106
        <Description("Custom 7")> CustomCommandNotification7 = 99107
        <Description("Custom 8")> CustomCommandNotification8 = 99108
        <Description("Custom 9")> CustomCommandNotification9 = 99109
        <Description("Custom 10")> CustomCommandNotification10 = 99110

        ' Version 101xxx - Log Editing.
        <Description("Log Editing")> LogEditingBase = 101000
        ''' <summary>
        ''' Values inside a range are sparse; the Log Editing range defines only 101055 above its
        ''' base.
        ''' </summary>
        <Description("Log Editing: Advert deleted")> LogEditingAdvertDeleted = 101055
        ' Version 105xxx - Log Playback
        <Description("Log Playback")> LogPlaybackBase = 105000
        ''' <summary>
        ''' The Log Playback range holds values from 105091 to 105999, with the database fault and
        ''' restore pair at the top, 105991 and 105999.
        ''' </summary>
        <Description("Log Playback: Auto-Restart")> LogPlaybackAutoRestart = 105091
        <Description("Log Playback: Stopped, ran out of Log")> LogPlaybackLogEndReached = 105099
        <Description("Log Playback: Autofill items added")> LogAutoFilled = 105101
        <Description("Log Playback: Database Connection faulted")> LogPlaybackDBConnectionFault = 105991
        <Description("Log Playback: Database Connection restored")> LogPlaybackDbConnectionRestored = 105999

        ' Version 109xxx - Scheduling
        <Description("Scheduling")> SchedulingBase = 109000
        ''' <summary>
        ''' Schedule values step mostly by ten; hour entries lie between 109101 and 109149, and
        ''' advert entries lie between 109151 and 109199.
        ''' </summary>
        <Description("Myriad Schedule: User scheduled hours")> ScheduleUserScheduled = 109101
        <Description("Myriad Schedule: Myriad auto-scheduled hours")> ScheduleAutoScheduled = 109111
        <Description("Myriad Schedule: Myriad emergency scheduled hours")> ScheduleEmergencyScheduled = 109121
        <Description("Myriad Schedule: Myriad removed old hours")> ScheduleAutoRemovedOldEntries = 109141
        <Description("Myriad Schedule: Myriad removed old hours to be replaced")> ScheduleOverwritingHours = 109145
        <Description("Myriad Schedule: User removed scheduled hours")> ScheduleUserRemovedHours = 109149
        <Description("Myriad Schedule: User scheduled Adverts")> ScheduleUserScheduledAdverts = 109151
        <Description("Myriad Schedule: Myriad auto-scheduled/imported Adverts")> ScheduleAutoScheduledAdverts = 109161
        <Description("Myriad Schedule: Myriad emergency scheduled Adverts")> ScheduleEmergencyScheduledAdverts = 109171
        <Description("Myriad Schedule: User removed scheduled Adverts")> ScheduleUserRemovedHoursAdverts = 109199

        ' Version 111xxx - AI Voice Links
        <Description("AI Voice Links")> AiVoiceLinksBase = 111000
        ''' <summary>
        ''' Each AI voice link outcome pairs a success ending in 1 with a failure ending in 2, as in
        ''' 111111 and 111112, then 111121 and 111122.
        ''' </summary>
        <Description("AI Voice Links: New script created")> AiVoiceLinkGenerateScriptSuccess = 111111
        <Description("AI Voice Links: New script creation failed")> AiVoiceLinkGenerateScriptFailed = 111112
        <Description("AI Voice Links: New audio created")> AiVoiceLinkGenerateMediaSuccess = 111121
        <Description("AI Voice Links: New audio creation failed")> AiVoiceLinkGenerateMediaFailed = 111122

        ' Version 200xxx - AutoImporter
        <Description("AutoImporter")> AutoImporterBase = 200000
        ''' <summary>
        ''' AutoImporter outcomes step by ten: 200101 is success, 200111 is a retryable failure and
        ''' 200121 is a final failure.
        ''' </summary>
        <Description("Myriad AutoImporter: Imported Successfully")> AutoImporterImportSuccess = 200101
        <Description("Myriad AutoImporter: Import Failed (will retry)")> AutoImporterImportRetryable = 200111
        <Description("Myriad AutoImporter: Import Failed (won't retry)")> AutoImporterImportFailed = 200121

        ' Version 300xxx - LocalSync
        <Description("Local Sync")> LocalSyncBase = 300000
        ''' <summary>
        ''' LocalSync success is 300110 rather than 300101, and its retryable failure follows
        ''' directly at 300111.
        ''' </summary>
        <Description("Myriad LocalSync: Imported Successfully")> LocalSyncImportSuccess = 300110
        <Description("Myriad LocalSync: Import Failed (will retry)")> LocalSyncImportRetryable = 300111

        ' Version 310xxx - BackupBase
        <Description("Backup")> BackupBase = 310000
        ''' <summary>
        ''' Backup outcomes are numbered consecutively from 310101 to 310103.
        ''' </summary>
        <Description("Myriad Playout Backup: Fatal error, Backup Stopped")> BackupFatalError = 310101
        <Description("Myriad Playout Backup: Backup error")> BackupError = 310102
        <Description("Myriad Playout Backup: Authentication Failed")> BackupAuthFailed = 310103

        ' Version 400xxx - News
        <Description("News")> NewsBase = 400000
        ''' <summary>
        ''' The two News types differ only by the captured story's priority, at 400101 and 400102.
        ''' </summary>
        <Description("A story marked with the 'Important' priority is captured")> NewsImportantStoryCaptured = 400101
        <Description("A story marked with the 'Flash' priority is captured")> NewsFlashStoryCaptured = 400102

        'Myriad Tasks
        <Description("MyriadTask")> MyriadTaskBase = 500000
        ''' <summary>
        ''' Task lifecycle values step by ten: 500101 is started, 500111 is failed and 500121 is
        ''' finished.
        ''' </summary>
        <Description("Myriad Task: Started Successfully")> MyriadTaskStarted = 500101
        <Description("Myriad Task: Task Failed")> MyriadTaskFailed = 500111
        <Description("Myriad Task: Finished")> MyriadTaskFinished = 500121

    End Enum
End Namespace
