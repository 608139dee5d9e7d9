Imports System.Globalization
Imports System.Windows.Data

Namespace Converters
    ''' <summary>
    ''' Converts a UTC Date/Time to the local date alone: the long date pattern with the month
    ''' abbreviated when the parameter is "Long", else the short date pattern.
    ''' </summary>
    <ValueConversion(GetType(DateTime), GetType(String))>
    Public Class UtcToNiceLocalDateConverter
        Implements IValueConverter

        Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
            If value Is Nothing Then Return Nothing
            Dim [Long] As Boolean = parameter IsNot Nothing AndAlso parameter.ToString().Equals("long", StringComparison.InvariantCultureIgnoreCase)
            Try
                Dim dated As DateTime = CType(value, DateTime).ToLocalTime()
                If [Long] Then Return dated.ToString(CultureInfo.CurrentCulture.DateTimeFormat.LongDatePattern.Replace("MMMM", "MMM"))
                Return dated.ToShortDateString()
            Catch ex As Exception
                Return ""
            End Try
        End Function

        Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
            Return Binding.DoNothing
        End Function
    End Class
End Namespace
