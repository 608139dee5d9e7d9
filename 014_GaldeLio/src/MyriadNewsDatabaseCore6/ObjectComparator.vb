' Returns True when every bound value equals the first one, for use in a multi-binding. Fewer than
' two values give UnsetValue, and ConvertBack also returns UnsetValue.
Imports System.Globalization
Imports System.Windows
Imports System.Windows.Data

Namespace MyriadNewsDatabaseCore6
Public Class ObjectComparator
    Implements IMultiValueConverter

    Public Function Convert(values() As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IMultiValueConverter.Convert
        If values.Count <= 1 Then
            Return DependencyProperty.UnsetValue
        End If

        For i = 1 To values.Count - 1
            ' Two Nothings count as equal. A later Nothing against a non-null first value gives
            ' False. Equals is type-sensitive, so a boxed Integer 5 and a boxed Long 5 do not
            ' match. {5, 5, 6} stops with False at the third value.
            If values(0) Is Nothing AndAlso values(i) Is Nothing Then Continue For
            If values(i) Is Nothing Then Return False
            If Not values(i).Equals(values(0)) Then Return False
        Next
        Return True
    End Function

    Public Function ConvertBack(value As Object, targetTypes() As Type, parameter As Object, culture As CultureInfo) As Object() Implements IMultiValueConverter.ConvertBack
        Return DependencyProperty.UnsetValue
    End Function
End Class
End Namespace
