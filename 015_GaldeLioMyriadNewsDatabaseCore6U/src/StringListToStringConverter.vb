Public Class StringListToStringConverter
  Implements Windows.Data.IValueConverter

  ''' <summary>
  ''' The converter parameter is the delimiter. A missing or empty list shows as "".
  ''' </summary>
  Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As Globalization.CultureInfo) As Object Implements Windows.Data.IValueConverter.Convert

    Dim oList As List(Of String) = TryCast(value, List(Of String))

    If oList Is Nothing OrElse oList.Count = 0 Then
      Return ""
    End If

    Return Join(oList.ToArray, parameter)

  End Function

  ''' <summary>
  ''' Splits on the same delimiter, so "a,b" with "," gives {"a", "b"}. Nothing gives an empty list.
  ''' </summary>
  Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As Globalization.CultureInfo) As Object Implements Windows.Data.IValueConverter.ConvertBack

    If value Is Nothing OrElse value.ToString = "" Then Return New List(Of String)

    Return Split(value.ToString, parameter).ToList

  End Function

End Class
