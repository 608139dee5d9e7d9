' Wraps a Color in a new SolidColorBrush for binding, and gives back the brush's Color on reverse
' conversion.
Imports System.Globalization
Imports System.Windows.Data
Imports System.Windows.Media

Public Class ColorToSolidColorBrushConverter
    Implements IValueConverter

    Public Function Convert(value As Object, _
                            targetType As System.Type, _
                            parameter As Object, _
                            culture As System.Globalization.CultureInfo) As Object _
                        Implements System.Windows.Data.IValueConverter.Convert

        ' Nothing passes through unchanged. Any other non-Color value makes the CType cast below
        ' throw.
        If value Is Nothing Then Return value
        Return New SolidColorBrush(CType(value, Color))

    End Function

    Public Function ConvertBack(value As Object, _
                                targetType As System.Type, _
                                parameter As Object, _
                                culture As System.Globalization.CultureInfo) As Object _
                            Implements System.Windows.Data.IValueConverter.ConvertBack
        ' Values that are not a SolidColorBrush, including Nothing, are returned unchanged rather
        ' than converted.
        Dim scb = TryCast(value, SolidColorBrush)
        If scb IsNot Nothing Then Return scb.Color
        Return value
    End Function

End Class
