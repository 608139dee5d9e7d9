''' <summary>
''' Where a timing parameter sits: a single item, or start, middle or end.
''' </summary>
Public Enum TimingParamEnum
    [Single]
    Start
    Middle
    [End]
End Enum
