' Holds one settings value as JSON text, plain text or an optional number.
Namespace AzureMethods
	Public Class StationSettingsRow
		Public Property JsonValue As String
		Public Property StringValue As String
		Public Property Value As Double?
	End Class
End Namespace
