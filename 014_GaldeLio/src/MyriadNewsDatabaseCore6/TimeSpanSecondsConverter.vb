' Exposes a TimeSpan as a plain number of seconds, for numeric controls, and turns a number back
' into a TimeSpan.
Imports System.Globalization
Imports System.Windows.Data

Namespace MyriadNewsDatabaseCore6
<ValueConversion(GetType(TimeSpan), GetType(Single))>
Public NotInheritable Class TimeSpanSecondsConverter
    Implements IValueConverter

    Public Function Convert(ByVal value As Object, ByVal targetType As Type, ByVal parameter As Object, ByVal culture As CultureInfo) As Object Implements IValueConverter.Convert
        If TypeOf value Is TimeSpan Then
            Dim t = CType(value, TimeSpan)

            ' TotalSeconds is a Double, so 1 min 30.5 s gives 90.5.
            Return t.TotalSeconds
        Else
            ' Non-TimeSpan values go through CSng, so Nothing becomes 0 and text that is not a
            ' number throws InvalidCastException.
            Return CSng(value)
        End If
    End Function

    Public Function ConvertBack(ByVal value As Object, ByVal targetType As Type, ByVal parameter As Object, ByVal culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
        Try
            ' The value is narrowed to Single first, so 90.5 gives 00:01:30.5, but very large or
            ' finely fractional counts lose precision. Conversion errors are rethrown unchanged.
            Return TimeSpan.FromSeconds(CSng(value))
        Catch ex As Exception
            Throw
        End Try
    End Function

End Class
End Namespace
