' Maps a Boolean to a radio button's checked state and back, with Inverse flipping the mapping in
' both directions.
Imports System.Globalization
Imports System.Windows.Data

Public Class BoolRadioConverter
    Implements IValueConverter
    Public Property Inverse As Boolean

    Public Function Convert(value As Object, ByVal targetType As Type, ByVal parameter As Object, ByVal culture As CultureInfo) As Object Implements IValueConverter.Convert
        Dim b As Boolean = CBool(value)
        Return If(Inverse, Not b, b)
    End Function

    Public Function ConvertBack(value As Object, ByVal targetType As Type, ByVal parameter As Object, ByVal culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
        ' An unchecked button yields Nothing rather than a value, so only the checked button
        ' writes back. With Inverse set, that button writes False.
        If Not CBool(value) Then Return Nothing
        Return Not Inverse
    End Function

End Class
