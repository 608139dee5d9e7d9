' Holds shared constants for the remote core and starts its debug output from a supplied
' configuration.
Imports System.Runtime.InteropServices
Imports GaldeLio.MyriadCore6

Public Class MyriadRemoteShared

    Public Shared NoConversionRequiredGuid As Guid = Guid.Empty

    Public Shared RESTempFilePrefix As String = "RES5TEMP-"

    Public Shared RESX509IdentityLegacy As String = "Myriad Remote Edit v5"
    Public Shared RESX509Identity6 As String = "Myriad Remote Edit"

    Public Shared RESConfigAppName As String = "MyriadRESConfig6.exe"

    Public Shared Sub SetDebugMode(config As DebugConfig)
        ' A Nothing config skips setup, so neither debug initialisation nor the start message
        ' happens.
        If config IsNot Nothing Then
            ___BRDebug.InitDebug(config, True)
            ___BRDebug.Append("Myriad Remote Core Debug Initialised", DebugMode.Standard, DebugIndent.None)
        End If
    End Sub

End Class
