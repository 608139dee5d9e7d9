' The result is built in ticks for a multi-binding, with an optional floor taken from the
' parameter. UnsetValue is returned for fewer than two values or a first value that is not a
' TimeSpan.
Imports System.Globalization
Imports System.Windows
Imports System.Windows.Data

Namespace MyriadNewsDatabaseCore6
' Takes two or more TimeSpan values and subtracts all values 2..N from value 1
Class TimeSpanSubtractionValueConverter
    Implements IMultiValueConverter

    Public Function Convert(values() As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IMultiValueConverter.Convert
        If values.Count < 2 Then Return DependencyProperty.UnsetValue
        If Not TypeOf values(0) Is TimeSpan Then Return DependencyProperty.UnsetValue

        ' Later values that are not TimeSpans are skipped. For example, {5:00, 1:30, 2:00} gives
        ' 1:30, and {1:00, 3:00} gives -2:00.
        Dim ticks = DirectCast(values(0), TimeSpan).Ticks

        For i = 1 To values.Count - 1
            If Not TypeOf values(i) Is TimeSpan Then Continue For

            Dim nticks As Long = 0
            nticks = DirectCast(values(i), TimeSpan).Ticks
            ticks -= nticks
        Next

        Dim result As TimeSpan = TimeSpan.FromTicks(ticks)
        ' The floor only applies when the parameter is an actual TimeSpan. A XAML string such as
        ' "0:0:0" is not one, so it leaves a negative result unclamped.
        If TypeOf parameter Is TimeSpan Then
            Dim lowerClamp As TimeSpan = CType(parameter, TimeSpan)
            result = Max(result, lowerClamp)
        End If

        Return result
    End Function

    Public Function ConvertBack(value As Object, targetTypes() As Type, parameter As Object, culture As CultureInfo) As Object() Implements IMultiValueConverter.ConvertBack
        Throw New NotImplementedException()
    End Function
End Class
End Namespace
