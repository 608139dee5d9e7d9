' A directory contact who uses the Myriad programs: the contact with the Myriad rights read from
' its permissions list, and the user's preferences.
Public Class MyriadUser
    Inherits Directory6.Contact

    Public Property MyriadPermissions As New MyriadPermissions

    Public Property Preferences As Preferences

    ''' <summary>
    ''' Reads the Myriad rights from the contact's permissions list.
    ''' </summary>
    Public Sub FillMyriadPermissions()
        If MyriadPermissions Is Nothing Then MyriadPermissions = New MyriadPermissions
        MyriadPermissions.SyncMyriadPermissionsFromPermissions(PermissionsCollection)
    End Sub

End Class
