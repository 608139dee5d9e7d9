' Turns a Color into a SolidColorBrush of its grey equivalent and keeps the alpha. Anything that
' is not a Color passes through unchanged, and reverse conversion returns its input as is.
Imports System.Globalization
Imports System.Windows.Data
Imports System.Windows.Media

Public Class ColorToMonochromeSolidColorBrushConverter
    Implements IValueConverter
    Public Function Convert(value As Object, _
                            targetType As System.Type, _
                            parameter As Object, _
                            culture As System.Globalization.CultureInfo) As Object _
                        Implements System.Windows.Data.IValueConverter.Convert
        ' Non-Color inputs, including Nothing, are returned as they are instead of failing the
        ' cast.
        If Not TypeOf value Is Color Then Return value
        Dim c = CType(value, Color)

        ' This is a plain mean of the three channels, with no luminance weighting. The Double
        ' result is rounded on assignment, so R=10, G=20, B=31 gives 61/3 = 20.33, stored as 20.
        ' The largest possible result is 765/3 = 255, so it always fits a channel.
        Dim avg As Integer = (CInt(c.R) + c.G + c.B) / 3
        Dim d As New Color
        With d
            .R = avg
            .G = avg
            .B = avg
            ' Alpha is copied from the source so that transparency survives the greying.
            .A = c.A
        End With
        Return New SolidColorBrush(d)

    End Function

    Public Function ConvertBack(value As Object, _
                                targetType As System.Type, _
                                parameter As Object, _
                                culture As System.Globalization.CultureInfo) As Object _
                            Implements System.Windows.Data.IValueConverter.ConvertBack
        ' Don't permit reverse conversion
        Return value
    End Function

End Class
