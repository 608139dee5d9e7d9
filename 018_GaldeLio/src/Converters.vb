Imports System.Globalization
Imports System.Windows
Imports System.Windows.Data

''' <summary>
''' Negate the number specified.
''' </summary>
Public Class NegateIntegerConverter
  Implements IValueConverter
  Public Function Convert(value As Object, targetType As System.Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
    Dim negatedValue As Integer

    Try
      ' CInt accepts numeric strings and rounds to even, so 2.5 gives -2. Integer.MinValue
      ' overflows when negated. That overflow and any non-numeric input both produce 0.
      negatedValue = -CInt(value)
    Catch ex As Exception
      negatedValue = 0
    End Try

    Return negatedValue
  End Function

  Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
    Dim backValue As Integer
    Try
      ' Negation is its own inverse, so ConvertBack applies the same rule as Convert.
      backValue = -CInt(value)
    Catch ex As Exception
      backValue = 0
    End Try

    Return backValue
  End Function
End Class


#Region "Unrequired converters"
''' <summary>
''' Returns whether a number has a non-zero value.
''' </summary>
Public Class NumberHasValueConverter
  Implements IValueConverter
  ''' <summary>
  ''' If value is a number, return True when it is non-zero and False when it is zero. Otherwise, return DependencyProperty.UnsetValue
  ''' </summary>
  ''' <param name="value"></param>
  ''' <param name="targetType"></param>
  ''' <param name="parameter"></param>
  ''' <param name="culture"></param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Function Convert(ByVal value As Object, ByVal targetType As System.Type, ByVal parameter As Object, ByVal culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.Convert

    ' IsNumeric also accepts strings that parse as numbers, such as "3".
    If Not IsNumeric(value) Then
      Return DependencyProperty.UnsetValue
    Else
      ' Any non-zero fraction counts, so 0.001 gives True.
      Return CDbl(value) <> 0.0
    End If

  End Function

  ''' <summary>
  ''' Not required
  ''' </summary>
  ''' <param name="value"></param>
  ''' <param name="targetType"></param>
  ''' <param name="parameter"></param>
  ''' <param name="culture"></param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Function ConvertBack(ByVal value As Object, ByVal targetType As System.Type, ByVal parameter As Object, ByVal culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.ConvertBack
    Throw New NotImplementedException()
  End Function

End Class

''' <summary>
''' Returns True if the value specified is a number that equals the converter parameter when converting forwards.
''' Returns DependencyProperty.UnsetValue if the value or the converter parameter is not a number.
''' </summary>
''' <remarks></remarks>
Public Class NumberEqualsValueConverter
  Implements IValueConverter

  Public Function Convert(ByVal value As Object, ByVal targetType As System.Type, ByVal parameter As Object, ByVal culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.Convert
    'Return true if value is a number and equals the specific number provided as the ConverterParameter
    'If value is not a number, return DependencyProperty.UnsetValue

    If Not IsNumeric(parameter) Then Return DependencyProperty.UnsetValue

    ' The parameter is checked before the value, so a non-numeric parameter gives UnsetValue
    ' whatever the value is.
    Dim paramValue As Double = CDbl(parameter)

    If Not IsNumeric(value) Then
      Return DependencyProperty.UnsetValue
    Else
      ' The comparison is exact Double equality. For example, value 2 with parameter "2" gives
      ' True, but 2.0000001 gives False.
      Return CDbl(value).Equals(paramValue)
    End If

  End Function

  Public Function ConvertBack(ByVal value As Object, ByVal targetType As System.Type, ByVal parameter As Object, ByVal culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.ConvertBack
    'Return the ConverterParameter if the value is true, or 0 if not
    Return If(value.Equals(True), parameter, 0)
  End Function

End Class

''' <summary>
''' Passes True when the bound object is Nothing.
''' </summary>
''' <remarks></remarks>
Public Class ObjectIsNothingConverter
  Implements IValueConverter
  ''' <summary>
  ''' Return True if value is Nothing, else return False
  ''' </summary>
  ''' <param name="value"></param>
  ''' <param name="targetType"></param>
  ''' <param name="parameter"></param>
  ''' <param name="culture"></param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Function Convert(ByVal value As Object, ByVal targetType As System.Type, ByVal parameter As Object, ByVal culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.Convert
    Return value Is Nothing
  End Function

  ''' <summary>
  ''' Not required
  ''' </summary>
  ''' <param name="value"></param>
  ''' <param name="targetType"></param>
  ''' <param name="parameter"></param>
  ''' <param name="culture"></param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Function ConvertBack(ByVal value As Object, ByVal targetType As System.Type, ByVal parameter As Object, ByVal culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.ConvertBack
    Throw New NotImplementedException()
  End Function

End Class
#End Region

#Region "Localisation time converters"

''' <summary>
''' Forces the display of a date/time to a local time.
''' </summary>
Public Class UtcToLocalDateTimeConverter
  Implements IValueConverter

  Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
    If value Is Nothing Then
      Return Nothing
    Else
      Try
        ' The value goes through ToString and a culture-dependent Parse, and the result is treated
        ' as UTC whatever its original kind. For example, 10:00 is shown as 12:00 in a UTC+2 zone.
        Return DateTime.SpecifyKind(DateTime.Parse(value.ToString()), DateTimeKind.Utc).ToLocalTime
      Catch ex As Exception
        Return DependencyProperty.UnsetValue
      End Try
    End If
  End Function

  Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
    If value Is Nothing Then
      Return Nothing
    Else
      Try
        ' This is the reverse: the parsed time is taken as local. For example, 12:00 in UTC+2 is
        ' returned as 10:00.
        Return DateTime.SpecifyKind(DateTime.Parse(value.ToString()), DateTimeKind.Local).ToUniversalTime
      Catch ex As Exception
        Return DependencyProperty.UnsetValue
      End Try
    End If
  End Function
End Class
#End Region
