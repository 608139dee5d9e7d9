''' <summary>
''' Abstract EventArgs base whose only state is a settable IsReceivedMessage flag; only derived
''' types can be created.
''' </summary>
Public MustInherit Class MessageableEventArgsBase
	Inherits EventArgs
	' Not creatable itself

	Public Property IsReceivedMessage() As Boolean
		Get
			Return _IsReceivedMessage
		End Get
		Set(ByVal value As Boolean)
			_IsReceivedMessage = value
		End Set
	End Property
	Private _IsReceivedMessage As Boolean

	Protected Sub New()
		MyBase.New()
	End Sub

End Class
