Imports System.Windows
Imports System.Windows.Data

Namespace MediaImportWizard

    ''' <summary>
    ''' Shows a wizard page only while it is the current one: the bound value is the current page's
    ''' type, the parameter the page's own type.
    ''' </summary>
    Public Class WizardPagesVisibilityConverter
        Implements IValueConverter

        Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As Globalization.CultureInfo) As Object Implements IValueConverter.Convert
            Return If(value IsNot Nothing AndAlso value.Equals(parameter), Visibility.Visible, Visibility.Collapsed)
        End Function

        Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As Globalization.CultureInfo) As Object Implements IValueConverter.ConvertBack
            Return DependencyProperty.UnsetValue
        End Function
    End Class

End Namespace
