' Declares the handler signature for ReplicationClient log messages and the severity that each
' message carries, with alias names folded onto three underlying levels.
#Region " Imports "


Imports GaldeLio.Common6
Imports GaldeLio.Directory6
Imports GaldeLio.HardCore.Client6
Imports GaldeLio.MyriadDatabaseCore6.Schedule
Imports GaldeLio.MyriadDatabaseCore6.Schedule.Rules
Imports GaldeLio.MyriadDatabaseCore6.Schedule.ScheduleMetadata
Imports GaldeLio.MyriadPublicData.Core.Helper
Imports GaldeLio.MyriadDatabaseCore6.Common
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.Content
Imports EnumExtension

#End Region

Namespace Replication

    Partial Public Class ReplicationClient


#Region " Public Event LogEvent(Text As String) "

        ''' <summary>
        ''' A handler receives the message text together with its severity.
        ''' </summary>
        Public Delegate Sub LogEventEventHandler(eventText As String, level As LogEventLevelEnum)

        ''' <summary>
        ''' Only 0, 1 and 2 are distinct, so an alias equals its level (Fail = 2 = FatalFailure),
        ''' and turning a value back into a name may give any alias.
        ''' </summary>
        Public Enum LogEventLevelEnum
            Healthy = 0
            Warning = 1
            FatalFailure = 2

            ' The names the replication windows use for the same levels.
            Success = Healthy
            ''' <summary>
            ''' Info is 0, the same value as Success, so it ranks no lower.
            ''' </summary>
            Info = Healthy
            Warn = Warning
            Failed = FatalFailure
            Fail = FatalFailure
        End Enum

#End Region

    End Class

End Namespace
