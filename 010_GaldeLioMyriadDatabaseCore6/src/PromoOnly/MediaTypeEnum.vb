' Media type codes that match FileFormatKind's values, plus Unknown at zero.
Namespace PromoOnly
    Public Enum MediaTypeEnum
        Unknown = 0
        Video = 1
        Audio = 2
    End Enum
End Namespace
