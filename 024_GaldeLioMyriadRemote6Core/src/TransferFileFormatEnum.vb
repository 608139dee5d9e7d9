''' <summary>
''' Lists the audio file formats a transfer can use: WAV, Opus or MP3.
''' </summary>
Public Enum TransferFileFormatEnum
    Wav
    Opus
    mp3
End Enum
