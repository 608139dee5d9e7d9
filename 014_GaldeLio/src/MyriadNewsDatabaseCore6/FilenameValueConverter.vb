' Shows only the bare file name of a string path. For example, "C:\media\intro.wav" becomes
' "intro".
Imports System.Globalization
Imports System.IO
Imports System.Windows
Imports System.Windows.Data

Namespace MyriadNewsDatabaseCore6
Public Class FilenameValueConverter
    Implements IValueConverter

    Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
        If TypeOf value Is String Then
            Return Path.GetFileNameWithoutExtension(CType(value, String))
        End If

        ' Non-string values, Nothing included, give UnsetValue so the binding falls back.
        ' ConvertBack does the same.
        Return DependencyProperty.UnsetValue
    End Function

    Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
        Return DependencyProperty.UnsetValue
    End Function


End Class
End Namespace
