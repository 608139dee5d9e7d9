Imports System.ComponentModel

Public Module EnumFunctions
  ''' <summary>
  ''' Obtains the first attribute of the specified type on the enumeration member or Nothing on failure
  ''' </summary>
  ''' <param name="enumConstant">The enumeration constant (Eg A.GetType)</param>
  ''' <returns>The attribute or Nothing</returns>
  Public Function GetFirstAttribute(Of T As Attribute)(enumConstant As [Enum]) As T
    ' ToString names a member only for a defined value. An undefined number or a combination of
    ' flags gives text that matches no field, so GetField returns Nothing. A Nothing argument
    ' throws on GetType.
    Dim fi As Reflection.FieldInfo = enumConstant.GetType().GetField(EnumName(enumConstant))

    If fi Is Nothing Then
      Return Nothing
    Else
      Dim typ As Type = GetType(T)
      ' The returned array is typed by the requested attribute, so the cast holds, and an absent
      ' attribute gives an empty array.
      Dim attr As T() = DirectCast(fi.GetCustomAttributes(GetType(T), False), T())
      If attr.Length > 0 Then
        Return attr(0)
      Else
        Return Nothing
      End If
    End If
  End Function

  ''' <summary>
  ''' Obtains the Description enumeration member value or empty string on failure
  ''' </summary>
  ''' <param name="enumConstant">The enumeration text value</param>
  ''' <returns>The Description enumeration member value, the member name if no description is set, or empty string on failure</returns>
  ''' <remarks>May be inefficient due to extensive reflection</remarks>
  Public Function GetEnumDescription(enumConstant As [Enum]) As String
    ' Only a value that matches no member returns an empty string. A member without a
    ' Description returns its own name.
    Dim fi As Reflection.FieldInfo = enumConstant.GetType().GetField(EnumName(enumConstant))

    If fi Is Nothing Then
      Return ""
    Else
      Dim attr As DescriptionAttribute() = DirectCast(fi.GetCustomAttributes( _
        GetType(DescriptionAttribute), False), DescriptionAttribute())
      If attr.Length > 0 Then
        Return attr(0).Description
      Else
        Return EnumName(enumConstant)
      End If
    End If
  End Function

  ''' <summary>
  ''' AllowMultiple False leaves at most one per member, which is why only attr(0) is read.
  ''' </summary>
  <AttributeUsage(AttributeTargets.Field, AllowMultiple:=False)> _
  Public Class EnumOrderAttribute
    Inherits Attribute
    Public Property Order As Integer
  End Class

  ''' <summary>
  ''' Obtains the Order enumeration member value or the numeric value if not set on real enums, or
  ''' -1 on failure
  ''' </summary>
  ''' <param name="enumConstant">The enumeration constant (Eg A.GetType)</param>
  ''' <returns>The Order enumeration member value, the numeric value or -1 on failure</returns>
  Public Function GetEnumOrder(enumConstant As [Enum]) As Integer
    ' A member ordered or valued -1, such as DatabaseTypeEnum.Any, returns the same -1 as
    ' failure.
    Dim fi As Reflection.FieldInfo = enumConstant.GetType().GetField(EnumName(enumConstant))

    If fi Is Nothing Then
      Return -1
    Else
      Dim attr As EnumOrderAttribute() = DirectCast(fi.GetCustomAttributes( _
                                                    GetType(EnumOrderAttribute), False), EnumOrderAttribute())
      If attr.Length > 0 Then
        Return attr(0).Order
      Else
        ' The underlying numeric value is used, e.g. MyriadDB5 gives 25. A Long or unsigned
        ' value beyond Int32 range throws OverflowException.
        Return Convert.ToInt32(enumConstant)
      End If
    End If
  End Function

  ''' <summary>
  ''' The name of the first member declared with the value; for a combination of flags, the first
  ''' names of its flags as ToString joins them; else ToString's text. Where members share a value,
  ''' ToString and [Enum].GetName may give any of their names.
  ''' </summary>
  <System.Runtime.CompilerServices.Extension()> _
  Public Function EnumName(ByVal value As [Enum]) As String
    Dim fields = value.GetType().GetFields(Reflection.BindingFlags.Public Or Reflection.BindingFlags.Static)
    For Each fi As Reflection.FieldInfo In fields
      If value.Equals(fi.GetValue(Nothing)) Then Return fi.Name
    Next
    If value.GetType().IsDefined(GetType(FlagsAttribute), False) Then
      Dim rest As Long = Convert.ToInt64(value)
      Dim names As New List(Of String)
      For Each fi As Reflection.FieldInfo In fields.OrderByDescending(Function(f) Convert.ToInt64(f.GetValue(Nothing)))
        Dim bits As Long = Convert.ToInt64(fi.GetValue(Nothing))
        If bits <> 0 AndAlso (rest And bits) = bits Then
          names.Insert(0, fi.Name)
          rest = rest And Not bits
        End If
      Next
      If rest = 0 Then Return String.Join(", ", names)
    End If
    Return value.ToString()
  End Function

  ''' <summary>
  ''' Extends the Enum class to obtain the Description text from the Description attribute
  ''' </summary>
  ''' <param name="value">Enum eg StarValue.GetEnumDescription</param>
  ''' <remarks>Calls GetEnumDescription using 'me' as the parameter</remarks>
  <System.Runtime.CompilerServices.Extension()> _
  Public Function EnumDescription(ByVal value As [Enum]) As String
    Return GetEnumDescription(value)
  End Function

  ''' <summary>
  ''' Obtains the first attribute of the specified type
  ''' </summary>
  ''' <typeparam name="T">The required enumeration attribute type</typeparam>
  ''' <param name="value">The enum member</param>
  ''' <returns>The attribute or Nothing on failure</returns>
  <System.Runtime.CompilerServices.Extension()> _
  Public Function FirstAttribute(Of T As System.Attribute)(ByVal value As [Enum]) As T
    Return GetFirstAttribute(Of T)(value)
  End Function
  Public Function GetEnumValueType(enumConstant As [Enum]) As Type
    Dim fi As Reflection.FieldInfo = enumConstant.GetType().GetField(EnumName(enumConstant))

    If fi Is Nothing Then
      Return Nothing
    Else
      Dim attr As EnumValueTypeAttribute() = DirectCast(fi.GetCustomAttributes( _
                                                    GetType(EnumValueTypeAttribute), False), EnumValueTypeAttribute())
      If attr.Length > 0 Then
        Return attr(0).ValueType
      Else
        Return Nothing
      End If
    End If
  End Function

  <AttributeUsage(AttributeTargets.Field, AllowMultiple:=False)> _
  Public Class EnumValueTypeAttribute
    Inherits Attribute
    ''' <summary>
    ''' Leaves ValueType Nothing, which is the same result GetEnumValueType gives for a member
    ''' without the attribute.
    ''' </summary>
    Public Sub New()
      MyBase.New()
    End Sub

    Public Sub New(t As Type)
      MyBase.New()
      Me.ValueType = t
    End Sub

    Public Property ValueType As Type
  End Class

  ''' <summary>
  ''' Extends the Enum class to obtain the value type from the EnumValueType attribute
  ''' </summary>
  ''' <param name="value">The enum member</param>
  ''' <remarks>Calls GetEnumValueType using 'me' as the parameter</remarks>
  <System.Runtime.CompilerServices.Extension()> _
  Public Function EnumValueType(ByVal value As [Enum]) As Type
    Return GetEnumValueType(value)
  End Function

  ''' <summary>
  ''' Each member's number with its Description (or name); empty for a type that is no enum.
  ''' </summary>
  Public Function EnumToKeyValuePairs(enumType As Type) As List(Of KeyValuePair(Of Integer, String))
    Return ModGeneral.EnumToKeyValuePairs(enumType)
  End Function

  ''' <summary>
  ''' One EnumComboItem for each value of an enum type, in value order, for lists that would
  ''' otherwise show a value once for each of its names.
  ''' </summary>
  Public Function EnumComboItems(enumType As Type) As List(Of EnumComboItem)
    Return [Enum].GetValues(enumType).Cast(Of [Enum]).Distinct.Select(Function(v) New EnumComboItem(v)).ToList
  End Function
