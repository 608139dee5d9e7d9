''' <summary>
''' A media item's time stretch option (MediaItem.TimeStretchOption), as stored in the media table:
''' 0 lets the engine stretch the item to fit (live time), -1 keeps it from being stretched.
''' </summary>
Public Enum MediaItemTimeStretchOptions
    LiveTime = 0
    Disabled = -1
End Enum
