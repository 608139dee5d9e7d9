' Media-specific filter entries built on the shared filter types. Two of them store a
' MediaItemTypes value next to what their base classes hold, and the third only passes a caption
' through. The parameterless constructors leave ItemType at its default enum value.
Imports GaldeLio.MyriadCore6

Public Class MediaFilterItemType
    Inherits FilterItemType

    Private _ItemType As MediaItemTypes
    Public ReadOnly Property ItemType As MediaItemTypes
        Get
            Return _ItemType
        End Get
    End Property

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(itemType As MediaItemTypes, caption As String)
        ' The base class receives 0 as its first argument, and the media item type is kept only in
        ' _ItemType.
        MyBase.New(0, caption)
        _ItemType = itemType
    End Sub
End Class

Public Class MediaFilterYear
    Inherits FilterYear

    Private _ItemType As MediaItemTypes
    Public ReadOnly Property ItemType As MediaItemTypes
        Get
            Return _ItemType
        End Get
    End Property

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(caption As String, year As Short, itemType As MediaItemTypes)
        MyBase.New(caption, year, 0)
        _ItemType = itemType
    End Sub
End Class

Public Class MediaFilterScript
    Inherits FilterItemBase
    Public Sub New()
        MyBase.New()
    End Sub
    Public Sub New(caption As String)
        MyBase.New(caption)
    End Sub

End Class
