Imports System.Windows
Imports System.Windows.Data

Namespace ContactCollectionUi

    ''' <summary>
    ''' Shows an element for a True flag or a text that is not empty, and collapses it otherwise.
    ''' A ConverterParameter of True inverts the result.
    ''' </summary>
    Public Class BooleanToVisibilityConverter
        Implements IValueConverter

        Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As Globalization.CultureInfo) As Object Implements IValueConverter.Convert
            Dim show As Boolean
            If TypeOf value Is String Then
                show = Not String.IsNullOrEmpty(CStr(value))
            Else
                show = TypeOf value Is Boolean AndAlso CBool(value)
            End If
            Dim invert As Boolean = False
            If parameter IsNot Nothing Then Boolean.TryParse(parameter.ToString(), invert)
            If invert Then show = Not show
            Return If(show, Visibility.Visible, Visibility.Collapsed)
        End Function

        Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As Globalization.CultureInfo) As Object Implements IValueConverter.ConvertBack
            Throw New NotSupportedException()
        End Function

    End Class

End Namespace
