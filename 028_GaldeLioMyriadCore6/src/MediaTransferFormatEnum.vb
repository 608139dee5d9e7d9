Public Enum MediaTransferFormatEnum
    Original = 0
    PreviewCompressedLow = 1
    RemoteCompressedHigh = 2

    ' Members the callers use, numbered on from the ones above.
    AudioFile = 3
    Preview = 4
    RemoteHighQuality = 5

End Enum
