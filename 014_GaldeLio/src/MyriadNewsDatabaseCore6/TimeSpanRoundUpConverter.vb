' Formats a TimeSpan as text by passing it through RoundUpToSecond and then TrimmedTime, with the
' TrimTimeParts parameter (default LMinsSecs). ConvertBack parses text with ParseTrimmedTime.
Imports System.Globalization
Imports System.Windows.Data

Namespace MyriadNewsDatabaseCore6
<ValueConversion(GetType(TimeSpan), GetType(String))>
Public NotInheritable Class TimeSpanRoundUpConverter
    Implements IValueConverter

    Public Function Convert(ByVal value As Object, ByVal targetType As Type, ByVal parameter As Object, ByVal culture As CultureInfo) As Object Implements IValueConverter.Convert

        If TypeOf value Is TimeSpan Then
            Dim t = CType(value, TimeSpan)
            ' Only a real TrimTimeParts value is used as the parameter. A plain string from XAML
            ' falls back to LMinsSecs.
            Dim trimType As TrimTimeParts = If(TypeOf parameter Is TrimTimeParts, CType(parameter, TrimTimeParts), TrimTimeParts.LMinsSecs)

            ' Rounding comes before formatting, so TrimmedTime only ever sees the rounded value.
            t = RoundUpToSecond(t)
            Return TrimmedTime(t, trimType)
        Else
            ' Non-TimeSpan values are shown through their own ToString, and Nothing stays Nothing.
            If value IsNot Nothing Then
                Return value.ToString

            Else : Return Nothing

            End If

        End If

    End Function

    Public Function ConvertBack(ByVal value As Object, ByVal targetType As Type, ByVal parameter As Object, ByVal culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
        Try
            ' The parsed text is not rounded on the way back. With LMinsSecs, a two-part text
            ' such as "01:30" is read as minutes and seconds.
            Dim trimType As TrimTimeParts = If(TypeOf parameter Is TrimTimeParts, CType(parameter, TrimTimeParts), TrimTimeParts.LMinsSecs)
            ' CType throws InvalidCastException for a value that cannot convert to String. That
            ' exception and any parse error reach the binding.
            Return ParseTrimmedTime(CType(value, String), trimType)
        Catch ex As Exception
            ' A bare Throw rethrows the same exception with its original stack trace.
            Throw
        End Try
    End Function

End Class
End Namespace
