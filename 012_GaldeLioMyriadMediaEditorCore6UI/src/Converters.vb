' Three WPF multi-value converters look up a station attribute by its number for display. The
' first binding value is the attribute number and the second is the list of StationAttribute
' objects to search. Each Convert returns one of three things: the matching attribute itself, a
' brush of its back colour, or its description. Each returns DependencyProperty.UnsetValue when
' the inputs are missing or of the wrong kind. ConvertBack throws in all three, so bindings that
' use them only carry values from source to target.
Imports System.Globalization
Imports System.Windows
Imports System.Windows.Data
Imports System.Windows.Media
Imports GaldeLio.MyriadMediaEngineCore6

''' <summary>
''' Convert that turns an attribute ID into an attribute
''' </summary>
Public Class MediaEditorAttributeConverter
    Implements IMultiValueConverter

    ''' <summary>
    ''' Expects values(0) to be the number and values(1) an IList(Of StationAttribute), so the
    ''' MultiBinding must list its bindings in that order.
    ''' </summary>
    Public Function Convert(values() As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IMultiValueConverter.Convert

        If values Is Nothing OrElse values.Count < 2 OrElse Not IsNumeric(values(0)) OrElse TypeOf values(1) IsNot IList(Of GaldeLio.MyriadMediaEngineCore6.StationAttribute) Then
            Return DependencyProperty.UnsetValue
        End If

        ' This is an implicit conversion, so a numeric string such as "2.6" passes the IsNumeric
        ' check above and becomes 3 here.
        Dim _id As Integer = values(0)
        Dim _list As IList(Of GaldeLio.MyriadMediaEngineCore6.StationAttribute) = values(1)

        ' FirstOrDefault returns Nothing when no attribute has that number, so the target then
        ' gets Nothing rather than UnsetValue, and the binding's FallbackValue is not used.
        Return _list?.FirstOrDefault(Function(attribute) attribute.AttributeNumber = _id)

    End Function

    Public Function ConvertBack(value As Object, targetTypes() As Type, parameter As Object, culture As CultureInfo) As Object() Implements IMultiValueConverter.ConvertBack
        Throw New NotImplementedException()
    End Function
End Class

''' <summary>
''' Convert that turns an attribute ID into an attribute colour
''' </summary>
Public Class MediaEditorAttributeColorConverter
    Implements IMultiValueConverter

    Public Function Convert(values() As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IMultiValueConverter.Convert

        If values Is Nothing OrElse values.Count < 2 OrElse Not IsNumeric(values(0)) OrElse TypeOf values(1) IsNot IList(Of GaldeLio.MyriadMediaEngineCore6.StationAttribute) Then
            Return DependencyProperty.UnsetValue
        End If

        Dim _id As Integer = values(0)
        Dim _list As IList(Of GaldeLio.MyriadMediaEngineCore6.StationAttribute) = values(1)

        ' The null-conditional chain yields an empty Color? when no attribute matches, which the
        ' check below turns into UnsetValue.
        Dim backColor As Color? = _list?.FirstOrDefault(Function(attribute) attribute.AttributeNumber = _id)?.BackColor

        If Not backColor.HasValue Then
            ' UnsetValue lets the binding fall back to its FallbackValue or to the property's
            ' default.
            Return DependencyProperty.UnsetValue
        Else
            Return New SolidColorBrush(backColor.Value)
        End If

    End Function

    Public Function ConvertBack(value As Object, targetTypes() As Type, parameter As Object, culture As CultureInfo) As Object() Implements IMultiValueConverter.ConvertBack
        Throw New NotImplementedException()
    End Function
End Class

''' <summary>
''' Convert that turns an attribute ID into an attribute name
''' </summary>
Public Class MediaEditorAttributeNameConverter
    Implements IMultiValueConverter

    Public Function Convert(values() As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IMultiValueConverter.Convert

        If values Is Nothing OrElse values.Count < 2 OrElse Not IsNumeric(values(0)) OrElse TypeOf values(1) IsNot IList(Of GaldeLio.MyriadMediaEngineCore6.StationAttribute) Then
            Return DependencyProperty.UnsetValue
        End If

        Dim _id As Integer = values(0)
        Dim _list As IList(Of GaldeLio.MyriadMediaEngineCore6.StationAttribute) = values(1)

        ' An unmatched number gives Nothing, as in the attribute converter.
        Return _list?.FirstOrDefault(Function(attribute) attribute.AttributeNumber = _id)?.Description

    End Function

    Public Function ConvertBack(value As Object, targetTypes() As Type, parameter As Object, culture As CultureInfo) As Object() Implements IMultiValueConverter.ConvertBack
        Throw New NotImplementedException()
    End Function
End Class
