Imports System.Globalization
Imports System.Windows.Data
Imports System.Windows.Media

''' <summary>
''' Converts a colour into a solid brush where the grey value is the average of the channel values.
''' </summary>
Public Class ColorToMonochromeSolidColorBrushConverter
  Implements IValueConverter
  Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
    If TypeOf value Is Color Then
      Dim color As Color = DirectCast(value, Color)
      ' R is widened to Integer before adding, so the sum, at most 765, cannot overflow Byte. CInt
      ' then rounds the quotient. For example, (255, 0, 1) gives 256/3 = 85.33, which becomes 85.
      ' The largest result, 255, still fits CByte.
      Dim grey As Integer = CInt((CInt(color.R) + color.G + color.B) / 3)

      Dim monoColor As Color
      monoColor.R = CByte(grey)
      monoColor.G = CByte(grey)
      monoColor.B = CByte(grey)
      ' Alpha is copied unchanged, so transparency is kept.
      monoColor.A = color.A
      Return New SolidColorBrush(monoColor)
    Else
      ' Anything that is not a Color passes through unchanged.
      Return value
    End If
  End Function

  Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
    Return value
  End Function
End Class
