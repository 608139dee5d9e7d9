Imports System.Runtime.Serialization

Namespace Publishing6
<DataContract>
Public MustInherit Class PublishSettingsBase

	''' <summary>
	''' Without a DataMember attribute, the DataContract serializer leaves this flag out.
	''' </summary>
	Public Property IsEdited As Boolean
		Get
			Return _IsEdited
		End Get
		Set(value As Boolean)
			' The backing field is written only when the new value differs from the stored one.
			If Not _IsEdited.Equals(value) Then _IsEdited = value
		End Set
	End Property
	Private _IsEdited As Boolean

	Public MustOverride ReadOnly Property HasAuthenticationDetails As Boolean

	Public MustOverride Sub ClearAuthentication()

End Class
End Namespace
