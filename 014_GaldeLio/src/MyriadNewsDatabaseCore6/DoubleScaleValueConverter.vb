Imports System.Globalization
Imports System.Windows
Imports System.Windows.Data

Namespace MyriadNewsDatabaseCore6
''' <summary>
''' The attribute only declares the intended source and target types for tools; it does not enforce
''' them.
''' </summary>
<ValueConversion(GetType(Object), GetType(Double))>
Public Class DoubleScaleValueConverter
    Implements IValueConverter

    Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
        ' Without a parameter the value is passed through unscaled, even when it is not numeric.
        If parameter Is Nothing Then Return value
        ' When a parameter is given, a non-numeric value yields UnsetValue, so the binding falls
        ' back to its fallback or default value.
        If Not IsNumeric(value) Then Return DependencyProperty.UnsetValue

        Dim density As Double = CDbl(value)

        ' A numeric parameter that is not a string, such as a Double resource, scales directly: 2
        ' with 30 gives 60.
        If IsNumeric(parameter) AndAlso Not TypeOf parameter Is String Then
            Dim scale As Double = CDbl(parameter)
            Return density * scale
        Else
            ' A "scale,minimum" string sets a floor, parsed with the invariant culture: "0.5,20"
            ' with 30 gives Max(20, 15) = 20.
            Dim params As String = CType(parameter, String)
            If params.IndexOf(",", StringComparison.CurrentCultureIgnoreCase) >= 0 Then
                ' Only the first two comma-separated parts are read.
                Dim p() As String = params.Split(",")
                Dim scale As Double = Double.Parse(p(0), CultureInfo.InvariantCulture)
                Return Math.Max(Double.Parse(p(1), CultureInfo.InvariantCulture), density * scale)
            Else
                ' A plain string scales with no floor: "1.5" with 10 gives 15.
                Dim scale As Double = Double.Parse(params, CultureInfo.InvariantCulture)
                Return density * scale
            End If
        End If
    End Function

    ''' <summary>
    ''' Bindings using this converter must be one-way.
    ''' </summary>
    Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
        Throw New NotImplementedException()
    End Function
End Class
End Namespace
