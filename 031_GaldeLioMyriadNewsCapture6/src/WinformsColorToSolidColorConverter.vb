Imports System.Globalization
Imports System.Windows.Data
Imports System.Windows.Media

''' <summary>
''' A colour as WinForms keeps it (an ARGB integer or a System.Drawing.Color) shown as a WPF brush,
''' and a brush back as its ARGB integer.
''' </summary>
Public Class WinformsColorToSolidColorConverter
    Implements IValueConverter

    Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
        Dim c As System.Drawing.Color
        If TypeOf value Is System.Drawing.Color Then
            c = DirectCast(value, System.Drawing.Color)
        ElseIf value IsNot Nothing AndAlso IsNumeric(value) Then
            c = System.Drawing.Color.FromArgb(CInt(value))
        Else
            Return Nothing
        End If
        Return New SolidColorBrush(Color.FromArgb(c.A, c.R, c.G, c.B))
    End Function

    Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
        Dim brush = TryCast(value, SolidColorBrush)
        If brush Is Nothing Then Return Nothing
        Dim c = System.Drawing.Color.FromArgb(brush.Color.A, brush.Color.R, brush.Color.G, brush.Color.B)
        If targetType Is GetType(System.Drawing.Color) Then Return c
        Return c.ToArgb
    End Function

End Class
