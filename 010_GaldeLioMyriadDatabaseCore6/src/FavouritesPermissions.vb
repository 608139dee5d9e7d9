Imports GaldeLio.Common6

''' <summary>
''' Rights to edit the personal and shared favourites sets
''' </summary>
Public Class FavouritesPermissions

    Inherits MyriadPermissionsBase

    Friend Const APP_AREA_ID As Integer = 2003

    Private _CanEditPersonal As Boolean = True
    Public Property CanEditPersonal() As Boolean
        Get
            Return _CanEditPersonal
        End Get
        Set(ByVal Value As Boolean)
            If Not _CanEditPersonal.Equals(Value) Then
                _CanEditPersonal = Value
                NotifyPropertyChanged("CanEditPersonal")
            End If
        End Set
    End Property

    Private _CanEditShared As Boolean = True
    Public Property CanEditShared() As Boolean
        Get
            Return _CanEditShared
        End Get
        Set(ByVal Value As Boolean)
            If Not _CanEditShared.Equals(Value) Then
                _CanEditShared = Value
                NotifyPropertyChanged("CanEditShared")
            End If
        End Set
    End Property


    Friend Enum PermissionIdsEnum
        CanEditPersonal = 1
        CanEditShared = 2
    End Enum

    Friend Overrides Sub SyncFromPermissions(permissions As Directory6.PermissionsList)
        Me.CanEditPersonal = permissions.GetPermissionData(Of Boolean)(APP_AREA_ID, PermissionIdsEnum.CanEditPersonal, True)
        Me.CanEditShared = permissions.GetPermissionData(Of Boolean)(APP_AREA_ID, PermissionIdsEnum.CanEditShared, True)
    End Sub

    Friend Overrides Sub SyncToPermissions(permissions As Directory6.PermissionsList)
        permissions.SetPermissionData(APP_AREA_ID, PermissionIdsEnum.CanEditPersonal, CanEditPersonal, True)
        permissions.SetPermissionData(APP_AREA_ID, PermissionIdsEnum.CanEditShared, CanEditShared, True)
    End Sub

End Class
