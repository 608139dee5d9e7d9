' Names Opus channel families, with -1 standing for Unknown.
Namespace OpusAudio
Public Enum ChannelFamilyEnum As Integer
    Unknown = -1
    Normal = 0
End Enum
End Namespace
