''' <summary>
''' Holds the nullable UTC times of the last connection, media, schedule and scheduled-log
''' replication.
''' </summary>
Public Class LastReplicationDatesResult
    Public LastReplicationConnectionUtc As DateTime?
    Public LastMediaReplicationUtc As DateTime?
    Public LastScheduleReplicationUtc As DateTime?
    Public LastScheduledLogReplicationUtc As DateTime?

End Class
