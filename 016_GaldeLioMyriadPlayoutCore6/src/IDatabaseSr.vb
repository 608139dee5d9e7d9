Imports GaldeLio.Common6
Imports System.Threading.Tasks
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.Notifications
Imports Newtonsoft.Json.Linq

Public Interface IDatabaseSr

    Function GetDatabaseSettings() As ObjectResult(Of DatabaseSettings)

    ''' <summary>
    ''' Write the settings and publish them
    ''' </summary>
    Function WriteDatabaseSettings(settings As DatabaseSettings) As Task(Of BooleanResult)

    ''' <summary>
    ''' This overload of WriteDatabaseSettings also takes WriteDatabaseSettingsParams.
    ''' </summary>
    Function WriteDatabaseSettingsWithParams(settings As DatabaseSettings, params As WriteDatabaseSettingsParams) As Task(Of BooleanResult)

    Function RunInitialDatabaseSetup(params As InitialDatabaseSetupParams) As Task(Of BooleanResult)

    Function ReadNotificationChannels(isEnabled As Boolean?) As Task(Of ObjectResult(Of List(Of ChannelBase)))

    Function WriteNotificationChannels(jItems As JArray, replaceAllExisting As Boolean) As Task(Of BooleanResult)

    Function ReadNotificationSubscriptions(notificationClass As NotificationClassEnum?, notificationReference As String) As Task(Of ObjectResult(Of List(Of Subscription)))

    Function WriteNotificationSubscriptions(notificationClass As NotificationClassEnum, items As List(Of Subscription)) As Task(Of BooleanResult)

    Function SendNotificationToChannel(jChannel As JObject, params As NotificationParams, destinations As List(Of String)) As Task(Of ObjectResult(Of ChannelBase.SendSimpleNotificationResult))

    Function SendNotification(notificationType As NotificationTypeEnum, notificationReference As String, params As NotificationParams) As Task(Of ObjectResult(Of List(Of ChannelBase.SendSimpleNotificationResult)))

    ''' <summary>
    ''' Both flags are False unless the caller sets them.
    ''' </summary>
    Class WriteDatabaseSettingsParams
        Public Property PreserveRemoteSettings As Boolean
        Public Property PreserveMediaFormatSettings As Boolean
    End Class

    ''' <summary>
    ''' Each member is a single bit: MediaManagement is 1, ScheduleManagement 2, News 16 and
    ''' Administration 4096. Combine them with Or; for example, MediaManagement Or News gives 17.
    ''' ReadFirstFeatureCapableStation takes this type, while ReadFeatureEnabledStations takes
    ''' EnablerCodeFeaturesFlags instead.
    ''' </summary>
    <Flags>
    Enum FeatureCapableFlags

        ''' <summary>
        ''' Basic is zero, so HasFlag(Basic) is always True. To test for Basic, compare the whole
        ''' value with it.
        ''' </summary>
        Basic = 0

        MediaManagement = 1 << 0
        ScheduleManagement = 1 << 1

        News = 1 << 4

        Administration = 1 << 12

    End Enum

    ''' <summary>
    ''' Read a list of all stations that have specific feature enabled
    ''' </summary>
    ''' <param name="stationType"></param>
    ''' <param name="features"></param>
    ''' <returns></returns>
    Function ReadFeatureEnabledStations(stationType As StationInfo.StationTypeEnum, features As MyriadDatabaseCore6.Stations.EnablerCodeFeaturesFlags) As Task(Of ObjectResult(Of List(Of StationInfo)))

    ''' <summary>
    ''' Read the first Station that is currently capable of performing the specified function, even if it is not currently enabled
    ''' </summary>
    ''' <param name="stationType"></param>
    ''' <param name="capabilities"></param>
    ''' <returns></returns>
    Function ReadFirstFeatureCapableStation(stationType As StationInfo.StationTypeEnum, capabilities As FeatureCapableFlags) As Task(Of ObjectResult(Of StationInfo))

End Interface
