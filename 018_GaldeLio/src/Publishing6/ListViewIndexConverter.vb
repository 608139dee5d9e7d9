Imports System.Windows.Controls
Imports System.Windows
Imports System.Globalization
Imports System.Windows.Data

Namespace Publishing6
''' <summary>Converts a ListViewItem to its index within its ListView.</summary>
''' <remarks></remarks>
Public Class ListViewIndexConverter
    Implements IValueConverter

    ''' <summary>Returns the index of the item in its ListView, plus an optional numeric offset given as the parameter.</summary>
    ''' <param name="value">a ListViewItem </param>
    ''' <returns> Returns the index of the value in its ListView, as a string.</returns>
    Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
        ' The value must be a ListViewItem; other types throw on the cast.
        Dim listViewItem As ListViewItem = CType(value, ListViewItem)
        Dim listView As ListView = TryCast(ItemsControl.ItemsControlFromItemContainer(listViewItem), ListView)
        ' Items outside a ListView give UnsetValue, so the binding falls back.
        If listView Is Nothing Then Return DependencyProperty.UnsetValue
        Dim Offset As Integer = 0
        ' A parameter of "1" numbers rows from 1. A numeric but non-integer parameter such as
        ' "1.5" fails TryParse, which leaves the offset at 0.
        If parameter IsNot Nothing AndAlso IsNumeric(parameter) Then Integer.TryParse(CStr(parameter), Offset)
        ' The result is a string; index 4 with offset 1 gives "5".
        Return (Offset + listView.ItemContainerGenerator.IndexFromContainer(listViewItem)).ToString()
    End Function

    ''' <summary>Not currently Implemented</summary>
    ''' <exception cref="NotImplementedException">Not currently implemented</exception>
    Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
        Throw New NotImplementedException()
    End Function
End Class
End Namespace
