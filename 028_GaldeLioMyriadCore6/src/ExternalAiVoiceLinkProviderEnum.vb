''' <summary>
''' Identifies an external AI voice-link provider; Unknown (0) is the default.
''' </summary>
Public Enum ExternalAiVoiceLinkProviderEnum
    Unknown = 0
    FuturiAudioAI = &H1
End Enum
