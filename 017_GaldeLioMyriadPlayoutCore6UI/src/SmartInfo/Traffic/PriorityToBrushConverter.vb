' Converts a traffic incident priority into the brush a binding uses to show it. Major is red and
' Significant orange. Moderate is goldenrod under the dark theme and yellow otherwise. Minor and
' Negligible use the palette's button background, and any other input gives UnsetValue. Conversion
' is one-way only.
Imports System.Globalization
Imports System.Windows
Imports System.Windows.Data
Imports System.Windows.Media
Imports GaldeLio.Common6.UI
Imports GaldeLio.MyriadDatabaseCore6.SmartInfo.Traffic
Imports Telerik.Windows.Controls

Namespace SmartInfo.Traffic
Public Class PriorityToBrushConverter
  Implements IValueConverter
  Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
    If value Is Nothing Then Return DependencyProperty.UnsetValue
    ' The value must be a named member of its own enum type, otherwise UnsetValue is returned.
    If Not [Enum].IsDefined(value.GetType, value) Then Return DependencyProperty.UnsetValue

    Dim enumValue As Object = [Enum].Parse(value.GetType, value.ToString())

    Dim result As TrafficIncident.PriorityEnum
    ' The member name is reparsed as a PriorityEnum, so any enum value whose name matches, such as
    ' "Major", is accepted, and unmatched names fall through to UnsetValue.
    If [Enum].TryParse(enumValue.ToString(), result) Then
      Select Case result

        Case TrafficIncident.PriorityEnum.Major
          Return Brushes.Red

        Case TrafficIncident.PriorityEnum.Significant
          Return Brushes.Orange

        Case TrafficIncident.PriorityEnum.Moderate
          ' The theme is checked on every conversion, so Moderate follows the theme active when
          ' the binding updates.
          If TelerikMethods.Current.IsDarkTheme Then
            Return Brushes.Goldenrod
          Else
            Return Brushes.Yellow
          End If

        Case TrafficIncident.PriorityEnum.Minor
          ' A new brush is built on each call from the palette's current colour.
          Return New SolidColorBrush(Office2019Palette.Palette.ButtonBackgroundColor)

        Case TrafficIncident.PriorityEnum.Negligible
          Return New SolidColorBrush(Office2019Palette.Palette.ButtonBackgroundColor)

      End Select
    End If

    Return DependencyProperty.UnsetValue

  End Function

  ''' <summary>
  ''' The brush cannot be mapped back to a priority, so a binding never receives a value.
  ''' </summary>
  Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
    Return DependencyProperty.UnsetValue
  End Function

End Class
End Namespace
