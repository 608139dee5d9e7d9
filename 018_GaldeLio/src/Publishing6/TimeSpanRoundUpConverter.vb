Imports System.Globalization
Imports System.Windows.Data

Namespace Publishing6
''' <summary>Converts a TimeSpan to a trimmed round up string.</summary>
''' <remarks></remarks>
<ValueConversion(GetType(TimeSpan), GetType(String))>
Public NotInheritable Class TimeSpanRoundUpConverter
    Implements IValueConverter

    ''' <summary>Converts a <see Cref="TimeSpan"></see> to a trimmed String.</summary>
    ''' <param name="value">a <see cref="TimeSpan"> value To Convert.</see></param>
    ''' <param name="parameter">A <see cref="TrimTimeParts"> enum to spesify which parts to leave off the humman redable string. /> </see></param>
    ''' <returns>Returns a String that is the value truncated.</returns>
    Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
        ' Rounding happens before trimming, so the trimmed text reflects the rounded value.
        If TypeOf (value) Is TimeSpan Then
            Dim ts As TimeSpan = CType(value, TimeSpan)
            ' A parameter that is not a TrimTimeParts, such as a XAML string, falls back to
            ' LMinsSecs.
            Dim TrimPart As TrimTimeParts = CInt(If(TypeOf (parameter) Is TrimTimeParts, parameter, TrimTimeParts.LMinsSecs))
            Return TrimmedTime(RoundUpToSecond(ts), TrimPart)
        ElseIf value IsNot Nothing Then
            Return value.ToString()
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>Converts a Trimmed String to a <see Cref="TimeSpan"></see></summary>
    ''' <param name="value">must be a string that can be converted To a TimeSpan via <see cref="TimeSpan.Parse" /></param>
    ''' <returns>Returns the parsed String value as a <see cref="TimeSpan" /> or throws an exception.</returns>
    ''' <exception cref="Exception">The String value can Not be converted To a TimeSpan.</exception>
    Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
        ' With the minutes-seconds format, "1:30" parses as 1 minute 30 seconds, and the earlier
        ' rounding is not undone. Parse failures and values that are not strings are rethrown.
        Try
            Dim TrimPart As TrimTimeParts = CInt(If(TypeOf (parameter) Is TrimTimeParts, parameter, TrimTimeParts.LMinsSecs))
            Return ParseTrimmedTime(DirectCast(value, String), TrimPart)
        Catch ex As Exception
            Throw
        End Try
    End Function
End Class
End Namespace
