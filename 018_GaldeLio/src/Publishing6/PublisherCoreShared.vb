Namespace Publishing6
Public Class PublisherCoreShared

	''' <summary>
	''' The entire debug system across the CoreLibraries needs to be configured to point to the external Debug system, which is done by calling this method with the debug system in use.
	''' </summary>
	Public Shared Sub SetDebugMode(config As DebugConfig)
		' With no config, logging stays as it was and nothing is written.
		If config Is Nothing Then Return

		___BRDebug.InitDebug(config, True)

		___BRDebug.Append("Publishing Initialised", DebugMode.Info, DebugIndent.None)

	End Sub

End Class
End Namespace
