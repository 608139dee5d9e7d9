' Truncates a bound value's text to the number of characters given as the converter parameter. It
' is one-way and throws on reverse conversion.
Imports System.Globalization
Imports System.Windows.Data

Friend Class PrefixValueConverter
    Implements IValueConverter

    Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
        ' The value reaches IsNullOrWhiteSpace through implicit conversion to String. Blank text
        ' gives Nothing.
        If String.IsNullOrWhiteSpace(value) Then Return Nothing
        Dim s = value.ToString
        Dim length As Integer
        ' A missing or non-integer parameter leaves the text whole. With a parameter of 3, "Hello"
        ' becomes "Hel", while "Hi" is returned unchanged.
        If parameter IsNot Nothing AndAlso Integer.TryParse(parameter.ToString, length) Then
            If s.Length > length Then
                Return s.Substring(0, length)
            End If
        End If
        Return s
    End Function

    Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
        Throw New NotSupportedException
    End Function
End Class
