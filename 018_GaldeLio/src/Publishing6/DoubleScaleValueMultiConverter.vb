Imports System.Globalization
Imports System.Windows
Imports System.Windows.Data

Namespace Publishing6
''' <summary>Multiplies the value by values in a collection of parameters</summary>
''' <remarks></remarks>
Public Class DoubleScaleValueMultiConverter
    Implements IMultiValueConverter

    ''' <summary>Multiplies the value by values in a collection of parameters</summary>
    ''' <param name="values">Must contain at an array of objects  Or Is length 1 Or more. </param>
    Public Function Convert(values() As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IMultiValueConverter.Convert
        ' At least the base value is needed; an empty array or a non-numeric first value gives
        ' UnsetValue.
        If values.Count < 1 Then Return DependencyProperty.UnsetValue
        If Not IsNumeric(values(0)) Then Return DependencyProperty.UnsetValue
        Dim ResultValue As Double = CDbl(values(0))
        ' Non-numeric later values are skipped, acting as a factor of 1. Numeric strings count, so
        ' {200, 0.5, "abc", "2"} gives 200.
        For Counter As Integer = 1 To values.Count - 1
            If IsNumeric(values(Counter)) Then
                Dim vResult As Double = 0
                vResult = CDbl(values(Counter))
                ResultValue *= vResult
            End If
        Next
        Return ResultValue
    End Function

    ''' <summary>Not currently Implemented</summary>
    ''' <exception cref="NotImplementedException">Not currently implemented</exception>
    Public Function ConvertBack(value As Object, targetTypes() As Type, parameter As Object, culture As CultureInfo) As Object() Implements IMultiValueConverter.ConvertBack
        Throw New NotImplementedException()
    End Function
End Class
End Namespace
