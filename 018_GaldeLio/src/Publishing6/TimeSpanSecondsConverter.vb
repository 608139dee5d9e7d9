Imports System.Globalization
Imports System.Windows.Data

Namespace Publishing6
''' <summary>Converts a <see cref="TimeSpan" /> to or from a <see cref="Single" /> of seconds.</summary>
''' <remarks></remarks>
<ValueConversion(GetType(TimeSpan), GetType(Single))>
Public NotInheritable Class TimeSpanSecondsConverter
    Implements IValueConverter

    ''' <summary> Converts a <see cref="TimeSpan" /> to the number of seconds as a <see cref="Single" />.</summary>
    ''' <param name="value">the <see cref="TimeSpan" /> value To Convert.</param>
    ''' <returns>Returns a <see cref="Single" /> that is the value truncated.</returns>
    Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
        ' TotalSeconds keeps fractions, so 1 minute 30.5 seconds gives 90.5.
        If TypeOf (value) Is TimeSpan Then
            Dim ts As TimeSpan = CType(value, TimeSpan)
            Return ts.TotalSeconds
        End If
        ' Other values go through CType to Single; Nothing becomes 0, and non-numeric strings
        ' throw.
        Return CType(value, Single)
    End Function

    ''' <summary>Converts a <see cref="Single" /> of seconds  to a <see cref="TimeSpan" />.</summary>
    ''' <param name="value">converted to a TimeSpan via <see cref="TimeSpan.FromSeconds" /></param>
    ''' <returns>Returns the parsed Single as a <see cref="TimeSpan" /> or throws an exception.</returns>
    ''' <exception cref="Exception">The String value can Not be converted To a TimeSpan.</exception>
    Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
        ' Nothing converts to 0 and gives a zero TimeSpan. Cast failures are rethrown to the
        ' caller.
        Try
            Return TimeSpan.FromSeconds(CType(value, Single))
        Catch ex As Exception
            Throw
        End Try
    End Function
End Class
End Namespace
