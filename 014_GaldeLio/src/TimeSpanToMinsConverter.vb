Imports System.Globalization
Imports System.Windows.Data

Public Class TimeSpanToMinsConverter
    Implements IValueConverter

    Public Function Convert(value As Object, _
                            targetType As System.Type, _
                            parameter As Object, _
                            culture As System.Globalization.CultureInfo) As Object _
                        Implements System.Windows.Data.IValueConverter.Convert
        Dim v As TimeSpan
        If TimeSpan.TryParse(value.ToString, v) Then
            ' Minutes is only the minutes part, 0 to 59, so 1:30:00 gives 30, not 90.
            Return v.Minutes
        Else
            Return DependencyProperty.UnsetValue
        End If
    End Function

    Public Function ConvertBack(value As Object, _
                                targetType As System.Type, _
                                parameter As Object, _
                                culture As System.Globalization.CultureInfo) As Object _
                            Implements System.Windows.Data.IValueConverter.ConvertBack
        ' Builds a span of only those minutes, so any hours are lost on the way back.
        Return TimeSpan.FromMinutes(CInt(value))
    End Function

End Class
