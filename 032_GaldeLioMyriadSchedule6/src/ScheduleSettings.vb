Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadPlayoutCore6

''' <summary>
''' Schedule's own settings for a profile: the playout settings (startup database and station,
''' screens, directory login, on-air control, connections, updates), kept in the profile's
''' ScheduleSettings.xml as the Schedule software type.
''' </summary>
Public Class ScheduleSettings
    Inherits PlayoutSettingsCore

    Public Sub New()
        MyBase.New(LocationInfo.SoftwareTypeEnum.Schedule)
    End Sub

End Class
