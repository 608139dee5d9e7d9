' Mirrors a has-value check: it returns True only when the bound value is Nothing, and throws if
' asked to convert back.
Imports System.Globalization
Imports System.Windows.Data

Public Class ObjectIsNothingConverter
    Implements IValueConverter

    Public Function Convert(value As Object, _
                            targetType As System.Type, _
                            parameter As Object, _
                            culture As System.Globalization.CultureInfo) As Object _
                        Implements System.Windows.Data.IValueConverter.Convert
        ' Empty strings, zero and DBNull.Value are all objects, so each of them gives False here.
        Return value Is Nothing
    End Function

    Public Function ConvertBack(value As Object, _
                                targetType As System.Type, _
                                parameter As Object, _
                                culture As System.Globalization.CultureInfo) As Object _
                            Implements System.Windows.Data.IValueConverter.ConvertBack
        Throw New NotImplementedException()
    End Function

End Class
