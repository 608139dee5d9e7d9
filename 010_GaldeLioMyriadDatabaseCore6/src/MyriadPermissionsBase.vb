''' <summary>
''' Common base for the permission sections: it raises PropertyChanged for subclasses and requires
''' each one to copy its values from and into a shared permissions list.
''' </summary>
Public MustInherit Class MyriadPermissionsBase
    Implements ComponentModel.INotifyPropertyChanged
    Public Event PropertyChanged As ComponentModel.PropertyChangedEventHandler Implements ComponentModel.INotifyPropertyChanged.PropertyChanged
    Protected Friend Sub NotifyPropertyChanged(propName As String)
        RaiseEvent PropertyChanged(Me, New ComponentModel.PropertyChangedEventArgs(propName))
    End Sub

    Friend MustOverride Sub SyncFromPermissions(permissions As Directory6.PermissionsList)
    Friend MustOverride Sub SyncToPermissions(permissions As Directory6.PermissionsList)
End Class
