Imports System.ComponentModel
Imports GaldeLio.Common6
Imports GaldeLio.Directory6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.SmartInfo
Imports GaldeLio.MyriadMediaEngineCore6

''' <summary>
''' Members of the program's Application that its pieces use and none declares: the state that
''' startup fills in (switches, splash, profile, licence, settings, media engine, databases, open
''' stations and tiles), the change notification its bindings read, and why the program logs a
''' user in, logs out or closes a station (passed on to the metrics and to the steps that differ
''' by reason).
''' </summary>
Partial Public Class Application

    Private Const SCHEDULE6_RAYGUN_APIKEY As String = "<RAYGUN-API-KEY>"
    ' The product this program registers with the Directory and the licence service (the setup
    ' wizard names the same product and number).
    Friend Const MYRIAD_DIRECTORY_APPNAME As String = "Myriad Schedule v6"
    Friend Const LICENSE_PRODUCTID As Integer = 10105
    ' The licensing service's encoded parameters, the same for the suite's products.
    Private Const LIDETAILS As String = Stations.StationEnablerCodeManager.LIDETAILS

    Friend CmdLineSilent As Boolean = False
    Friend MainSplash As Common6.UI.SplashScreen
    Private SplashIsTopMost As Boolean
    Friend IsStarting As Boolean = True
    Friend IsFirstRun As Boolean
    Friend ExitInProgress As Boolean
    Friend IsLoginProcessActive As Boolean
    Friend SuppressApplicationMessageBoxes As Boolean
    Private _AppTimer As Timers.Timer

    Friend Shared Property ProfileName As String
    Friend Property ProfileDescription As ProfileDescription
    Friend Property SharedSettings As SharedSettings
    Friend Property ScheduleSettings As ScheduleSettings
    Friend Property MediaEngine As MediaEngine
    Friend Property MyriadDatabase As MyriadDatabase
    Friend Property DirectoryDatabase As DirectoryDatabase
    ''' <summary>This computer's location as the database registered it at startup.</summary>
    Friend Property LocationInfo As LocationInfo
    Friend Property SmartInfoEngines As SmartInfoEngines
    Friend Property PadMediaListPlayer As MediaListPlayer
    Friend ReadOnly Property AllowedFeatures As New AllowedFeaturesClass
    Friend ReadOnly Property EventNotifier As New EventNotifier
    Friend EventSubscriber As EventSubscriber

    Private _LicenseManager As Licensing6.LicenseManager
    Friend ReadOnly Property LicenseManager As Licensing6.LicenseManager
        Get
            Return _LicenseManager
        End Get
    End Property

    Friend Property CurrentUser As MyriadUser
        Get
            Return _CurrentUser
        End Get
        Set(value As MyriadUser)
            If _CurrentUser IsNot value Then
                _CurrentUser = value
                NotifyPropertyChanged(NameOf(CurrentUser))
            End If
        End Set
    End Property

    ''' <summary>The open stations by station id.</summary>
    Friend ReadOnly Property ActiveStations As New Dictionary(Of Integer, ActiveStationInfo)

    ''' <summary>The view tiles SetupViewTile has joined up and TeardownViewTile not yet let go.</summary>
    Friend ReadOnly Property ActiveTiles As New List(Of IViewTile)

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    Protected Friend Sub NotifyPropertyChanged(propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

    Friend Enum LoginReasonEnum
        Startup
        PostLogout
        MainMenuLogin
    End Enum

    Friend Enum LogoutReasonEnum
        MainMenuLogout
        Shutdown
    End Enum

    Friend Enum CloseStationReasonEnum
        UserRequest
        StationNotFound
        Shutdown
    End Enum

End Class

''' <summary>
''' The program's events in the Directory's history: the product is the application area they are
''' written under (2001, as the other events of the program), then the event's number.
''' </summary>
Friend Enum ProductEnum
    MyriadPlayout = 2001
End Enum

Friend Enum EventsEnum
    PublishMixcloud = 53
    ReplicateItem = 54
End Enum

''' <summary>
''' The media device states the main window's closing checks name, by the numbers of
''' MediaDeviceBase.StatusBaseEnum (a recorder's own status uses the same numbers).
''' </summary>
Friend Enum MediaDeviceStatusEnum
    CPStopped = MyriadMediaEngineCore6.MediaDeviceBase.StatusBaseEnum.Stopped
    RecorderPaused = MyriadMediaEngineCore6.MediaDeviceBase.StatusBaseEnum.Paused
End Enum
