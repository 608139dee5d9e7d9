' Numeric codes for news application kinds, with None as zero.
Namespace News.Enums
    Public Enum NewsApplicationTypeEnum
        None = 0
        Capture = 16
        ResAnywhere = 80
        Edit = 256
        Tool = 336
    End Enum
End Namespace
