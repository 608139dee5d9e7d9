' Bundles the arguments for reading active child attributes: a station, a media item type, a
' parent attribute given by type and number, and the child attribute type to read under it.
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadMediaEngineCore6.AttributeTypeInfo

Public Class ReadActiveChildAttributesParams

    ''' <summary>
    ''' The empty constructor allows filling the properties one by one instead.
    ''' </summary>
    Public Sub New()
    End Sub

    Public Sub New(stationId As Integer, itemType As MediaItemTypes, parentAttributeType As AttributesTypeEnum, parentAttributeNumber As Integer, childAttributeType As AttributesTypeEnum)

        Me.StationId = stationId
        Me.ItemType = itemType
        Me.ParentAttributeType = parentAttributeType
        Me.ParentAttributeNumber = parentAttributeNumber
        Me.ChildAttributeType = childAttributeType

    End Sub

    Public Property StationId As Integer
    Public Property ItemType As MediaItemTypes
    Public Property ParentAttributeType As AttributesTypeEnum
    Public Property ParentAttributeNumber As Integer

    Public Property ChildAttributeType As AttributesTypeEnum

End Class
