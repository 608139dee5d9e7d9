' Binds a Boolean to a radio button's checked state, with Inverse letting a second button show the
' negated value.
Imports System.Globalization
Imports System.Windows.Data

Public Class BoolRadioConverter
  Implements IValueConverter

  Public Property Inverse As Boolean

  Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
    Dim val As Boolean = CBool(value)

    Return If(Inverse, Not val, val)
  End Function

  Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
    Dim val As Boolean = CBool(value)

    ' Unchecked yields Nothing; checked yields Not Inverse, so with Inverse set, checking the
    ' button returns False.
    If Not val Then
      Return Nothing
    Else
      Return Not Inverse
    End If
  End Function
End Class
