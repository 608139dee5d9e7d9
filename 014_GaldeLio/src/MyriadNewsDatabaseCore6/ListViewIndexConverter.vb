' Shows a ListViewItem's position in its ListView as text, counting from zero unless a numeric
' ConverterParameter adds an offset.
Imports System.Globalization
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Data

Namespace MyriadNewsDatabaseCore6
Public Class ListViewIndexConverter
    Implements IValueConverter

    Public Function Convert(ByVal value As Object, ByVal targetType As Type, ByVal parameter As Object, ByVal culture As CultureInfo) As Object Implements IValueConverter.Convert
        'The list-view is the owner of the items and their container generator.
        Dim item As ListViewItem = DirectCast(value, ListViewItem)
        ' The DirectCast above throws for anything that is not a ListViewItem. An item whose owner
        ' is not a ListView gives UnsetValue.
        Dim listView As ListView = TryCast(ItemsControl.ItemsControlFromItemContainer(item), ListView)

        If listView Is Nothing Then
            Return DependencyProperty.UnsetValue
        Else
            Dim offset As Integer = 0

            ' The offset stays 0 when the parameter is missing or does not parse as a whole
            ' number. For example, "1.5" passes IsNumeric but fails Integer.TryParse. With
            ' parameter "1", the third item (index 2) shows "3". A container that the generator
            ' does not know has index -1.
            If parameter IsNot Nothing AndAlso IsNumeric(parameter) Then
                Integer.TryParse(CType(parameter, String), offset)
            End If

            'With offset we can count from one (for example)
            Return (offset + listView.ItemContainerGenerator.IndexFromContainer(item)).ToString()
        End If
    End Function

    Public Function ConvertBack(ByVal value As Object, ByVal targetType As Type, ByVal parameter As Object, ByVal culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
        Throw New NotImplementedException()
    End Function
End Class
End Namespace
