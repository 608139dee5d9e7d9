''' <summary>
''' Reads attributes attached to individual enum constants by reflection: each lookup finds the
''' field whose name equals the constant's ToString, then takes the first attribute of the wanted
''' kind. If the attribute is missing, a description falls back to the constant's name, an order
''' falls back to its numeric value, and a value type or generic attribute falls back to Nothing. A
''' combined flags value or an undefined number has no matching field, so the lookups return "", -1
''' or Nothing. EnumToKeyValuePairs pairs each defined value with its description and returns an
''' empty list for non-enum types.
''' </summary>
Public Module EnumFunctions
    Public Function EnumToKeyValuePairs(enumType As Type) As List(Of KeyValuePair(Of Integer, String))
        Dim pairs As New List(Of KeyValuePair(Of Integer, String))

        If enumType.IsEnum = False Then
            'return empty list
            Return pairs
        End If

        Dim values As Array = System.Enum.GetValues(enumType)

        For i As Integer = 0 To values.Length - 1
            pairs.Add(New KeyValuePair(Of Integer, String)(CInt(values(i)), GetEnumDescription(CType(values(i), [Enum]))))
        Next

        Return pairs

    End Function

    Public Function FirstAttribute(Of T As Attribute)(value As [Enum]) As T
        Return GetFirstAttribute(Of T)(value)
    End Function

    Public Function GetFirstAttribute(Of T As Attribute)(enumConstant As [Enum]) As T
        Dim fi As System.Reflection.FieldInfo = enumConstant.GetType().GetField(enumConstant.ToString())
        If fi Is Nothing Then Return Nothing

        Dim attributeType As Type = GetType(T)
        Dim attributes As Attribute() = DirectCast(fi.GetCustomAttributes(attributeType, False), Attribute())

        If attributes.Length > 0 Then
            Return DirectCast(attributes(0), T)
        Else
            Return Nothing
        End If
    End Function

    Public Function EnumDescription(value As [Enum]) As String
        Return GetEnumDescription(value)
    End Function

    Public Function GetEnumDescription(enumConstant As [Enum]) As String
        Dim fi As System.Reflection.FieldInfo = enumConstant.GetType().GetField(enumConstant.ToString())
        If fi Is Nothing Then Return ""

        Dim attributes As System.ComponentModel.DescriptionAttribute() = DirectCast(fi.GetCustomAttributes(GetType(System.ComponentModel.DescriptionAttribute), False), System.ComponentModel.DescriptionAttribute())

        If attributes.Length > 0 Then
            Return attributes(0).Description
        Else
            Return enumConstant.ToString()
        End If
    End Function

    Public Function GetEnumOrder(enumConstant As [Enum]) As Integer
        Dim fi As System.Reflection.FieldInfo = enumConstant.GetType().GetField(enumConstant.ToString())
        If fi Is Nothing Then Return -1

        Dim attributes As EnumOrderAttribute() = CType(fi.GetCustomAttributes(GetType(EnumOrderAttribute), False), EnumOrderAttribute())

        If attributes.Length > 0 Then
            Return CInt(attributes(0).Order)
        Else
            Return Convert.ToInt32(enumConstant)
        End If
    End Function

    Public Function EnumValueType(value As [Enum]) As Type
        Return GetEnumValueType(value)
    End Function

    Public Function GetEnumValueType(enumConstant As [Enum]) As Type
        Dim fi As System.Reflection.FieldInfo = enumConstant.GetType().GetField(enumConstant.ToString())
        If fi Is Nothing Then Return Nothing

        Dim attributes As EnumValueTypeAttribute() = CType(fi.GetCustomAttributes(GetType(EnumValueTypeAttribute), False), EnumValueTypeAttribute())

        If attributes.Length > 0 Then
            Return CType(attributes(0).ValueType, Type)
        Else
            Return Nothing
        End If
    End Function

    <AttributeUsage(AttributeTargets.Field, AllowMultiple:=False)>
    Public Class EnumOrderAttribute
        Inherits Attribute
        Public Property Order As Integer
    End Class

    <AttributeUsage(AttributeTargets.Field, AllowMultiple:=False)>
    Public Class EnumValueTypeAttribute
        Inherits Attribute
        Public Property ValueType As Type

        Public Sub New()
        End Sub

        Public Sub New(t As Type)
            ValueType = t
        End Sub
    End Class

End Module
