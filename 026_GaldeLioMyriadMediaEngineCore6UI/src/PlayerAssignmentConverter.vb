' Converts a Boolean source to an integer target, with True becoming 1 and False becoming 0.
' Converting back gives True only for 1.
Imports System.Globalization
Imports System.Windows
Imports System.Windows.Data

Public Class PlayerAssignmentConverter
    Implements IValueConverter

    Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
        If TypeOf value Is Boolean Then
            Return IIf(CBool(value), 1, 0)
        End If

        ' Non-Boolean input returns UnsetValue, so the binding uses its FallbackValue or the
        ' target's default.
        Return DependencyProperty.UnsetValue
    End Function

    Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
        If TypeOf value Is Integer Then
            Return value = 1
        Else
            Return False
        End If
    End Function
End Class
