''' <summary>
''' Only defines the two logging levels, Basic and Full.
''' </summary>
Public Class RemoteLogging

    Public Enum LoggingLevelEnum
        Basic
        Full
    End Enum

End Class
