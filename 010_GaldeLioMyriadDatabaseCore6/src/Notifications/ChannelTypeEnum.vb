' Numeric codes for notification delivery channels, with Unknown as zero.
Namespace Notifications
    Public Enum ChannelTypeEnum
        Unknown = 0
        Email = 1
        Twitter = 2
        Pushover = 3
    End Enum
End Namespace
