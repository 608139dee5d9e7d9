Imports System.Windows
Imports System.Windows.Data
Imports System.Globalization

''' <summary> 
''' Convert a bool value to a double: the ConverterParameter as a double when True, 0 when False. 
''' </summary> 
<ValueConversion(GetType(Boolean), GetType(Double))>
Public Class BoolToDoubleConverter
  Implements IValueConverter

  Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
    Try
      ' The parameter is read only when the value is True. For example, True with "0.5" gives 0.5.
      ' A value or parameter that cannot be converted gives UnsetValue, so the binding uses its
      ' fallback.
      Return If(CBool(value), System.Convert.ToDouble(parameter, CultureInfo.InvariantCulture), 0.0)
    Catch ex As Exception
      Return DependencyProperty.UnsetValue
    End Try
  End Function

  Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
    Return Nothing
  End Function
End Class
