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

    ' Members the callers use, numbered on from the ones above.
    Connected = Opened
    Unavailable = 6

End Enum
