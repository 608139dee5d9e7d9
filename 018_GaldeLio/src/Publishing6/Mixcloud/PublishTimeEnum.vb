' Enumerates three publishing modes: immediately, scheduled, or kept unlisted.
Namespace Publishing6.Mixcloud
Public Enum PublishTimeEnum
    Immediately
    Scheduled
    KeepUnlisted
End Enum
End Namespace
