Namespace ServiceMessaging
''' <summary>Base class for all specific messages, containing a number of constants and default properties.</summary>
Public MustInherit Class MessageBase

#Region " Properties "
	''' <summary>Name of the sender to use.</summary>
	Public Property Sender() As String
		Get
			Return _Sender
		End Get
		Set(ByVal value As String)
			_Sender = value
		End Set
	End Property
	''' <summary>
	''' Nothing until it is set, because the base class sets no sender.
	''' </summary>
	Private _Sender As String

	''' <summary>Optional event TimeToLive value [not persisted]. If <c>Nothing</c>, event will never expire.</summary>
	Public Property TimeToLive() As Nullable(Of TimeSpan)
		Get
			Return _TimeToLive
		End Get
		Set(ByVal value As Nullable(Of TimeSpan))
			_TimeToLive = value
		End Set
	End Property
	Private _TimeToLive As Nullable(Of TimeSpan)
#End Region

End Class

#Region " Specific Message Classes "
''' <summary>A Service Shutdown Message.</summary>
Public Class ShutdownMessage
	Inherits MessageBase

	''' <summary>Create a new Shutdown Message with a default TTL.</summary>
	Public Sub New()
		MyBase.New()
		' Ten seconds, so a shutdown message not picked up within that time expires instead of
		' living forever, which is what a Nothing TTL would mean.
		TimeToLive = TimeSpan.FromSeconds(10)
	End Sub

End Class
#End Region

End Namespace
