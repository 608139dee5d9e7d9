''' <summary>
''' Starts debug logging with the given configuration and logs an initialisation message; Nothing
''' skips both.
''' </summary>
Public Class MultimediaCoreShared
    Public Shared Sub SetDebugMode(config As DebugConfig)
        If config IsNot Nothing Then
            ___BRDebug.InitDebug(config, True)
            ___BRDebug.Append("Multimedia Initialised", DebugMode.Information, DebugIndent.None)
        End If
    End Sub
End Class
