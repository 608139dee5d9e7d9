' Shows a UTC timestamp in local time and converts edits back to UTC, parsing the value's text in
' each direction.
Imports System.Globalization
Imports System.Windows.Data

Public Class UtcToLocalDateTimeConverter
    Implements IValueConverter

    Public Function Convert(value As Object, _
                            targetType As System.Type, _
                            parameter As Object, _
                            culture As System.Globalization.CultureInfo) As Object _
                        Implements System.Windows.Data.IValueConverter.Convert
        If value Is Nothing Then Return Nothing
        Try
            ' Parsing the text drops any Kind the value carried, so SpecifyKind marks it as UTC
            ' before shifting. For example, 12:00 UTC shows as 13:00 where the local offset is +1
            ' hour.
            Return DateTime.SpecifyKind(Date.Parse(value.ToString), DateTimeKind.Utc).ToLocalTime
        Catch ex As Exception
            ' Unparsable text yields UnsetValue so the binding uses its fallback.
            Return DependencyProperty.UnsetValue
        End Try
    End Function

    Public Function ConvertBack(value As Object, _
                                targetType As System.Type, _
                                parameter As Object, _
                                culture As System.Globalization.CultureInfo) As Object _
                            Implements System.Windows.Data.IValueConverter.ConvertBack
        If value Is Nothing Then Return Nothing
        Try
            ' The edited text is treated as local time before converting, the reverse of Convert,
            ' so a value round-trips while the offset is unchanged. Failures return UnsetValue.
            Return DateTime.SpecifyKind(Date.Parse(value.ToString), DateTimeKind.Local).ToUniversalTime
        Catch ex As Exception
            Return DependencyProperty.UnsetValue
        End Try
    End Function

End Class
