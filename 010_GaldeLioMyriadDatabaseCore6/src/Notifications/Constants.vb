Namespace Notifications
''' <summary>
''' Each class owns the inclusive range BASE to END. The ranges must not overlap, and every
''' NotificationTypeEnum member must fall inside its class range.
''' </summary>
Friend Class Constants
    Friend Const MACHINELOCAL_NOTIFICATIONTYPE_BASE = 10000           ' High priority operational (hang/no response or error) etc
    Friend Const MACHINELOCAL_NOTIFICATIONTYPE_END = 19999   ' End of NotificationTypes for MachineLocal

    ''' <summary>
    ''' Database and Station span 50000 and 100000 values, the other classes 1000 each. In the
    ''' 1000-wide classes every type has the base as its group.
    ''' </summary>
    Friend Const DATABASE_NOTIFICATIONTYPE_BASE = 50000        'Events levelled as Database
    Friend Const DATABASE_NOTIFICATIONTYPE_END = 99999               ' End of NotificationTypes for Database

    Friend Const STATION_NOTIFICATIONTYPE_BASE = 100000               ' Non-Operational (eg reports), NOT station notifications from going online etc
    Friend Const STATION_NOTIFICATIONTYPE_END = 199999               ' End of NotificationTypes for Station

    Friend Const AUTOIMPORTER_NOTIFICATIONTYPE_BASE = 200000               ' Events from Autoimporter
    Friend Const AUTOIMPORTER_NOTIFICATIONTYPE_END = 200999   ' End of NotificationTypes for Autoimporter

    Friend Const LOCALSYNC_NOTIFICATIONTYPE_BASE = 300000               ' Events from Localsync
    Friend Const LOCALSYNC_NOTIFICATIONTYPE_END = 300999   ' End of NotificationTypes for LocalSync

    Friend Const PLAYOUTBACKUP_NOTIFICATIONTYPE_BASE = 310000               ' Events from PlayoutBAckup
    Friend Const PLAYOUTBACKUP_NOTIFICATIONTYPE_END = 310999   ' End of NotificationTypes for PlayoutBackup

    Friend Const NEWS_NOTIFICATIONTYPE_BASE = 400000               ' Events for News
    Friend Const NEWS_NOTIFICATIONTYPE_END = 400999   ' End of NotificationTypes for News

    Friend Const MYRIADTASK_NOTIFICATIONTYPE_BASE = 500000               ' Events for MyriadTasks
    Friend Const MYRIADTASK_NOTIFICATIONTYPE_END = 500999  ' End of NotificationTypes for MyriadTasks

End Class
End Namespace
