' Numeric keys for default story categories, spaced in hundreds from 100 to 900.
Namespace News.Enums
    Public Enum DefaultStoryCategoryKeyEnum
        Local = 100
        Wirefeeds = 200
        Twitter = 400
        RSS = 500
        Archive = 900
    End Enum
End Namespace
