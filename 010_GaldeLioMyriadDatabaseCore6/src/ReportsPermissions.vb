Imports GaldeLio.Common6

''' <summary>
''' Permissions for using the reporting facilities
''' </summary>
Public Class ReportsPermissions

    Inherits MyriadPermissionsBase

    ''' <summary>
    ''' Area id under which the play log right is stored, paired with the id in PermissionIdsEnum.
    ''' Changing either makes existing stored entries unreachable.
    ''' </summary>
    Friend Const APP_AREA_ID As Integer = 2005

    ''' <summary>
    ''' Defaults to True until SyncFromPermissions reads the stored value.
    ''' </summary>
    Private _CanRunPlayLogReports As Boolean = True
    ''' <summary>
    ''' If true, allows user to run Playlog reports
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks>This will be deprecated when we move to Myriad Playout</remarks>
    Public Property CanRunPlayLogReports() As Boolean
        Get
            Return _CanRunPlayLogReports
        End Get
        Set(ByVal Value As Boolean)
            If Not _CanRunPlayLogReports.Equals(Value) Then
                _CanRunPlayLogReports = Value
                NotifyPropertyChanged("CanRunPlayLogReports")
            End If
        End Set
    End Property

    Friend Enum PermissionIdsEnum
        CanRunPlayLogReports = 5
    End Enum

    Friend Overrides Sub SyncFromPermissions(permissions As Directory6.PermissionsList)
        Me.CanRunPlayLogReports = permissions.GetPermissionData(Of Boolean)(APP_AREA_ID, PermissionIdsEnum.CanRunPlayLogReports, True)
    End Sub

    Friend Overrides Sub SyncToPermissions(permissions As Directory6.PermissionsList)
        permissions.SetPermissionData(APP_AREA_ID, PermissionIdsEnum.CanRunPlayLogReports, CanRunPlayLogReports, True)
    End Sub

End Class
