Namespace ServiceMessaging
''' <summary>A new message just arrived in a managed <see cref="QueueStructure">Queue</see>.</summary>
Public Class NewQueueMessageEventArgs
	Inherits EventArgs

	Public Sub New()
		MyBase.New()
		' None is 0, which the field already holds by default. A handler changes this to ask for
		' Immediate or Delayed retry.
		MarkMessageForRetry = RetryNeededEnum.None
	End Sub

#Region " PROPERTIES "
	''' <summary>Queue that a new message arrived in.</summary>
	Public Property Queue() As QueueStructure
		Get
			Return _Queue
		End Get
		Set(ByVal value As QueueStructure)
			_Queue = value
		End Set
	End Property
	Private _Queue As QueueStructure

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

	''' <summary>Set if the message is to be marked for retry.</summary>
	''' <value>RetryNeededEnum</value>
	''' <remarks>Normally left as <c>None</c>; throwing an unhandled exception will automatically request a retry.</remarks>
	Public Property MarkMessageForRetry() As RetryNeededEnum
		Get
			Return _MarkMessageForRetry
		End Get
		Set(ByVal value As RetryNeededEnum)
			_MarkMessageForRetry = value
		End Set
	End Property
	''' <summary>
	''' The values are explicit, so the numbers stay fixed if members are reordered.
	''' </summary>
	Public Enum RetryNeededEnum
		None = 0
		Immediate = 1
		Delayed = 2
	End Enum
	Private _MarkMessageForRetry As RetryNeededEnum
#End Region

End Class
End Namespace
