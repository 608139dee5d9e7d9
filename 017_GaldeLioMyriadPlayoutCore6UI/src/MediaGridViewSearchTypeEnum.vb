''' <summary>
''' Three similarity criteria for media grid searches: title, artist or description.
''' </summary>
Public Enum MediaGridViewSearchTypeEnum
    SimilarTitle = 0
    SimilarArtist = 1
    SimilarDescription = 2
End Enum
