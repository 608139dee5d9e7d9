''' <summary>
''' Writes an enum as StringEnumConverter does, but by EnumName: where members share a value, the
''' first member declared with it, and no zero-valued member among a combination's flags. Reading is
''' StringEnumConverter's, which takes any of the names.
''' </summary>
Public Class EnumNameJsonConverter
  Inherits Newtonsoft.Json.Converters.StringEnumConverter

  Public Overrides Sub WriteJson(writer As Newtonsoft.Json.JsonWriter, value As Object, serializer As Newtonsoft.Json.JsonSerializer)
    Dim name As String = If(TypeOf value Is [Enum], DirectCast(value, [Enum]).EnumName, "")
    If name = "" OrElse Char.IsDigit(name(0)) OrElse name(0) = "-"c Then
      MyBase.WriteJson(writer, value, serializer)
    Else
      writer.WriteValue(name)
    End If
  End Sub

End Class

''' <summary>
''' An enum's TypeConverter that names a value by EnumName, the first member declared with it. WPF
''' shows a bound enum value through its type's converter, so an enum that gives one value several
''' names takes this one. Reading text is EnumConverter's, which takes any of the names.
''' </summary>
Public Class EnumNameTypeConverter
  Inherits System.ComponentModel.EnumConverter

  Public Sub New(type As Type)
    MyBase.New(type)
  End Sub

  Public Overrides Function ConvertTo(context As System.ComponentModel.ITypeDescriptorContext, culture As Globalization.CultureInfo, value As Object, destinationType As Type) As Object
    If destinationType Is GetType(String) AndAlso TypeOf value Is [Enum] Then Return DirectCast(value, [Enum]).EnumName
    Return MyBase.ConvertTo(context, culture, value, destinationType)
  End Function

End Class
