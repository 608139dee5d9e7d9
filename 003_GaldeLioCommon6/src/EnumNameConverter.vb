''' <summary>
''' Writes an enum as StringEnumConverter does, but by EnumName: where members share a value, the
''' first member declared with it, and no zero-valued member among a combination's flags. Reading is
''' StringEnumConverter's, which takes any of the names.
''' </summary>
Public Class EnumNameConverter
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
