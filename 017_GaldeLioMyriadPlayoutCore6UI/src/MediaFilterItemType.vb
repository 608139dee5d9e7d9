' Filter entry for one kind of media item. The base class always receives the MediaItem item type
' with the caption, and the more specific media kind is kept here as a read-only ItemType.
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6

Public Class MediaFilterItemType
    Inherits FilterItemType

    Private _ItemType As MediaItemTypes

    Public ReadOnly Property ItemType As MediaItemTypes
        Get
            Return _ItemType
        End Get
    End Property

    ''' <summary>
    ''' With this constructor, ItemType keeps its enum default value.
    ''' </summary>
    Public Sub New()
    End Sub

    Public Sub New(itemType As MediaItemTypes, caption As String)
        MyBase.New(MyriadItemTypes.MediaItem, caption)
        _ItemType = itemType
    End Sub
End Class
