''' <summary>
''' IsElevated reports whether the current Windows identity's owner SID is the built-in
''' Administrators group.
''' </summary>
Public Class General
    Public Shared ReadOnly Property IsElevated As Boolean
        Get
            Return System.Security.Principal.WindowsIdentity.GetCurrent().Owner.IsWellKnown(System.Security.Principal.WellKnownSidType.BuiltinAdministratorsSid)
        End Get
    End Property
End Class
