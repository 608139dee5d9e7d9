' Strips the folder and extension from a bound file path string for display. Any value that is not
' a string gives DependencyProperty.UnsetValue, so the binding falls back to its FallbackValue or
' default.
Imports System.Globalization
Imports System.IO
Imports System.Windows
Imports System.Windows.Data

Namespace Publishing6
''' <summary>
''' ValueConverter that takes a filename and outputs it without its extension
''' </summary>
Public Class FilenameValueConverter
    Implements IValueConverter

#Region "IValueConverter Implementation"
    Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements System.Windows.Data.IValueConverter.Convert
        If TypeOf value Is String Then
            Return Path.GetFileNameWithoutExtension(CStr(value))
        End If

        Return DependencyProperty.UnsetValue
    End Function

    ''' <summary>
    ''' Editing back is not supported. Returning UnsetValue means no value was produced, so the
    ''' bound source is left unchanged.
    ''' </summary>
    Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements System.Windows.Data.IValueConverter.ConvertBack
        Return DependencyProperty.UnsetValue
    End Function
#End Region

End Class
End Namespace
