' A contract for a custom smart info provider that holds its custom tab settings and
' asynchronously reads a custom tab report from its source.
Imports GaldeLio.MyriadDatabaseCore6.SmartInfo.ReturnTypes
Imports GaldeLio.MyriadDatabaseCore6.StationSettings.SmartInfoSettings

Namespace SmartInfo.Custom
    Public Interface ISmartInfoCustomProvider
        Inherits ISmartInfoProviderBase

        Property Settings As CustomTabSettings
        Function ReadFromSourceAsync(silentMode As Boolean) As Task(Of CustomTabReport)
    End Interface
End Namespace
