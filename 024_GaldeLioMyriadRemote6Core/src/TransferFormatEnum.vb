''' <summary>
''' Sets the transfer form: the original file, low or high compression, or a transport file.
''' </summary>
Public Enum TransferFormatEnum
    Original
    CompressedLow
    CompressedHigh
    TransportFile
End Enum
