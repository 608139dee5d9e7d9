' Turns blank strings into Nothing for one-way bindings. Reverse conversion throws.
Imports System.Globalization
Imports System.Windows.Data

Public Class EmptyStringToNullConverter
    Implements IValueConverter

    Public Function Convert(value As Object,
                            targetType As System.Type,
                            parameter As Object,
                            culture As System.Globalization.CultureInfo) As Object _
        Implements System.Windows.Data.IValueConverter.Convert

        ' Non-string values, Nothing included, pass through untouched.
        Dim v = TryCast(value, String)
        If v Is Nothing Then Return value
        ' Whitespace-only text counts as blank, so "  " becomes Nothing. " a " is returned with
        ' its spaces intact.
        If String.IsNullOrWhiteSpace(v) Then Return Nothing
        Return v

    End Function

    Public Function ConvertBack(value As Object,
                                targetType As System.Type,
                                parameter As Object,
                                culture As System.Globalization.CultureInfo) As Object _
        Implements System.Windows.Data.IValueConverter.ConvertBack
        Throw New NotImplementedException()
    End Function

End Class
