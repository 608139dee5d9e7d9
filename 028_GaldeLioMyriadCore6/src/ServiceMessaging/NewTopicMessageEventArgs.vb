Namespace ServiceMessaging
''' <summary>A new pub/sub message just arrived in a managed <see cref="TopicStructure">Topic</see>.</summary>
Public Class NewTopicMessageEventArgs
	Inherits EventArgs

	Public Sub New()
		MyBase.New()
	End Sub

#Region " PROPERTIES "
	''' <summary>Topic that a new message arrived in.</summary>
	Public Property Topic() As TopicStructure
		Get
			Return _Topic
		End Get
		Set(ByVal value As TopicStructure)
			_Topic = value
		End Set
	End Property
	Private _Topic As TopicStructure

	''' <summary>The message that arrived.</summary>
	Public Property Message() As MessageBase
		Get
			Return _Message
		End Get
		Set(ByVal value As MessageBase)
			_Message = value
		End Set
	End Property
	Private _Message As MessageBase

	''' <summary>If <c>True</c>, the message was sent by this service.</summary>
	Public Property IsFromSelf() As Boolean
		Get
			Return _IsFromSelf
		End Get
		Set(ByVal value As Boolean)
			_IsFromSelf = value
		End Set
	End Property
	Private _IsFromSelf As Boolean
#End Region

End Class
End Namespace
