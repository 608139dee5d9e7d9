Imports System.Windows

' Converts a double into a System.Windows.Thickness object.

Namespace Converters
    ''' <summary>
    ''' Builds a Thickness from a numeric value. The parameter may be a Thickness, a side name, an
    ''' optional leading "-", or a Thickness string.
    ''' </summary>
    Public Class DoubleToThicknessConverter
        Inherits ValueConverterBase(Of DoubleToThicknessConverter)

        ' Always returns the same thickness around the double, unless a string is passed to it to
        ' specify the side(s).
        Public Overrides Function Convert(value As Object, targetType As Type, parameter As Object, culture As Globalization.CultureInfo) As Object

            If (value Is Nothing) Then
                ' Return a default thickness.
                Return New Thickness()
            End If

            Dim dValue As Double = CType(value, Double)
            Dim sParam As String = TryCast(parameter, String)

            If String.IsNullOrEmpty(sParam) Then
                ' With a Thickness parameter, each side is scaled: value 2 with 1,0,1,0 gives
                ' 2,0,2,0.
                If TypeOf parameter IsNot Thickness Then
                    Return New Thickness(dValue)
                Else
                    Dim thicknessMultiplier As Thickness = DirectCast(parameter, Thickness)
                    Return New Thickness(thicknessMultiplier.Left * dValue, thicknessMultiplier.Top * dValue, thicknessMultiplier.Right * dValue, thicknessMultiplier.Bottom * dValue)
                End If
            Else
                Dim firstChar As Char = sParam(0)
                ' A leading "-" negates the value. "-" alone gives -value on every side, and
                ' "-Top" gives -value on top only. If a digit follows, as in "-5,0,0,0", the minus
                ' is kept for the Thickness parse below.
                If firstChar = "-"c Then
                    If sParam.Length = 1 Then
                        Return New Thickness(-dValue)
                    End If
                    Dim parsedInt As Integer
                    If Not Integer.TryParse(sParam.Substring(1, 1), parsedInt) Then
                        sParam = sParam.Remove(0, 1)
                        dValue = -dValue
                    End If
                End If
                Select Case sParam
                    Case "Top"
                        Return New Thickness(0, dValue, 0, 0)
                    Case "Left"
                        Return New Thickness(dValue, 0, 0, 0)
                    Case "Right"
                        Return New Thickness(0, 0, dValue, 0)
                    Case "Bottom"
                        Return New Thickness(0, 0, 0, dValue)
                    Case Else
                        ' See if we were passed in thickness in the form "Left,Top,Right,Bottom" then simply
                        ' multiply it by dValue.
                        Try
                            ' ThicknessConverter accepts one, two or four numbers. For example,
                            ' value 3 with "0,1,0,1" gives 0,3,0,3.
                            Dim thickness As Thickness = CType(New ThicknessConverter().ConvertFromString(sParam), Thickness)
                            Return New Thickness(thickness.Left * dValue, thickness.Top * dValue, thickness.Right * dValue, thickness.Bottom * dValue)
                        Catch ex As Exception
                            ' Thickness will have thrown an exception if it cannot parse a string.  

                            ' We should still return something even if the string was invalid.
                        End Try
                        ' Text that can't be parsed falls back to the same thickness on every
                        ' side.
                        Return New Thickness(dValue)
                End Select
            End If
        End Function
    End Class

End Namespace
