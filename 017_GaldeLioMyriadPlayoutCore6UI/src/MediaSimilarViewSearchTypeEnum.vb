''' <summary>
''' Chooses which field a similar-media search matches on.
''' </summary>
Public Enum MediaSimilarViewSearchTypeEnum
  SimilarTitle
  SimilarArtist
  SimilarDescription
  SimilarAlbum
  SimilarLength
End Enum
