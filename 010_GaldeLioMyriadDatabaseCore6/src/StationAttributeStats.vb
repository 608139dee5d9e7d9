Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadMediaEngineCore6.AttributeTypeInfo

''' <summary>
''' The highest attribute number a station defines, per item type and attribute type.
''' </summary>
Public Class StationAttributeStats
    Public Property StationId As Integer
    Public Property ItemTypes As New Dictionary(Of MediaItemTypes, AttributesStatsByItemType)
End Class

Public Class AttributesStatsByItemType
    Public Property ItemType As MediaItemTypes
    Public Property Attributes As New Dictionary(Of AttributesTypeEnum, AttributeStatsByType)
End Class

Public Class AttributeStatsByType
    Public Property AttributeType As AttributesTypeEnum
    Public Property MaxAttributeNumber As Integer
End Class
