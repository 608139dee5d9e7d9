''' <summary>
''' Picks the generator for a station's voice link settings by VoiceSource: the local, Azure and
''' ElevenLabs generators get the settings and the database's file locations (Nothing when there is
''' no database), and Google gets the database, station id and settings. Nothing settings, or a
''' source with no case, gives Nothing.
''' </summary>
Public Class AiVoiceLinkGeneratorFactory
    Public Shared Function GetVoiceLinkGenerator(database As MyriadDatabase, stationId As Integer, settings As StationSettings.AiVoiceLinkSettingsClass) As AiVoiceLinkGeneratorBase
        If settings Is Nothing Then Return Nothing
        Select Case settings.VoiceSource
            Case StationSettings.AiVoiceLinkSettingsClass.VoiceSourceEnum.Local
                Return New LocalAiVoiceLinkGenerator(settings, database?.FileLocations)
            Case StationSettings.AiVoiceLinkSettingsClass.VoiceSourceEnum.Azure
                Return New AzureAiVoiceLinkGenerator(settings, database?.FileLocations)
            Case StationSettings.AiVoiceLinkSettingsClass.VoiceSourceEnum.ElevenLabs
                Return New ElevenLabsAiVoiceLinkGenerator(settings, database?.FileLocations)
            Case StationSettings.AiVoiceLinkSettingsClass.VoiceSourceEnum.Google
                Return New GoogleAiVoiceLinkGenerator(database, stationId, settings)
        End Select
        Return Nothing
    End Function
End Class
