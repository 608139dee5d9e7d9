' Passes values to the target unchanged, and turns empty input back into Nothing so that clearing
' a field can write a null into a nullable property.
Imports System.Globalization
Imports System.Windows.Data

Public Class NullableValueConverter
    Implements IValueConverter

    Public Function Convert(value As Object, _
                            targetType As System.Type, _
                            parameter As Object, _
                            culture As System.Globalization.CultureInfo) As Object _
                        Implements System.Windows.Data.IValueConverter.Convert

        Return value

    End Function

    Public Function ConvertBack(value As Object, _
                                targetType As System.Type, _
                                parameter As Object, _
                                culture As System.Globalization.CultureInfo) As Object _
                            Implements System.Windows.Data.IValueConverter.ConvertBack
        ' Anything whose string form is empty counts as empty, so "" becomes Nothing. A string of
        ' spaces is not empty and is returned as is.
        If value Is Nothing OrElse String.IsNullOrEmpty(value.ToString) Then
            Return Nothing
        End If
        Return value
    End Function

End Class
