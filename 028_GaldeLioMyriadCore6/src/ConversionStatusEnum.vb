''' <summary>
''' Queued is 0, so a freshly defaulted status reads as Queued.
''' </summary>
Public Enum ConversionStatusEnum
    Queued = 0
    Working = 1
    Failed = 2
    Completed = 3

    ' Members the callers use, numbered on from the ones above.
    Complete = Completed
    InProgress = Working

End Enum
