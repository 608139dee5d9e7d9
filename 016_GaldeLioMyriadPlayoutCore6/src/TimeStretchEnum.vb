''' <summary>
''' A media item's time stretch option (MediaItem.TimeStretchOption): whether the play engine may
''' stretch it to fit. Options above Permit keep the item from being stretched.
''' </summary>
Public Enum TimeStretchEnum
    Permit = 0
End Enum
