Imports System.Globalization
Imports System.Windows.Data

Namespace MyriadNewsDatabaseCore6
<ValueConversion(GetType(TimeSpan), GetType(String))>
Public NotInheritable Class TimeSpanConverter
    Implements IValueConverter

    Public Function Convert(ByVal value As Object, ByVal targetType As Type, ByVal parameter As Object, ByVal culture As CultureInfo) As Object Implements IValueConverter.Convert
        If value Is Nothing Then Return Nothing

        If TypeOf value Is TimeSpan Then
            Dim t = CType(value, TimeSpan)

            ' Any parameter that is not a TrimTimeParts falls back to LMinsSecs.
            Dim trimType As TrimTimeParts = If(TypeOf parameter Is TrimTimeParts, CType(parameter, TrimTimeParts), TrimTimeParts.LMinsSecs)

            Return TrimmedTime(t, trimType)
        Else
            ' Values that are not TimeSpans are shown with their own ToString.
            Return value.ToString
        End If
    End Function

    Public Function ConvertBack(ByVal value As Object, ByVal targetType As Type, ByVal parameter As Object, ByVal culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
        Try
            ' Parsing uses the current culture. Bad text or Nothing throws and is rethrown
            ' unchanged, so the binding sees the parse exception. With LMinsSecs, a two-part
            ' text such as "01:30" is read as minutes and seconds.
            Dim trimType As TrimTimeParts = If(TypeOf parameter Is TrimTimeParts, CType(parameter, TrimTimeParts), TrimTimeParts.LMinsSecs)
            Return ParseTrimmedTime(CType(value, String), trimType)
        Catch ex As Exception
            Throw
        End Try
    End Function

End Class
End Namespace
