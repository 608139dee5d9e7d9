Public Enum MediaTransferFormatEnum
    Original = 0
    PreviewCompressedLow = 1
    RemoteCompressedHigh = 2
End Enum
