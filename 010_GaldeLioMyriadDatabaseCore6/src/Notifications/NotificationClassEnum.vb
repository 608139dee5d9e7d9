' Numeric notification class codes; several match notification type range bases, such as News and
' NewsBase at 400000.
Namespace Notifications
    Public Enum NotificationClassEnum
        MachineLocal = 10000
        Database = 50000
        Station = 100000
        AutoImporter = 200000
        LocalSync = 300000
        PlayoutBackup = 310000
        News = 400000
        MyriadTask = 500000
    End Enum
End Namespace
