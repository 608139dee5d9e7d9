' Yields True when the bound value is not Nothing. Reverse conversion is not supported and throws.
Imports System.Globalization
Imports System.Windows.Data

Public Class ObjectHasValueConverter
    Implements IValueConverter

    Public Function Convert(value As Object, _
                            targetType As System.Type, _
                            parameter As Object, _
                            culture As System.Globalization.CultureInfo) As Object _
                        Implements System.Windows.Data.IValueConverter.Convert
        ' Only a null reference counts as having no value, so an empty string or a zero still
        ' gives True.
        Return value IsNot Nothing
    End Function

    Public Function ConvertBack(value As Object, _
                                targetType As System.Type, _
                                parameter As Object, _
                                culture As System.Globalization.CultureInfo) As Object _
                            Implements System.Windows.Data.IValueConverter.ConvertBack
        Throw New NotImplementedException()
    End Function

End Class
