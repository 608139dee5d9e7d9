''' <summary>
''' Created is 0, so a newly created field reads as Created.
''' </summary>
Public Enum HardwareCommunicationState

    Created
    Opening
    Opened
    Closing
    Closed
    Faulted

End Enum
