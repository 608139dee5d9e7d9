''' <summary>
''' File part markers; each value is a distinct bit, so they can be combined.
''' </summary>
<Flags>
Public Enum FilePartFlags
    None = 1
    Start = 2
    [End] = 4
    Full = 8
End Enum
