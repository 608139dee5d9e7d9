' Converts a bound value to True only when it is a string with at least one non-whitespace
' character. It does not convert back.
Imports System.Globalization
Imports System.Windows.Data

Public Class StringHasValueConverter
    Implements IValueConverter

    Public Function Convert(value As Object,
                            targetType As System.Type,
                            parameter As Object,
                            culture As System.Globalization.CultureInfo) As Object _
                        Implements System.Windows.Data.IValueConverter.Convert

        ' Non-string values such as numbers give False rather than being converted to text, so the
        ' integer 5 counts as having no value.
        Dim v = TryCast(value, String)
        If v Is Nothing Then Return False
        If String.IsNullOrWhiteSpace(v) Then Return False
        Return True

    End Function

    Public Function ConvertBack(value As Object,
                                targetType As System.Type,
                                parameter As Object,
                                culture As System.Globalization.CultureInfo) As Object _
                            Implements System.Windows.Data.IValueConverter.ConvertBack
        Throw New NotImplementedException()
    End Function

End Class
