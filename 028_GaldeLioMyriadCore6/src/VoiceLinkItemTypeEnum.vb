''' <summary>
''' Kinds of voice link item: unknown (0), AI-generated (1) or placeholder (101).
''' </summary>
Public Enum VoiceLinkItemTypeEnum
    Unknown = 0
    AiGenerated = 1
    Placeholder = 101
End Enum
