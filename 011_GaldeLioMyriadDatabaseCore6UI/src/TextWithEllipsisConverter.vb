' Shortens bound text to a maximum length given as the converter parameter, appending an ellipsis.
Imports System.Windows
Imports System.Windows.Data

Public Class TextWithEllipsisConverter
    Implements IValueConverter

    Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As Globalization.CultureInfo) As Object Implements IValueConverter.Convert
        ' Val yields 0 for a missing or non-numeric parameter, which leaves the value untouched;
        ' parameter 5 turns "Dropbox" into "Dropb...".
        Dim maxLength As Double = Val(parameter)
        If maxLength > 0 Then
            Dim text As String = System.Convert.ToString(value)
            If text > "" AndAlso text.Length > maxLength Then
                value = text.Substring(0, CInt(maxLength)) & "..."
            End If
        End If
        Return value
    End Function

    Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As Globalization.CultureInfo) As Object Implements IValueConverter.ConvertBack
        ' One-way only: returning UnsetValue writes nothing back to the source.
        Return DependencyProperty.UnsetValue
    End Function
End Class
