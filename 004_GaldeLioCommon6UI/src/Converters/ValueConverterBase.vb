Imports System.Windows.Data
Imports System.Windows.Markup

Namespace Converters
    ''' <summary>
    ''' Base of the converters that XAML uses as markup extensions: {Converters:Name} hands out one
    ''' shared instance of T. ConvertBack is not supported unless a converter overrides it.
    ''' </summary>
    Public MustInherit Class ValueConverterBase(Of T As {ValueConverterBase(Of T), New})
        Inherits MarkupExtension
        Implements IValueConverter

        Private Shared _Instance As T

        Public Overrides Function ProvideValue(serviceProvider As IServiceProvider) As Object
            If _Instance Is Nothing Then _Instance = New T()
            Return _Instance
        End Function

        Public MustOverride Function Convert(value As Object, targetType As Type, parameter As Object, culture As Globalization.CultureInfo) As Object Implements IValueConverter.Convert

        Public Overridable Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As Globalization.CultureInfo) As Object Implements IValueConverter.ConvertBack
            Throw New NotSupportedException()
        End Function

    End Class
End Namespace
