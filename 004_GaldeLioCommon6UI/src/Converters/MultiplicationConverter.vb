' Scales a bound value by the factor given as the converter parameter. It handles Double, Int32
' and the WPF geometry structs, and falls back to a public static op_Multiply(T, Double) found by
' reflection. PerformMultiplication does the per-type work and is Friend Shared, so
' MultiMultiplicationConverter reuses it. ConvertBack calls it with the reciprocal factor, so
' writing back divides by the parameter.
Imports System.Windows
Imports System.Globalization
Imports System
Imports System.Reflection

Namespace Converters
    Public Class MultiplicationConverter
        Inherits ValueConverterBase(Of MultiplicationConverter)

        Public Overrides Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object
            Try
                If value Is Nothing Then
                    ' Nothing yields a boxed Integer 0, not UnsetValue.
                    Return 0
                End If

                Dim valueType As Type = value.[GetType]()
                ' The parameter must be a string in invariant format such as "1.5". Any other type
                ' or bad text throws, and the catch returns UnsetValue.
                Dim multiplier As Double = Double.Parse(CType(parameter, String), CultureInfo.InvariantCulture)

                Return PerformMultiplication(value, valueType, multiplier)
            Catch ex As Exception
                Return DependencyProperty.UnsetValue
            End Try
        End Function

        Friend Shared Function PerformMultiplication(value As Object, valueType As Type, multiplier As Double) As Object
            If valueType Is GetType(Double) Then
                Return CType(value, Double) * multiplier
            ElseIf valueType Is GetType(Int32) Then
                ' Integer times Double is a Double, so 3 with factor 1.5 gives 4.5, not a rounded
                ' integer.
                Return CType(value, Int32) * multiplier
            ElseIf valueType Is GetType(Thickness) Then
                Dim v As Thickness = CType(value, Thickness)
                Return New Thickness(v.Left * multiplier, v.Top * multiplier, v.Right * multiplier, v.Bottom * multiplier)
            ElseIf valueType Is GetType(CornerRadius) Then
                Dim v As CornerRadius = CType(value, CornerRadius)
                ' The CornerRadius constructor takes TopLeft, TopRight, BottomRight, BottomLeft,
                ' the order read here.
                Return New CornerRadius(v.TopLeft * multiplier, v.TopRight * multiplier, v.BottomRight * multiplier, v.BottomLeft * multiplier)
            ElseIf valueType Is GetType(Point) Then
                Dim v As Point = CType(value, Point)
                Return New Point(v.X * multiplier, v.Y * multiplier)
            ElseIf valueType Is GetType(Size) Then
                Dim v As Size = CType(value, Size)
                Return New Size(v.Width * multiplier, v.Height * multiplier)
            ElseIf valueType Is GetType(Rect) Then
                Dim v As Rect = CType(value, Rect)
                ' The position is scaled too: Rect(2, 4, 10, 10) times 2 becomes Rect(4, 8, 20,
                ' 20).
                Return New Rect(v.Left * multiplier, v.Top * multiplier, v.Width * multiplier, v.Height * multiplier)
            Else
                ' Test whether this type has a multiplication defined as a static method
                ' that takes us as a first parameter and a double as the second.
                Dim method As MethodInfo = valueType.GetMethod("op_Multiply", BindingFlags.[Static] Or BindingFlags.[Public], Nothing, {valueType, GetType(Double)}, Nothing)
                If method IsNot Nothing Then
                    Return method.Invoke(Nothing, New Object() {value, multiplier})
                End If

                ' Convert catches this and returns UnsetValue; ConvertBack has no catch, so there
                ' it reaches the caller.
                Throw New InvalidOperationException(String.Format("Don't know how to multiply object of type {0}", valueType))
            End If
        End Function

        ' This is purely to be able to use the converter to bind an origin/destination without 
        ' specifying the direction of the binding (i.e. "Mode=BothWays" is not necessary).
        Public Overrides Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object
            If value Is Nothing Then
                Return 0
            End If

            ' Uses the reciprocal of the parameter, so a parameter of 4 scales back by 0.25.
            Dim multiplier As Double = 1 / parameter.ToDouble()
            Dim valueType As Type = value.[GetType]()

            Return PerformMultiplication(value, valueType, multiplier)
        End Function
    End Class

End Namespace
