' Shows a DateTime as local time in the form short time, a comma, then the current culture's long
' date pattern with full month names shortened to abbreviations. An abbreviated weekday is added
' when the pattern has none. Errors give an empty string.
Imports System.Globalization
Imports System.Windows.Data

Namespace MyriadNewsDatabaseCore6
<ValueConversion(GetType(TimeSpan), GetType(String))>
Public Class UtcToNiceLocalDateTimeConverter
    Implements IValueConverter

    Public Function Convert(ByVal value As Object, ByVal targetType As Type, ByVal parameter As Object, ByVal culture As CultureInfo) As Object Implements IValueConverter.Convert
        If value Is Nothing Then Return Nothing

        Dim [Short] = False
        If parameter IsNot Nothing Then
            If parameter.ToString.Equals("short", StringComparison.InvariantCultureIgnoreCase) Then [Short] = True
        End If

        Try


            ' A value that is not a DateTime throws here and is caught below. ToLocalTime leaves
            ' Local values as they are and treats Unspecified values as UTC.
            Dim d As DateTime = DirectCast(value, DateTime).ToLocalTime
            ' The current culture's pattern is used, not the culture parameter.
            Dim ltd = CultureInfo.CurrentCulture.DateTimeFormat.LongDatePattern
            ' For en-US, "dddd, MMMM d, yyyy" becomes "dddd, MMM d, yyyy".
            ltd = ltd.Replace("MMMM", "MMM")

            ' "dddd" also contains "ddd", so en-US already shows a weekday. en-GB's "dd MMMM yyyy"
            ' contains no "ddd", so the abbreviated day name is added in front.
            If ltd.Contains("ddd") Then
                Return d.ToShortTimeString + ", " + d.ToString(ltd)
            Else
                Return d.ToShortTimeString + ", " + d.ToString("ddd") + " " + d.ToString(ltd)
            End If

        Catch ex As Exception

            ' Any failure, including a wrong value type, shows as empty text rather than a binding
            ' error.
            Return ""
        End Try
    End Function

    Public Function ConvertBack(ByVal value As Object, ByVal targetType As Type, ByVal parameter As Object, ByVal culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
        ' Binding.DoNothing leaves the source value untouched.
        Return Binding.DoNothing
    End Function

End Class
End Namespace
