''' <summary>
''' Permissions for using and editing Station Connections 
''' </summary>
Public Class StationConnectionsPermissions

    Inherits MyriadPermissionsBase

    ''' <summary>
    ''' Area id for these rights. Entries are keyed by it together with the ids in
    ''' PermissionIdsEnum, so changing either leaves existing stored rights unread.
    ''' </summary>
    Friend Const APP_AREA_ID As Integer = 2007

    ''' <summary>
    ''' Both rights default to True on a new object and are independent: neither setter changes the
    ''' other.
    ''' </summary>
    Private _CanStartStopEncoders As Boolean = True
    ''' <summary>
    ''' If true, allows user to start and stop encoders that may be on a station card.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property CanStartStopEncoders() As Boolean
        Get
            Return _CanStartStopEncoders
        End Get
        Set(ByVal Value As Boolean)
            If Not _CanStartStopEncoders.Equals(Value) Then
                _CanStartStopEncoders = Value
                NotifyPropertyChanged("CanStartStopEncoders")
            End If
        End Set
    End Property

    Private _CanUpdateNowPlayingInformation As Boolean = True
    ''' <summary>
    ''' If true, allows user to edit Now Playing information. (song title, now playing data, etc)
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property CanUpdateNowPlayingInformation() As Boolean
        Get
            Return _CanUpdateNowPlayingInformation
        End Get
        Set(ByVal Value As Boolean)
            If Not _CanUpdateNowPlayingInformation.Equals(Value) Then
                _CanUpdateNowPlayingInformation = Value
                NotifyPropertyChanged("CanUpdateNowPlayingInformation")
            End If
        End Set
    End Property

    ''' <summary>
    ''' These numbers are the keys in the rights store under area 2007.
    ''' </summary>
    Friend Enum PermissionIdsEnum
        CanStartStopEncoders = 1001
        CanUpdateNowPlayingInformation = 2001
    End Enum

    ''' <summary>
    ''' Each stored value replaces the current one, and a notice is raised only when the value
    ''' differs.
    ''' </summary>
    Friend Overrides Sub SyncFromPermissions(permissions As Directory6.PermissionsList)
        Me.CanStartStopEncoders = permissions.GetPermissionData(Of Boolean)(APP_AREA_ID, PermissionIdsEnum.CanStartStopEncoders, True)
        Me.CanUpdateNowPlayingInformation = permissions.GetPermissionData(Of Boolean)(APP_AREA_ID, PermissionIdsEnum.CanUpdateNowPlayingInformation, True)
    End Sub

    Friend Overrides Sub SyncToPermissions(permissions As Directory6.PermissionsList)
        permissions.SetPermissionData(APP_AREA_ID, PermissionIdsEnum.CanStartStopEncoders, CanStartStopEncoders, True)
        permissions.SetPermissionData(APP_AREA_ID, PermissionIdsEnum.CanUpdateNowPlayingInformation, CanUpdateNowPlayingInformation, True)
    End Sub

End Class
