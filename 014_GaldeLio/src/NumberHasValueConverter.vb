' Reports whether a numeric value is non-zero. It is one-way and throws on reverse conversion.
Imports System.Globalization
Imports System.Windows.Data

Public Class NumberHasValueConverter
    Implements IValueConverter

    Public Function Convert(value As Object, _
                            targetType As System.Type, _
                            parameter As Object, _
                            culture As System.Globalization.CultureInfo) As Object _
                        Implements System.Windows.Data.IValueConverter.Convert

        ' Numeric strings count too, so "0" gives False and "0.5" gives True. Non-numeric input,
        ' Nothing included, returns UnsetValue so the binding falls back.
        If IsNumeric(value) Then
            If CDbl(value) = 0 Then
                Return False
            Else
                Return True
            End If
        Else
            Return DependencyProperty.UnsetValue
        End If
    End Function

    Public Function ConvertBack(value As Object, _
                                targetType As System.Type, _
                                parameter As Object, _
                                culture As System.Globalization.CultureInfo) As Object _
                            Implements System.Windows.Data.IValueConverter.ConvertBack
        Throw New NotImplementedException()
    End Function

End Class
