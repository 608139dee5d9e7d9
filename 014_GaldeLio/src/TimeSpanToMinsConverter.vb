Imports System.Globalization
Imports System.Windows.Data

''' <summary>
''' Converts between a time-span value and its whole number of minutes for WPF bindings: Convert
''' parses the value's text, and ConvertBack builds a TimeSpan from a number.
''' </summary>
Public Class TimeSpanToMinsConverter
    Implements IValueConverter

    Public Function Convert(value As Object, _
                            targetType As System.Type, _
                            parameter As Object, _
                            culture As System.Globalization.CultureInfo) As Object _
                        Implements System.Windows.Data.IValueConverter.Convert
        Dim v As TimeSpan
        ' Parsing the text means either a TimeSpan or a string such as "0:45" is accepted.
        If TimeSpan.TryParse(value.ToString, v) Then
            ' Whole total minutes, so 1:30:00 gives 90.
            Return CLng(Math.Truncate(v.TotalMinutes))
        Else
            ' UnsetValue tells the binding that no value was produced, so the target uses its
            ' fallback.
            Return DependencyProperty.UnsetValue
        End If
    End Function

    Public Function ConvertBack(value As Object, _
                                targetType As System.Type, _
                                parameter As Object, _
                                culture As System.Globalization.CultureInfo) As Object _
                            Implements System.Windows.Data.IValueConverter.ConvertBack
        ' CInt rounds half to even, so an input of 2.5 gives 2 minutes.
        Return TimeSpan.FromMinutes(CInt(value))
    End Function

End Class
