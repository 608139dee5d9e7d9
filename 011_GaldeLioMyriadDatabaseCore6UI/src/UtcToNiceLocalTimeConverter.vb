Imports System.Globalization
Imports System.Windows.Data

''' <summary>
''' Converts a UTC Date/Time to the local time of day alone, in the short time pattern (the
''' partner of UtcToNiceLocalDateConverter, for grids that show the date in a group header).
''' </summary>
<ValueConversion(GetType(DateTime), GetType(String))>
Public Class UtcToNiceLocalTimeConverter
    Implements IValueConverter

    Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
        If Not TypeOf value Is DateTime Then Return Nothing
        Return CType(value, DateTime).ToLocalTime().ToShortTimeString()
    End Function

    Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
        Return Binding.DoNothing
    End Function
End Class
