''' <summary>
''' Reads attributes placed on enum constants through reflection: each lookup finds the field named
''' by the constant's ToString text, then takes the first matching attribute declared on it.
''' GetEnumDescription and GetEnumOrder give a caption and a sort key, falling back to the
''' constant's name and its numeric value. EnumComboItem computes both once when it is built, so a
''' list of items can show captions and sort by order. The short-named functions only forward to the
''' Get-prefixed ones.
''' </summary>
Public Module EnumFunctions

    ''' <summary>
    ''' GetEnumOrder uses this in place of the numeric value as the sort key, at most one per field.
    ''' </summary>
    <AttributeUsage(AttributeTargets.Field, AllowMultiple:=False)>
    Public Class EnumOrderAttribute
        Inherits Attribute
        Public Property Order As Integer
    End Class

    <AttributeUsage(AttributeTargets.Field, AllowMultiple:=False)>
    Public Class EnumValueTypeAttribute
        Inherits Attribute
        Public Property ValueType As Type
        ''' <summary>
        ''' Without a type, ValueType stays Nothing, and GetEnumValueType returns that just as if no
        ''' attribute were there.
        ''' </summary>
        Sub New()

        End Sub
        Sub New(t As Type)
            ValueType = t
        End Sub
    End Class

    Public Function GetFirstAttribute(Of T As Attribute)(enumConstant As [Enum]) As T

        ' A value with no single named constant, such as an undefined number, makes ToString give
        ' digits, so GetField finds no field and Nothing is returned.
        Dim fi = enumConstant.GetType().GetField(enumConstant.ToString())
        If fi Is Nothing Then
            Return Nothing
        End If
        Dim attributeType = GetType(T)
        ' Inherited attributes are not searched, and only the first element found is used.
        Dim attribs = fi.GetCustomAttributes(GetType(T), False)
        If attribs.Length > 0 Then
            Return CType(attribs(0), T)
        End If

        Return Nothing
    End Function

    Public Function GetEnumDescription(ByVal enumConstant As [Enum]) As String

        Dim fi = enumConstant.GetType().GetField(enumConstant.ToString())
        If fi Is Nothing Then
            Return ""
        End If
        Dim attributes() = fi.GetCustomAttributes(GetType(System.ComponentModel.DescriptionAttribute), False)

        If attributes.Length > 0 Then
            Dim dnAtt = CType(attributes(0), System.ComponentModel.DescriptionAttribute)
            Return dnAtt.Description
        End If

        ' Without a Description the name becomes the caption: HardwareReturnCodeEnum.OK gives
        ' "OK", while DeviceNotAvailable gives "Device Not Available".
        Return enumConstant.ToString()
    End Function

    Public Function GetEnumOrder(enumConstant As [Enum]) As Integer
        Dim fi = enumConstant.GetType().GetField(enumConstant.ToString())
        ' -1 is returned for a value that has no named constant.
        If fi Is Nothing Then
            Return -1
        End If
        Dim attributes() = fi.GetCustomAttributes(GetType(EnumOrderAttribute), False)
        If attributes.Length > 0 Then
            Dim order = CType(attributes(0), EnumOrderAttribute)
            Return order.Order
        End If

        ' Without EnumOrderAttribute the numeric value is the key, so
        ' CheckStringTypeEnum.AlphaNumeric gives 2; an underlying value outside the Integer range
        ' makes Convert.ToInt32 throw.
        Return Convert.ToInt32(enumConstant)
    End Function

    Public Function EnumDescription(value As [Enum]) As String
        Return GetEnumDescription(value)
    End Function

    Public Function FirstAttribute(Of T As Attribute)(value As [Enum]) As T
        Return GetFirstAttribute(Of T)(value)
    End Function

    Public Function GetEnumValueType(enumConstant As [Enum]) As Type
        Dim fi = enumConstant.GetType().GetField(enumConstant.ToString())
        If fi Is Nothing Then
            Return Nothing
        End If
        Dim attributes() = fi.GetCustomAttributes(GetType(EnumValueTypeAttribute), False)
        If attributes.Length > 0 Then
            Dim vtAttr = CType(attributes(0), EnumValueTypeAttribute)
            Return vtAttr.ValueType
        End If
        ' Nothing comes back both when the attribute is absent and when the value has no named
        ' constant.
        Return Nothing
    End Function

    Public Function EnumValueType(value As [Enum]) As Type
        Return GetEnumValueType(value)
    End Function

End Module

''' <summary>
''' Wraps one enum constant for list display: ToString gives the caption, and CompareTo lets List(Of
''' EnumComboItem).Sort order the items by SortOrder.
''' </summary>
Public Class EnumComboItem
    Implements IComparable(Of EnumComboItem)

    Private ReadOnly _Caption As String = ""
    Private ReadOnly _EnumValue As [Enum]
    Private _SortOrder As Integer

    Public ReadOnly Property Caption() As String
        Get
            Return _Caption
        End Get
    End Property

    Public ReadOnly Property EnumValue() As [Enum]
        Get
            Return _EnumValue
        End Get
    End Property

    Public ReadOnly Property SortOrder() As Integer
        Get
            Return _SortOrder
        End Get
    End Property

    Public Sub New(newType As [Enum])
        _EnumValue = newType
        ' Caption and sort order are read once here and do not follow later changes.
        _Caption = GetEnumDescription(EnumValue)
        _SortOrder = GetEnumOrder(EnumValue)
    End Sub

    Public Overrides Function ToString() As String
        Return _Caption
    End Function

    ''' <summary>
    ''' Sorts ascending by SortOrder, and equal orders give 0, so their relative order after a sort
    ''' is not fixed. other must not be Nothing, because its SortOrder is read directly.
    ''' </summary>
    Public Function CompareTo(other As EnumComboItem) As Integer Implements IComparable(Of EnumComboItem).CompareTo
        If other.SortOrder < _SortOrder Then
            Return 1
        End If

        If other.SortOrder > _SortOrder Then
            Return -1
        End If

        Return 0
    End Function

End Class
