Imports System.Windows.Controls
Imports System.Windows
Imports System.Windows.Media.Effects
Imports System.Windows.Data
Imports System.Globalization
Imports System


Namespace Converters
    ''' <summary>
    ''' Multiplies the bound values in order. A Double running result becomes the multiplier for the
    ''' next value, so a non-Double value can be scaled by it.
    ''' </summary>
    Public Class MultiMultiplicationConverter
        Implements IMultiValueConverter
        Public Function Convert(values() As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IMultiValueConverter.Convert
            ' First we check whether first of the two values is a number or not.
            ' Or to be more exact, whether type of the first value is known.
            ' We don't check the type of prev object, so, if prev is defined as a
            ' number of certain type, and the real value will not be of a suitable
            ' type, conversion will fail.
            ' This is a simpliest check and it won't work with types, implementing
            ' no value type with a multiplier.

            Dim prev As Object = Nothing
            ' The parameter scales only the first value; without a parameter, the first value is
            ' multiplied by 1.
            Dim multiplier As Double = If(parameter Is Nothing, 1, parameter.ToDouble())
            ' Example: values 2.0 and 3.0 with parameter "0.5" give 1.0, then 3.0. Values 2.0 and
            ' Thickness(1) give Thickness(2). An empty values array returns Nothing.
            For Each v As Object In values
                Dim cur As Object = v
                Dim result As Object = cur

                If prev IsNot Nothing Then
                    If TypeOf prev Is Double Then
                        multiplier = CType(prev, Double)
                    Else
                        If TypeOf cur Is Double Then
                            multiplier = CType(cur, Double)
                            result = prev
                        End If
                    End If
                End If

                prev = MultiplicationConverter.PerformMultiplication(result, result.[GetType](), multiplier)
            Next
            Return prev
        End Function

        Public Function ConvertBack(value As Object, targetTypes() As Type, parameter As Object, culture As CultureInfo) As Object() Implements IMultiValueConverter.ConvertBack
            Throw New NotImplementedException()
        End Function
    End Class

End Namespace
