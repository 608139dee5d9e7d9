' Maps a QaeModeEnum value to a fixed Brush for display. Visualisation125 gives LightGreen,
' Visualisation100 gives Green and Visualisation80 gives Orange. Every other parsable value gives
' Gray. Only a value undefined in its own enum type gives UnsetValue.
Imports System.Globalization
Imports System.Windows
Imports System.Windows.Data

Public Class QaeModeToBrushConverter
    Implements IValueConverter

    Public Function Convert(ByVal value As Object, ByVal targetType As Type,
    ByVal parameter As Object, ByVal culture As CultureInfo) As Object Implements IValueConverter.Convert
        ' For example, an integer cast like 99 to the enum is undefined and gives UnsetValue,
        ' while a defined but unmatched member falls to Gray.
        If Not [Enum].IsDefined(value.GetType(), value) Then Return DependencyProperty.UnsetValue
        Dim fieldInfo = [Enum].Parse(value.GetType(), value.ToString())

        Dim sectionEnum As QaeModeEnum
        If [Enum].TryParse(fieldInfo.ToString(), sectionEnum) Then
            Select Case sectionEnum
                Case QaeModeEnum.Visualisation125
                    Return Media.Brushes.LightGreen
                Case QaeModeEnum.Visualisation100
                    Return Media.Brushes.Green
                Case QaeModeEnum.Visualisation80
                    Return Media.Brushes.Orange
                Case QaeModeEnum.UnSet
                    Return Media.Brushes.Gray
                Case Else
                    Return Media.Brushes.Gray
            End Select
        End If
        Return Media.Brushes.Gray
    End Function

    Public Function ConvertBack(ByVal value As Object, ByVal targetType As Type,
    ByVal parameter As Object, ByVal culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
        ' Converting back always reports UnSet, whatever brush is supplied.
        Return QaeModeEnum.UnSet
    End Function
End Class
