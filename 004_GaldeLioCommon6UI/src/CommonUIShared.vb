Public Class CommonUIShared

    Public Shared Sub SetDebugMode(config As DebugConfig)
        ' A null config leaves debug state untouched, and nothing is initialised or logged.
        If config Is Nothing Then
            Exit Sub
        End If
        ___BRDebug.InitDebug(config, True)
        Dim Msg As String = "Common UI Components Initialised"
        ___BRDebug.Append(Msg, DebugMode.Normal, DebugIndent.None)

    End Sub

End Class
