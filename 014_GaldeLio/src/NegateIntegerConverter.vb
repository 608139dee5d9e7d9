' Negates an Integer in both directions, so a bound value shows as its opposite and edits are
' flipped back.
Imports System.Globalization
Imports System.Windows.Data

Public Class NegateIntegerConverter
    Implements IValueConverter
    Public Function Convert(value As Object, _
                            targetType As System.Type, parameter As Object, culture As System.Globalization.CultureInfo) As Object _
                        Implements System.Windows.Data.IValueConverter.Convert
        ' CInt rounds fractional input first, so 2.5 becomes 2 and gives -2. Anything that cannot
        ' convert, or Integer.MinValue, whose negation overflows, yields 0 instead of an error.
        Try
            Return 0 - CInt(value)
        Catch ex As Exception
            Return 0
        End Try
    End Function
    Public Function ConvertBack(value As Object, _
                                targetType As System.Type, parameter As Object, culture As System.Globalization.CultureInfo) As Object _
                            Implements System.Windows.Data.IValueConverter.ConvertBack
        Try
            Return 0 - CInt(value)
        Catch ex As Exception
            Return 0
        End Try
    End Function
End Class
