''' <summary>
''' Permissions for using Myriad News and Myriad News Workflows 
''' </summary>
Public Class NewsPermissions

    Inherits MyriadPermissionsBase

    ''' <summary>
    ''' Passed with every permission id, so this area number and the enum values together address
    ''' this class's entries in the permissions list.
    ''' </summary>
    Friend Const APP_AREA_ID As Integer = 2008

#Region "Public Properties"

    Private _CanUseMyriadNews As Boolean = True
    ''' <summary>
    ''' If true, allows user to use Myriad News and create content
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property CanUseMyriadNews() As Boolean
        Get
            Return _CanUseMyriadNews
        End Get
        Set(ByVal Value As Boolean)
            ' Turning this off cascades through the other setters, clearing approve, edit and
            ' settings. Each of those raises its own notification before this one does. Turning it
            ' back on restores nothing, so the other three stay false until set again.
            If Not _CanUseMyriadNews.Equals(Value) Then
                _CanUseMyriadNews = Value
                If Not _CanUseMyriadNews Then
                    CanApproveStories = False
                    CanEditStories = False
                    CanEditSettings = False
                End If
                NotifyPropertyChanged("CanUseMyriadNews")
            End If
        End Set
    End Property

    Private _CanEditStories As Boolean = True
    ''' <summary>
    ''' If true, allows user to edit news stories after they have been published
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property CanEditStories() As Boolean
        Get
            Return _CanEditStories
        End Get
        Set(ByVal Value As Boolean)
            ' Clearing edit also clears approve, keeping the rule that approve implies edit. The
            ' cascade cannot loop, because the approve setter only reacts to true and this one
            ' only reacts to false.
            If Not _CanEditStories.Equals(Value) Then
                _CanEditStories = Value
                If Not _CanEditStories Then
                    CanApproveStories = False
                End If
                NotifyPropertyChanged("CanEditStories")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Starts false, as does _CanEditSettings, while use and edit start true.
    ''' </summary>
    Private _CanApproveStories As Boolean
    ''' <summary>
    ''' Can approve / publish stories if using a workflow
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property CanApproveStories() As Boolean
        Get
            Return _CanApproveStories
        End Get
        Set(ByVal Value As Boolean)
            If Not _CanApproveStories.Equals(Value) Then
                _CanApproveStories = Value
                ' Granting approve forces edit on, but it does not turn CanUseMyriadNews on.
                If _CanApproveStories Then
                    CanEditStories = True
                End If
                NotifyPropertyChanged("CanApproveStories")
            End If
        End Set
    End Property

    Private _CanEditSettings As Boolean
    ''' <summary>
    ''' If true, can edit settings, categories, tags, groups, workflows
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property CanEditSettings() As Boolean
        Get
            Return _CanEditSettings
        End Get
        Set(ByVal Value As Boolean)
            If Not _CanEditSettings.Equals(Value) Then
                _CanEditSettings = Value
                NotifyPropertyChanged("CanEditSettings")
            End If
        End Set
    End Property

#End Region

#Region "Methods"

    ''' <summary>
    ''' Each member is the permission id sent alongside APP_AREA_ID. Changing a value makes reads
    ''' and writes use a different entry in the list.
    ''' </summary>
    Friend Enum PermissionIdsEnum
        CanUseMyriadNews = 1
        CanEditStories = 2
        CanApproveStories = 9
        CanEditSettings = 99
    End Enum

    ''' <summary>
    ''' Every value goes through its setter, so the cascades run in this order. Example: the list
    ''' holds edit false and approve true. The edit assignment clears edit and approve, then the
    ''' approve assignment sets approve, which turns edit back on, ending with both true.
    ''' </summary>
    Friend Overrides Sub SyncFromPermissions(permissions As Directory6.PermissionsList)
        Me.CanUseMyriadNews = permissions.GetPermissionData(Of Boolean)(APP_AREA_ID, PermissionIdsEnum.CanUseMyriadNews, True)
        Me.CanEditStories = permissions.GetPermissionData(Of Boolean)(APP_AREA_ID, PermissionIdsEnum.CanEditStories, True)
        Me.CanApproveStories = permissions.GetPermissionData(Of Boolean)(APP_AREA_ID, PermissionIdsEnum.CanApproveStories, True)
        Me.CanEditSettings = permissions.GetPermissionData(Of Boolean)(APP_AREA_ID, PermissionIdsEnum.CanEditSettings, True)
    End Sub

    ''' <summary>
    ''' Writes the four current values under the same area and id pairs that SyncFromPermissions
    ''' reads.
    ''' </summary>
    Friend Overrides Sub SyncToPermissions(ByVal permissions As Directory6.PermissionsList)
        permissions.SetPermissionData(APP_AREA_ID, PermissionIdsEnum.CanUseMyriadNews, CanUseMyriadNews, True)
        permissions.SetPermissionData(APP_AREA_ID, PermissionIdsEnum.CanEditStories, CanEditStories, True)
        permissions.SetPermissionData(APP_AREA_ID, PermissionIdsEnum.CanApproveStories, CanApproveStories, True)
        permissions.SetPermissionData(APP_AREA_ID, PermissionIdsEnum.CanEditSettings, CanEditSettings, True)
    End Sub

#End Region

End Class
