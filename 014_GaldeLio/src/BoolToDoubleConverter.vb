Imports System.Globalization
Imports System.Windows.Data

<ValueConversion(GetType(Boolean), GetType(Double))>
Public Class BoolToDoubleConverter
    Implements IValueConverter

    Public Function Convert(value As Object, _
                            targetType As Type, _
                            parameter As Object, _
                            culture As CultureInfo) As Object _
                        Implements IValueConverter.Convert
        Try
            ' The ConverterParameter supplies the True result, so parameter "0.5" gives 0.5. False
            ' always gives 0.0. A non-Boolean value or non-numeric parameter gives UnsetValue.
            Return If(CBool(value), System.Convert.ToDouble(parameter, CultureInfo.InvariantCulture), 0.0)
        Catch ex As Exception
            Return DependencyProperty.UnsetValue
        End Try
    End Function

    Public Function ConvertBack(value As Object, _
                                targetType As Type, _
                                parameter As Object, _
                                culture As CultureInfo) As Object _
                            Implements IValueConverter.ConvertBack
        'don't think it should be sent back to a boolean; and can't say it would have been 0 if it was false
        Return Nothing
    End Function

End Class
