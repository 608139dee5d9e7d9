' Message pairs a StatusEnum with text, both fixed at construction, and MessageEventArgs carries
' one Message as the payload of an EventArgs-based event.
Namespace Adverts

	Public Class Message

		Public ReadOnly Property Status As Message.StatusEnum

		Public ReadOnly Property Message As String

		Public Sub New(ByVal status As StatusEnum, ByVal message As String)

			_Status = status
			_Message = message

		End Sub

#Region "Message status"

		Public Enum StatusEnum
			OK = 0
			Info = 1
			Warning = 2
			[Error] = 3
		End Enum

#End Region

	End Class

	Public Class MessageEventArgs
		Inherits EventArgs

		Public ReadOnly Property Message As Message

		Public Sub New(ByVal message As Message)

			_Message = message

		End Sub
	End Class

End Namespace