End Module

''' <summary>
''' The combo item class - used in combo populations for Enum types - displays the description and contains the enum
''' </summary>
Public Class EnumComboItem
  Implements IComparable(Of EnumComboItem)

  Private ReadOnly _Caption As String = ""
  Public ReadOnly Property Caption As String
    Get
      Return _Caption
    End Get
  End Property

  Private ReadOnly _EnumValue As [Enum]
  Public ReadOnly Property EnumValue As [Enum]
    Get
      Return _EnumValue
    End Get
  End Property

  Private _SortOrder As Integer
  Public ReadOnly Property SortOrder As Integer
    Get
      Return _SortOrder
    End Get
  End Property

  ''' <summary>
  ''' Instantiates the object
  ''' </summary>
  ''' <param name="newType">The enum value including description to be stored</param>
  Public Sub New(newType As [Enum])
    ' Caption and sort order are read once here and never change afterwards.
    _EnumValue = newType
    _Caption = GetEnumDescription(Me.EnumValue)
    _SortOrder = GetEnumOrder(Me.EnumValue)
  End Sub

  ''' <summary>
  ''' Outputs the description for the enum to display in the ComboBox
  ''' </summary>
  Public Overrides Function ToString() As String
    Return _Caption
  End Function

  ''' <summary>
  ''' Compares two EnumComboItem items for sorting
  ''' </summary>
  ''' <param name="other">Another EnumComboItem object</param>
  ''' <returns>1 if other is lower sort order than this one, -1 if other is higher sort order than this one,
  ''' or 0 if both EnumComboItem items have the same sort order</returns>
  Public Function CompareTo(other As EnumComboItem) As Integer Implements IComparable(Of EnumComboItem).CompareTo
    ' Equal orders return 0, and List.Sort is not stable, so such items may appear in any order.
    ' A Nothing other throws.
    If other.SortOrder < Me.SortOrder Then
      Return 1
    ElseIf other.SortOrder > Me.SortOrder Then
      Return -1
    Else
      Return 0
    End If
  End Function

End Class
