Imports System.ComponentModel

Namespace SettingsUi
    ''' <summary>
    ''' A security group being edited in the Directory settings, with its permissions.
    ''' </summary>
    Public Class SecurityGroupViewModel
        Implements INotifyPropertyChanged

        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
        Protected Friend Sub NotifyPropertyChanged(propName As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
        End Sub

        Public Sub New(group As SecurityGroup, permissions As PermissionsList)
            Me.Model = group
            Me.GroupPermissions = If(permissions, New PermissionsList)
        End Sub

        Public ReadOnly Property Model As SecurityGroup
        Public ReadOnly Property GroupPermissions As PermissionsList

        Public Property Description As String
            Get
                Return Model.Description
            End Get
            Set(value As String)
                If Model.Description <> value Then
                    Model.Description = value
                    IsEdited = True
                    NotifyPropertyChanged(NameOf(Description))
                End If
            End Set
        End Property

        Private _IsEdited As Boolean
        Public Property IsEdited As Boolean
            Get
                Return _IsEdited
            End Get
            Set(value As Boolean)
                If _IsEdited <> value Then
                    _IsEdited = value
                    NotifyPropertyChanged(NameOf(IsEdited))
                End If
            End Set
        End Property

        Public Overrides Function ToString() As String
            Return Description
        End Function
    End Class
End Namespace
