' Reads metadata attached to enum fields through reflection. Every lookup finds the constant's
' FieldInfo by the name ToString produces, then takes the first attribute of the wanted type
' declared on that field, falling back to a default when either is missing. The Description and
' EnumOrder readers feed EnumComboItem and EnumToKeyValuePairs, and the shorter-named functions
' simply forward to the Get-prefixed ones.
Imports System.ComponentModel
Imports System.Reflection

Public Module EnumFunctions
    ''' <summary>
    ''' Returns an empty list for a non-enum type; otherwise one pair per value, in the order
    ''' Enum.GetValues gives, keyed by the numeric value with its description as text.
    ''' </summary>
    Public Function EnumToKeyValuePairs(enumType As Type) As List(Of KeyValuePair(Of Integer, String))
        Dim newList As New List(Of KeyValuePair(Of Integer, String))
        If Not enumType.IsEnum Then
            Return newList
        End If

        Dim enumValues As Array = [Enum].GetValues(enumType)
        For index As Integer = 0 To enumValues.Length - 1 Step 1
            newList.Add(New KeyValuePair(Of Integer, String)(enumValues(index), GetEnumDescription(enumValues(index))))
        Next

        Return newList
    End Function

    ''' <summary>
    ''' Generic method can be called as follows:
    ''' Dim ann As AnnotationA = GetStringValueAttribute(Of AnnotationA)(Test.ValueA)
    ''' 
    ''' where AnnotationA is just a class that extends System.Attribute "Public Class AnnotationA : Inherits System.Attribute"
    ''' </summary>
    Public Function GetFirstAttribute(Of T As Attribute)(enumConstant As [Enum]) As T
        ' A value with no single named field, such as an undefined number or a combination of
        ' flags, yields no field here, so Nothing is returned.
        Dim fi As FieldInfo = enumConstant.GetType().GetField(enumConstant.ToString())
        If fi Is Nothing Then
            Return Nothing
        End If

        Dim attribTypes As Type = GetType(T)
        ' Passing False reads only attributes declared on the field itself, and only the first
        ' match is used.
        Dim aattrs As Attribute() = DirectCast(fi.GetCustomAttributes(GetType(T), False), Attribute())

        If aattrs.Length > 0 Then
            Return DirectCast(aattrs(0), T)
        Else
            Return Nothing
        End If
    End Function

    Public Function GetEnumDescription(enumConstant As [Enum]) As String
        ' Returns the Description text if present, otherwise the constant's name, so a field Red
        ' without the attribute gives "Red"; an unnamed value gives "".
        Dim fi As FieldInfo = enumConstant.GetType().GetField(enumConstant.ToString())
        If fi Is Nothing Then
            Return ""
        End If

        Dim aattrs As DescriptionAttribute() = DirectCast(fi.GetCustomAttributes(GetType(DescriptionAttribute), False), DescriptionAttribute())

        If aattrs.Length > 0 Then
            Return aattrs(0).Description
        Else
            Return enumConstant.ToString()
        End If
    End Function

    ''' <summary>
    ''' Returns -1 when no field matches, the EnumOrder value when set, otherwise the numeric value,
    ''' so a value of 3 without the attribute sorts as 3 alongside explicit orders.
    ''' </summary>
    Public Function GetEnumOrder(enumConstant As [Enum]) As Integer
        Dim fi As FieldInfo = enumConstant.GetType().GetField(enumConstant.ToString())
        If fi Is Nothing Then
            Return -1
        End If

        Dim aattrs As EnumOrderAttribute() = DirectCast(fi.GetCustomAttributes(GetType(EnumOrderAttribute), False), EnumOrderAttribute())

        If aattrs.Length > 0 Then
            Return aattrs(0).Order
        Else
            ' Convert.ToInt32 throws OverflowException for underlying values outside the Int32
            ' range.
            Return Convert.ToInt32(enumConstant)
        End If
    End Function

    <AttributeUsage(AttributeTargets.Field, AllowMultiple:=False)>
    Public Class EnumOrderAttribute
        Inherits Attribute
        ''' <summary>
        ''' Defaults to 0 when the attribute is applied without setting Order.
        ''' </summary>
        Public Property Order As Integer
    End Class

    <AttributeUsage(AttributeTargets.Field, AllowMultiple:=False)>
    Public Class EnumValueTypeAttribute
        Inherits Attribute
        Public Sub New()
        End Sub

        Public Sub New(t As Type)
            ValueType = t
        End Sub

        Public Property ValueType As Type
    End Class

    Public Function EnumDescription(value As [Enum]) As String

        Return GetEnumDescription(value)
    End Function

    ''' <summary>
    ''' Generic method can be called as follows:
    ''' Dim ann As AnnotationA = GetStringValueAttribute(Of AnnotationA)(Test.ValueA)
    ''' 
    ''' where AnnotationA is just a class that extends System.Attribute "Public Class AnnotationA : Inherits System.Attribute"
    ''' </summary>
    Public Function FirstAttribute(Of T As Attribute)(value As [Enum]) As T

        Return GetFirstAttribute(Of T)(value)
    End Function

    ''' <summary>
    ''' Returns Nothing both when no field matches and when the field has no EnumValueTypeAttribute.
    ''' </summary>
    Public Function GetEnumValueType(enumConstant As [Enum]) As Type
        Dim fi As FieldInfo = enumConstant.GetType().GetField(enumConstant.ToString())
        If fi Is Nothing Then
            Return Nothing
        End If

        Dim aattrs As EnumValueTypeAttribute() = DirectCast(fi.GetCustomAttributes(GetType(EnumValueTypeAttribute), False), EnumValueTypeAttribute())

        If aattrs.Length > 0 Then
            Return aattrs(0).ValueType
        Else
            Return Nothing
        End If
    End Function

    Public Function EnumValueType(value As [Enum]) As Type

        Return GetEnumValueType(value)
    End Function

End Module
