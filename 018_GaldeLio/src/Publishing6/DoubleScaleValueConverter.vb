Imports System.Globalization
Imports System.Windows.Data

Namespace Publishing6
''' <summary>Multiplies an input value by a double value.</summary>
''' <remarks></remarks>
<ValueConversion(GetType(Object), GetType(Double))>
Public Class DoubleScaleValueConverter
    Implements IValueConverter

    ''' <summary>Multiplies the input value by the input parameter</summary>
    ''' <param name="parameter">The scale factor.  If the parameter is of the format v1,v2 then the larger of the values v2 and v1 * value is returned (used to maintain a minimum size).</param>
    Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
        ' With no parameter the value is returned unscaled and unconverted.
        If parameter Is Nothing Then Return value
        ' The value must convert to Double; Nothing becomes 0.
        Dim val As Double = CDbl(value)
        ' A numeric parameter such as 0.5 is used directly; a string goes to the invariant parse
        ' below.
        If IsNumeric(parameter) AndAlso Not TypeOf parameter Is String Then
            Dim scale As Double = CDbl(parameter)
            Return val * scale
        End If
        ' Any non-numeric parameter must be a String, or the cast throws.
        Dim sParam As String = DirectCast(parameter, String)
        ' In the "scale,minimum" form, both parts are parsed with the invariant culture. "0.5,40"
        ' turns 60 into 40, since 30 is below the minimum, and turns 100 into 50.
        If sParam.IndexOf(",", StringComparison.CurrentCultureIgnoreCase) >= 0 Then
            Dim sParts() As String = sParam.Split({","c})
            Dim scale As Double = Double.Parse(sParts(0), CultureInfo.InvariantCulture)
            Dim def As Double = Double.Parse(sParts(1), CultureInfo.InvariantCulture)
            Return Math.Max(def, val * scale)
        End If
        ' Any remaining string is parsed with the invariant culture and throws FormatException if
        ' unparseable.
        Dim s As Double = Double.Parse(sParam, CultureInfo.InvariantCulture)
        Return val * s
    End Function

    ''' <summary>Not currently Implemented</summary>
    ''' <exception cref="NotImplementedException">Not currently implemented</exception>
    Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
        Throw New NotImplementedException()
    End Function
End Class
End Namespace
