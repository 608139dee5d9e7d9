''' <summary>
''' How a favourites pad shows the progress of a playing item.
''' </summary>
Public Enum ProgressBarTypeEnum
    Undefined = 0
End Enum
