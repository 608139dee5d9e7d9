Imports System.Dynamic

''' <summary>
''' The general strings by name, for XAML that binds to them:
''' {Binding SomeText, Source={x:Static localisation:MyResources.Instance}}. A name with no string
''' gives no value.
''' </summary>
Public Class MyResources
    Inherits DynamicObject

    Public Shared ReadOnly Property Instance As New MyResources

    Public Overrides Function TryGetMember(binder As GetMemberBinder, ByRef result As Object) As Boolean
        result = My.Resources.GeneralResources.ResourceManager.GetString(binder.Name, My.Resources.GeneralResources.Culture)
        Return result IsNot Nothing
    End Function

End Class
