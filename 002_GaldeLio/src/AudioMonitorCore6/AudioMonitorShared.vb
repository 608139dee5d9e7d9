Imports GaldeLio.Multimedia6.MultimediaCoreShared

Namespace AudioMonitorCore6
''' <summary>
''' Contains methods that let you use the Audio Monitor without having to create an instance of it
''' </summary>
Public Class AudioMonitorShared

#Region "DebugMode"

    Public Shared Sub SetDebugMode(config As DebugConfig)
        ' A null config does nothing and leaves the current debug state unchanged.
        If config IsNot Nothing Then
            ' The shared multimedia layer is configured first; the message is logged only after
            ' InitDebug.
            GaldeLio.Multimedia6.MultimediaCoreShared.SetDebugMode(config)

            ___BRDebug.InitDebug(config, True)

            Dim debugMessage As String = "AudioMonitor Initialised"

            ___BRDebug.Append(debugMessage, DebugMode.AudioMonitor, DebugIndent.None)
        End If
    End Sub

#End Region

End Class
End Namespace
