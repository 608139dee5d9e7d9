' Holds one permission entry, keyed by an application area and a permission number, as a data
' contract; the constructors fill its members and ToString formats them for display.
Imports System.Runtime.Serialization
<DataContract()> _
Public Class ApplicationPermissionInfo
	''' <summary>
	''' With EmitDefaultValue False, zero ids and Nothing strings are left out of serialized output.
	''' </summary>
	<DataMember(EmitDefaultValue:=False)> Public Property AppAreaId As Integer
	<DataMember(EmitDefaultValue:=False)> Public Property PermissionId As Integer
	<DataMember(EmitDefaultValue:=False)> Public Property Description As String
	<DataMember(EmitDefaultValue:=False)> Public Property ValueType As String

	Public Sub New()

	End Sub

	Public Sub New(appAreaId As Integer, permissionId As Integer, description As String, valueType As Type)
		Me.AppAreaId = appAreaId
		Me.PermissionId = permissionId
		Me.Description = description
		' Only the type's short name is kept, so a Nothing type leaves ValueType unset.
		Me.ValueType = If(valueType Is Nothing, Nothing, valueType.Name)
	End Sub

	Public Sub New(appAreaId As Integer, permissionId As Integer, description As String, valueTypeString As String)
		Me.AppAreaId = appAreaId
		Me.PermissionId = permissionId
		Me.Description = description
		Me.ValueType = valueTypeString
	End Sub

	<Obsolete("Use new overload with valueType or valueTypeString as well")> _
	Public Sub New(appAreaId As Integer, permissionId As Integer, description As String)
		' ValueType stays Nothing in this overload.
		Me.AppAreaId = appAreaId
		Me.PermissionId = permissionId
		Me.Description = description
	End Sub

	Public Overrides Function ToString() As String
		' For example, description "Edit" with area 3 and permission 7 gives "Edit (3-7)".
		Return $"{Description} ({AppAreaId}-{PermissionId})"
	End Function
End Class
