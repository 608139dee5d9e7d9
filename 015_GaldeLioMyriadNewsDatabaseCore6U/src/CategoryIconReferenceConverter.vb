''' <summary>
''' Turns a bound value into an icon: the value's string form is looked up as a key in
''' NewsCategoryIcons.Icons and that entry's Icon is returned, with Nothing for a null value or an
''' unknown key. ConvertBack always returns DependencyProperty.UnsetValue, so nothing flows back to
''' the source.
''' </summary>
Public Class CategoryIconReferenceConverter
  Implements Windows.Data.IValueConverter

  Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As Globalization.CultureInfo) As Object Implements Windows.Data.IValueConverter.Convert

    If value Is Nothing Then Return Nothing

    Dim vReturnValue As Object
    Dim sKey As String = value.ToString

    If NewsCategoryIcons.Icons.ContainsKey(sKey) Then
      vReturnValue = NewsCategoryIcons.Icons(sKey).Icon
    Else
      vReturnValue = Nothing
    End If

    Return vReturnValue

  End Function

  Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As Globalization.CultureInfo) As Object Implements Windows.Data.IValueConverter.ConvertBack

    Return Windows.DependencyProperty.UnsetValue

  End Function

End Class
