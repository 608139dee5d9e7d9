''' <summary>
''' Marks a file transfer as either an upload or a download.
''' </summary>
Public Enum TransferDirectionEnum
    Upload
    Download
End Enum
