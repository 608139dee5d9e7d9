Imports System.Globalization
Imports System.Windows
Imports System.Windows.Data

Public Class ScaleWithOffsetConverter
    Implements IMultiValueConverter

    ''' <summary>
    ''' Scales the first value by the parameter (1 when no parameter is given) and adds each later
    ''' Double as an offset. For example, 200, 10 and 4 with parameter 0.5 give 114.
    ''' </summary>
    Public Function Convert(values() As Object, targetType As Type,
                        parameter As Object, culture As CultureInfo) _
                 As Object Implements IMultiValueConverter.Convert

        ' get scaling factor
        Dim scale As Double = If(parameter, 1)

        ' ensure value is double
        If Not TypeOf values(0) Is Double Then
            ' UnsetValue makes the binding use its fallback instead of a wrong size.
            Return DependencyProperty.UnsetValue
        End If
        ' there is at least one
        Dim total As Double = values(0) * scale

        ' if there are other values (offsets), add them to total
        For i As Integer = 1 To values.Count - 1

            ' ensure value is double
            ' if it is not, do not include in 'total' value
            If TypeOf values(i) Is Double Then
                ' Non-Double offsets are skipped and count as zero.
                total += CDbl(values(i))
            End If
        Next

        ' return the result of the scale + offset(s)
        Return total

    End Function

    Public Function ConvertBack(value As Object, targetTypes() As Type,
                            parameter As Object, culture As CultureInfo) _
                     As Object() Implements IMultiValueConverter.ConvertBack
        Throw New NotImplementedException()
    End Function
End Class
