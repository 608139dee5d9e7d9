' Checks whether a bound number equals the numeric converter parameter. On the way back it writes
' the parameter when the target becomes True.
Imports System.Globalization
Imports System.Windows.Data

Public Class NumberEqualsValueConverter
    Implements IValueConverter

    Public Function Convert(value As Object, _
                            targetType As System.Type, _
                            parameter As Object, _
                            culture As System.Globalization.CultureInfo) As Object _
                        Implements System.Windows.Data.IValueConverter.Convert
        ' A non-numeric parameter or value gives UnsetValue, so the binding falls back instead of
        ' receiving a Boolean.
        If Not IsNumeric(parameter) Then Return DependencyProperty.UnsetValue
        Dim referenceValue As Double = parameter
        If IsNumeric(value) Then
            ' Both sides are compared as Doubles, so a value of 2 matches a parameter of "2.0"
            ' once that string is converted above.
            Return CDbl(value).Equals(referenceValue)
        Else
            Return DependencyProperty.UnsetValue
        End If
    End Function

    Public Function ConvertBack(value As Object, _
                                targetType As System.Type, _
                                parameter As Object, _
                                culture As System.Globalization.CultureInfo) As Object _
                            Implements System.Windows.Data.IValueConverter.ConvertBack
        ' Any result other than True writes 0 rather than leaving the source alone, so unchecking
        ' sets the source to 0.
        If value Is Nothing OrElse Not value.Equals(True) Then
            Return 0
        End If
        Return parameter
    End Function

End Class
