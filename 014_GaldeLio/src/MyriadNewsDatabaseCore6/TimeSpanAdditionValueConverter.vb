' The sum is built in ticks and returned as a TimeSpan for a multi-binding. UnsetValue is returned
' when fewer than two values are bound or the first one is not a TimeSpan.
Imports System.Globalization
Imports System.Windows
Imports System.Windows.Data

Namespace MyriadNewsDatabaseCore6
' Takes two or more TimeSpan values and adds them all value 2..N to value 1
Class TimeSpanAdditionValueConverter
    Implements IMultiValueConverter

    Public Function Convert(values() As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IMultiValueConverter.Convert
        If values.Count < 2 Then Return DependencyProperty.UnsetValue
        If Not TypeOf values(0) Is TimeSpan Then Return DependencyProperty.UnsetValue

        ' Later values that are not TimeSpans are skipped. For example, {1:30, 0:45, "n/a"} gives
        ' 2:15.
        Dim ticks = DirectCast(values(0), TimeSpan).Ticks

        For i = 1 To values.Count - 1
            If Not TypeOf values(i) Is TimeSpan Then Continue For

            Dim nticks As Long = 0
            nticks = DirectCast(values(i), TimeSpan).Ticks
            ticks += nticks
        Next

        Return TimeSpan.FromTicks(ticks)

    End Function

    Public Function ConvertBack(value As Object, targetTypes() As Type, parameter As Object, culture As CultureInfo) As Object() Implements IMultiValueConverter.ConvertBack
        Throw New NotImplementedException()
    End Function
End Class
End Namespace
