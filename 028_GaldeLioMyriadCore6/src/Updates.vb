Imports GaldeLio.Localisation

''' <summary>
''' Standard locations of updatable Myriad applications.
''' </summary>
<NotLocalizable>
Public Class Updates

    ''' <summary>Playout 6 Application Update Id</summary>
    Public Const PLAYOUT6_APPUPDATE_ID As String = "135c63c9-e989-4ac0-9220-2a8eec644a75"

    ''' <summary>Schedule 6 Application Update Id</summary>
    Public Const SCHEDULE6_APPUPDATE_ID As String = "6c31a0d5-33a2-43e0-ad06-46aec385935a"

    ''' <summary>Support Apps Application Update Id</summary>
    Public Const SUPPORTAPPS_APPUPDATE_ID As String = "e1fbc29a-451e-4c76-b6b8-4fd2c0e92182"

    ''' <summary>Remote 6 Application Update Id</summary>
    Public Const REMOTE6_APPUPDATE_ID As String = "537070c4-04a5-42e1-8d84-50eb90b67973"

    ''' <summary>Management Service Update Id</summary>
    Public Const MANAGEMENTSERVICE_APPUPDATE_ID As String = "45786b15-ded8-4657-a7dc-c0bc195aa985"

    ''' <summary>News Capture 6 Application Update Id</summary>
    Public Const NEWSCAPTURE6_APPUPDATE_ID As String = "6b1dc960-66ba-4fe4-b16c-b30d824e9167"

    ''' <summary>News Capture 6 Update Feed Location</summary>
    <Obsolete("Use NEWSCAPTURE6_APPUPDATE_ID instead")>
    Public Const NEWSCAPTURE6_UPDATE_FEED_LOCATION As String = "https://portal.example/updates/apps/6b1dc960-66ba-4fe4-b16c-b30d824e9167"

    ''' <summary>Myriad Support Applications Version History file name</summary>
    Public Const SUPPORTAPPS_VERSIONHISTORY_FILENAME As String = "MyriadSupportApplicationsVersionHistory.html"

End Class
