' Inverts a has-text test: the result is True when the bound value is missing, blank or not a
' string. Reverse conversion throws.
Imports System.Globalization
Imports System.Windows.Data

Public Class StringIsNullOrWhiteSpaceConverter
    Implements IValueConverter

    Public Function Convert(value As Object,
                            targetType As System.Type,
                            parameter As Object,
                            culture As System.Globalization.CultureInfo) As Object _
                        Implements System.Windows.Data.IValueConverter.Convert
        ' TryCast turns non-strings into Nothing, so an Integer 0 or any other non-string object
        ' reports True, just as a null does.
        Dim v = TryCast(value, String)
        If v Is Nothing Then Return True
        Return String.IsNullOrWhiteSpace(v)
    End Function

    Public Function ConvertBack(value As Object,
                                targetType As System.Type,
                                parameter As Object,
                                culture As System.Globalization.CultureInfo) As Object _
                            Implements System.Windows.Data.IValueConverter.ConvertBack
        Throw New NotImplementedException()
    End Function

End Class
