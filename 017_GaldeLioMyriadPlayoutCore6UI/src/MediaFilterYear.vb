' Year filter limited to media items. The base class receives the caption, the year and the
' MediaItem item type, and the specific media kind is stored here and exposed read-only.
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6

Public Class MediaFilterYear
    Inherits FilterYear

    Private _ItemType As MediaItemTypes

    Public ReadOnly Property ItemType As MediaItemTypes
        Get
            Return _ItemType
        End Get
    End Property

    Public Sub New()
    End Sub

    Public Sub New(caption As String, year As Short, itemType As MediaItemTypes)
        MyBase.New(caption, year, MyriadItemTypes.MediaItem)
        _ItemType = itemType
    End Sub
End Class
