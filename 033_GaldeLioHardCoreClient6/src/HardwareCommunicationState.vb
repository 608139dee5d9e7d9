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

    ' Members the callers use: other names for a member above share its value; new ones are numbered on.
    Connected = Opened
    Unavailable = 6

End Enum
