' Format kinds with display descriptions, where Audio is 2 and Video is 1.
Imports System.ComponentModel

Namespace PromoOnly
    Public Enum FileFormatKind
        <Description("Audio (WAV, MP3)")> Audio = 2
        <Description("Video")> Video = 1
    End Enum
End Namespace
