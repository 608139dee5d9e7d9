' Mirrors the brush converter but returns Color values, suiting Color-typed targets such as a
' SolidColorBrush's Color. Visualisation125 gives LightGreen, Visualisation100 gives Green and
' Visualisation80 gives Orange. Every other parsable value gives Gray. A value undefined in its
' enum type gives UnsetValue.
Imports System.Globalization
Imports System.Windows
Imports System.Windows.Data

Public Class QaeModeToColorConverter
    Implements IValueConverter

    Public Function Convert(ByVal value As Object, ByVal targetType As Type,
    ByVal parameter As Object, ByVal culture As CultureInfo) As Object Implements IValueConverter.Convert
        ' As in the brush converter, the value is matched by member name, so an equally named
        ' member of another enum maps the same way.
        If Not [Enum].IsDefined(value.GetType(), value) Then Return DependencyProperty.UnsetValue
        Dim fieldInfo = [Enum].Parse(value.GetType(), value.ToString())

        Dim sectionEnum As QaeModeEnum
        If [Enum].TryParse(fieldInfo.ToString(), sectionEnum) Then
            Select Case sectionEnum
                Case QaeModeEnum.Visualisation125
                    Return Media.Colors.LightGreen
                Case QaeModeEnum.Visualisation100
                    Return Media.Colors.Green
                Case QaeModeEnum.Visualisation80
                    Return Media.Colors.Orange
                Case QaeModeEnum.UnSet
                    Return Media.Colors.Gray
                Case Else
                    Return Media.Colors.Gray
            End Select
        End If
        Return Media.Colors.Gray
    End Function

    Public Function ConvertBack(ByVal value As Object, ByVal targetType As Type,
    ByVal parameter As Object, ByVal culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
        ' Converting back always reports UnSet, whatever colour is supplied.
        Return QaeModeEnum.UnSet
    End Function
End Class
