''' <summary>
''' Queued is 0, so a freshly defaulted status reads as Queued.
''' </summary>
Public Enum ConversionStatusEnum
    Queued = 0
    Working = 1
    Failed = 2
    Completed = 3
End Enum
