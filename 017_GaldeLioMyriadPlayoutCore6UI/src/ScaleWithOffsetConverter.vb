' WPF multi-binding converter that multiplies the first bound value by the converter parameter, or
' by 1 when none is given. It then adds each further Double value as an offset, and it converts
' one way only.
Imports System.Globalization
Imports System.Windows
Imports System.Windows.Data
Public Class ScaleWithOffsetConverter
    Implements IMultiValueConverter

    Public Function Convert(values() As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IMultiValueConverter.Convert
        Dim usedScale As Double = CDbl(If(parameter Is Nothing, 1, parameter))
        ' A first value that is not a Double returns UnsetValue, so the binding uses its fallback.
        If Not (TypeOf (values(0)) Is Double) Then Return DependencyProperty.UnsetValue
        Dim retVal As Double = CDbl(values(0) * usedScale)
        ' For example, values 10, 5 and "x" with parameter 2 give 10*2+5 = 25, because non-Double
        ' extras are skipped.
        For v = 1 To values.Count - 1
            If TypeOf (values(v)) Is Double Then retVal += CType(values(v), Double)
        Next
        Return retVal
    End Function

    Public Function ConvertBack(value As Object, targetTypes() As Type, parameter As Object, culture As CultureInfo) As Object() Implements IMultiValueConverter.ConvertBack
        Throw New NotImplementedException()
    End Function

End Class
