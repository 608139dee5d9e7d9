' Converts a level into a vertical display value for WPF multi-bindings: the first value is the
' view model that maps the level (second value) onto its log display scale, an optional third
' value rescales that, and any further values multiply it.
Imports System.Globalization
Imports System.Windows
Imports System.Windows.Data

Namespace AudioMonitorCore6

Public Class DisplayPositionVerticalConverter
    Implements IMultiValueConverter


    Public Function Convert(values As Object(), targetType As Type, parameter As Object, culture As Globalization.CultureInfo) As Object Implements IMultiValueConverter.Convert
        ' Missing or wrongly typed inputs yield UnsetValue, so WPF treats the binding as producing
        ' no value.
        If values.Count < 2 Then Return System.Windows.DependencyProperty.UnsetValue
        If TypeOf (values(0)) IsNot AudioMonitorViewModel Then Return System.Windows.DependencyProperty.UnsetValue
        If Not IsNumeric(values(1)) Then Return System.Windows.DependencyProperty.UnsetValue

        Dim value As Double = DirectCast(values(0), AudioMonitorViewModel).ConvertLevelToDisplayLog(CDbl(values(1)))

        If values.Count > 2 AndAlso IsNumeric(values(2)) AndAlso Not Double.IsNaN(CDbl(values(2))) Then
            Dim requiredOffsetFromBottom As Double = 0

            requiredOffsetFromBottom = CDbl(values(2))

            If requiredOffsetFromBottom <> 0 Then
                ' Example: display value 25 with offset 200 gives 200 * (75 / 100) = 150; an
                ' offset of 0 or NaN leaves 25 unchanged.
                value = requiredOffsetFromBottom * ((100 - value) / 100)
            End If
        End If

        'For any remaining values...
        For offsetCount As Integer = 3 To values.Count - 1
            If IsNumeric(values(offsetCount)) AndAlso Not Double.IsNaN(CDbl(values(offsetCount))) Then
                'Adjust the converted value here...

                Dim offset As Double = 0

                offset = CDbl(values(offsetCount))

                ' Each extra value multiplies the running result, so 150 with extras 2 and 0.5
                ' stays 150.
                value = value * offset
            End If
        Next

        Return value
    End Function

    Public Function ConvertBack(value As Object, targetTypes() As Type, parameter As Object, culture As Globalization.CultureInfo) As Object() Implements IMultiValueConverter.ConvertBack
        Throw New System.NotImplementedException()
    End Function
End Class

End Namespace
