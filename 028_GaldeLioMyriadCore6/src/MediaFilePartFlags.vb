''' <summary>
''' None is 1, not 0, so it is a real bit. None Or Start = 3, and a zero value names no member.
''' </summary>
<Flags>
Public Enum MediaFilePartFlags
    None = &H1&   '1
    Start = &H2&  '2
    [End] = &H4&  '4
    Full = &H8&   '8

    ' Members the callers use, numbered on from the ones above.
    PreviewExtro = 8
    PreviewIntro = 16
    PreviewMain = 32

End Enum
