Imports GaldeLio.MyriadDatabaseCore6.AzureMethods
Imports Newtonsoft.Json

''' <summary>
''' The station's playout settings kept in Azure (the "PlayoutSettings" secret, JSON): its debug
''' settings start the program's debug output again with them.
''' </summary>
Partial Friend Class DesktopAppShared

    ''' <summary>
    ''' Applies the debug mode, debug path, write mode and console logging that the settings set.
    ''' Throws when the text holds no settings, so that startup can report it.
    ''' </summary>
    Friend Shared Sub DeserialiseSettings(settingsJson As String)
        Dim settings = JsonConvert.DeserializeObject(Of AzurePlayoutSettings)(settingsJson)
        If settings Is Nothing Then Throw New FormatException(MyriadPlayoutCore6.My.Resources.PlayoutStringResources.AzurePlayoutSettingsDoesNotContainValidDataErrorText)

        Dim config = ___BRDebug.SharedConfig
        If settings.DebugMode <> DebugMode.Off Then config.ForceDebugMode = settings.DebugMode
        If Not String.IsNullOrWhiteSpace(settings.DebugPath) Then config.DebugFilesPath = settings.DebugPath
        config.AsynchronousWriteMode = settings.DebugAsynchronousWriteMode
        config.LogToConsole = settings.LogToConsole
        ___BRDebug.InitDebug(config, True)
    End Sub

End Class
