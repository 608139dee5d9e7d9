' Defines message types, each derived from MessageBase, that carry database events and task
' requests: media actions, media item ids, settings changes, schedule, unschedule and AI voice
' link task parameters, log item sequences and log change events. Each class only holds its
' payload. Several override ToString to describe that payload and return Nothing when it is unset.
Imports GaldeLio.Common6
Imports GaldeLio.Directory6
Imports GaldeLio.Mds6
Imports GaldeLio.MyriadCore6.ServiceMessaging
Imports GaldeLio.MyriadDatabaseCore6.MyriadTasks

Namespace Messaging

#Region " MyriadDatabase Messages "

    Public Class MediaActionMessage
        Inherits MessageBase

        Public Property e As MyriadMedia.MyriadMediaActionEventArgs
            Get
                Return _e
            End Get
            Set(value As MyriadMedia.MyriadMediaActionEventArgs)
                _e = value
            End Set
        End Property
        Private _e As MyriadMedia.MyriadMediaActionEventArgs

        Public Overrides Function ToString() As String
            ' The null-conditional call yields Nothing instead of throwing when no event args have
            ' been assigned.
            Return e?.ToString
        End Function
    End Class

    Public Class MediaItemMessage
        Inherits MessageBase

        Public Property MediaId As Integer
    End Class

    Public Class SettingsChangedMessage
        Inherits MessageBase

        ''' <summary>
        ''' Values are grouped by hex range: database-level settings sit below &amp;H100, station
        ''' settings at &amp;H1xx, auto importer at &amp;H2xx and OCP at &amp;H3xx. NewsMessage uses
        ''' &amp;H4xx, so its values do not collide with these.
        ''' </summary>
        Public Enum SettingsTypeEnum
            DatabaseSettings = 1
            MediaRanges = 2
            DirectorySettings = 3
            MediaCustomFieldTypes = 4

            StationSettings = &H101
            StationConnections = &H102
            StationExports = &H103
            StationAttributes = &H106

            AutoImporterGroups = &H201

            OCPStationSettings = &H301
            OCPOutputSettings = &H302

            AzureSettings = &HFFFF
        End Enum

        Public Property SettingsType As SettingsTypeEnum
        ''' <summary>
        ''' These two properties identify which item changed; ToString prefers the string when it is
        ''' non-empty.
        ''' </summary>
        Public Property SettingsReference As Integer
        Public Property SettingsReferenceString As String

        Public Overrides Function ToString() As String
            ' VB string comparison treats Nothing as empty, so an unset string falls through to
            ' the numeric reference. For example, StationSettings with reference 3 gives
            ' "StationSettings(3)".
            If SettingsReferenceString > "" Then Return SettingsType.ToString & "(" & SettingsReferenceString & ")"
            Return SettingsType.ToString & "(" & SettingsReference & ")"
        End Function
    End Class

    Public Class AutoScheduleMessage
        Inherits MessageBase

        Public Params As AutoScheduleMyriadTask.AutoScheduleTaskParams
    End Class

    Public Class UnScheduleMessage
        Inherits MessageBase


        Public Params As UnScheduleMyriadTask.UnScheduleTaskParams
    End Class

    Public Class GenerateAiVoiceLinkMessage
        Inherits MessageBase

        Public Params As GenerateAiVoiceLinksMyriadTask.GenerateAiVoiceLinksTaskParams
    End Class


    Public Class LogItemMessage
        Inherits MessageBase

        Public Property ItemSequence As LogItemSequence
    End Class

    Public Class LogItemChangedMessage
        Inherits MessageBase

        Public Property e As ILog.LogItemChangedEventArgs
        Public Overrides Function ToString() As String
            Return e?.ToString
        End Function
    End Class

    Public Class LogHoursChangedMessage
        Inherits MessageBase

        Public Property e As ILog.LogHoursChangedEventArgs
        Public Overrides Function ToString() As String
            Return e?.ToString
        End Function
    End Class

#End Region


End Namespace
