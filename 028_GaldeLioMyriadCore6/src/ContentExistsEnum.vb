''' <summary>
''' Unknown is 0, the default, so an unset value reads as neither Yes nor No.
''' </summary>
Public Enum ContentExistsEnum
    Unknown = 0
    No = -1
    Yes = 10
End Enum
