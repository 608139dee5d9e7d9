''' <summary>
''' Standard media item view that adds nothing to what it inherits from MediaItemViewBase.
''' </summary>
Public Class MediaItemStandardView
    Inherits MediaItemViewBase

End Class
