' Multiplies the first bound value by every later numeric value, for use in a multi-binding. When
' the first value is missing or not numeric, the result is UnsetValue.
Imports System.Globalization
Imports System.Windows
Imports System.Windows.Data

Namespace MyriadNewsDatabaseCore6
Public Class DoubleScaleValueMultiConverter
    Implements IMultiValueConverter

    Public Function Convert(ByVal values() As Object, ByVal targetType As System.Type, ByVal parameter As Object, ByVal culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IMultiValueConverter.Convert
        ' An empty values array and a non-numeric first value both give UnsetValue, so the binding
        ' falls back to its FallbackValue.
        If values.Count < 1 Then Return DependencyProperty.UnsetValue

        If Not IsNumeric(values(0)) Then Return DependencyProperty.UnsetValue

        Dim baseValue As Double = CDbl(values(0))
        For i = 1 To values.Count - 1
            ' Later values that are not numeric are skipped rather than treated as zero. For
            ' example, {200, 0.5, "x", 3} gives 200 × 0.5 × 3 = 300.
            If Not IsNumeric(values(i)) Then Continue For

            Dim mult As Double = 0
            mult = CDbl(values(i))

            baseValue *= mult
        Next

        Return baseValue
    End Function

    Public Function ConvertBack(ByVal value As Object, ByVal targetTypes() As System.Type, ByVal parameter As Object, ByVal culture As System.Globalization.CultureInfo) As Object() Implements System.Windows.Data.IMultiValueConverter.ConvertBack
        Throw New NotImplementedException()
    End Function

End Class
End Namespace
