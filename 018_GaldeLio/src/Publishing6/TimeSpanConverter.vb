Imports System.Globalization
Imports System.Windows.Data

Namespace Publishing6
''' <summary>Converts a <see cref="TimeSpan" /> to or from a <see cref="String" /></summary>
''' <remarks></remarks>
<ValueConversion(GetType(TimeSpan), GetType(String))>
Public NotInheritable Class TimeSpanConverter
    Implements IValueConverter

    ''' <summary>Converts a <see Cref="TimeSpan"></see> to a trimmed String.</summary>
    ''' <param name="value">the <see cref="TimeSpan" /> value To Convert.</param>
    ''' <param name="parameter">A <see cref="TrimTimeParts"> enum to spesify which parts to leave off the humman redable string. /> </see></param>
    ''' <returns>Returns a String that is the value truncated.</returns>
    Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
        ' Nothing passes through, and values that are not TimeSpan show their ToString text
        ' untrimmed.
        If value Is Nothing Then
            Return Nothing
        ElseIf TypeOf (value) Is TimeSpan Then
            Dim ts As TimeSpan = CType(value, TimeSpan)
            ' A parameter that is not a TrimTimeParts, such as a XAML string, falls back to
            ' LMinsSecs.
            Dim TrimPart As TrimTimeParts = CInt(If(TypeOf (parameter) Is TrimTimeParts, parameter, TrimTimeParts.LMinsSecs))
            Return TrimmedTime(ts, TrimPart)
        Else
            Return value.ToString()
        End If
    End Function

    ''' <summary>Converts a Trimmed String to a <see Cref="TimeSpan"></see></summary>
    ''' <param name="value">must be a string that can be converted To a TimeSpan via <see cref="TimeSpan.Parse" /></param>
    ''' <returns>Returns the parsed String value as a <see cref="TimeSpan" /> or throws an exception.</returns>
    ''' <exception cref="Exception">The String value can Not be converted To a TimeSpan.</exception>
    Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
        ' With the default LMinsSecs parts, a two-part string such as "1:30" is read as 1 minute 30 seconds.
        ' Parse failures, and values that are not strings, are rethrown to the caller.
        Try
            Dim TrimPart As TrimTimeParts = CInt(If(TypeOf (parameter) Is TrimTimeParts, parameter, TrimTimeParts.LMinsSecs))
            Return ParseTrimmedTime(DirectCast(value, String), TrimPart)
        Catch ex As Exception
            Throw
        End Try
    End Function
End Class
End Namespace
