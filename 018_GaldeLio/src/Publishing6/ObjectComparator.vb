Imports System.Windows
Imports System.Globalization
Imports System.Windows.Data

Namespace Publishing6
''' <summary>Copmares a value to a suppplied parameter</summary>
''' <remarks></remarks>
Public Class ObjectComparator
    Implements IMultiValueConverter

    ''' <summary>Compares the value to the parameter</summary>
    ''' <param name="values">The parameter to compare.</param>
    ''' <returns> Returns true if the values Match otherwise false</returns>
    Public Function Convert(values() As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IMultiValueConverter.Convert
        ' Fewer than two values leaves nothing to compare, so the binding gets UnsetValue and uses
        ' its fallback.
        If values.Count<=1 Then
            Return DependencyProperty.UnsetValue
        End If
        ' Every value after the first is compared with values(0) through Equals. Two Nothing
        ' values count as a match. Nothing against a non-null value does not.
        For ctr As Integer = 1 To values.Count - 1

            If values(0) Is Nothing AndAlso values(ctr) Is Nothing Then
                Continue For
            End If
            If values(ctr) Is Nothing OrElse Not values(ctr).Equals(values(0)) Then
                Return False
            End If
        Next ctr
        Return True
    End Function

    ''' <summary>Not supported.</summary>
    Public Function ConvertBack(value As Object, targetTypes() As Type, parameter As Object, culture As CultureInfo) As Object() Implements IMultiValueConverter.ConvertBack
        Return DependencyProperty.UnsetValue
    End Function
End Class
End Namespace
