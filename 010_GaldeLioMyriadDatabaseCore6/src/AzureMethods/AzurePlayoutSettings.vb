' App settings share a base with debug mode, debug path, asynchronous debug writing and console
' logging; playout settings add a forced QAE mode, and the simple variant adds nothing.
Namespace AzureMethods
    Public Class AzurePlayoutSettings
        Inherits AzureAppSettingsBase
        Public Property ForceQaeMode As DbCoreShared.QaeModeEnum
    End Class

    Public MustInherit Class AzureAppSettingsBase
        Public Property DebugMode As DebugMode
        Public Property DebugPath As String
        Public Property DebugAsynchronousWriteMode As Boolean
        Public Property LogToConsole As Boolean
    End Class

    Public Class SimpleAzureAppSettings
        Inherits AzureAppSettingsBase
    End Class
End Namespace
