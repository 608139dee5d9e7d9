' Takes an item container and reports whether it is the last item of the ItemsControl that
' generated it.
Imports System.Globalization
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Data


Namespace MyriadNewsDatabaseCore6
Public Class IsLastItemInContainerConverter
    Implements IValueConverter

    Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
        Dim item As DependencyObject
        ' DirectCast throws InvalidCastException when the bound value is not a DependencyObject,
        ' such as a data item rather than its container.
        item = DirectCast(value, DependencyObject)
        Dim owner As ItemsControl = ItemsControl.ItemsControlFromItemContainer(item)

        ' An element that no ItemsControl generated has no owner, so it simply counts as not last.
        If owner Is Nothing Then Return False

        ' With 5 items, the container at index 4 gives True and the others give False.
        Return owner.ItemContainerGenerator.IndexFromContainer(item) = owner.Items.Count - 1

    End Function

    Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
        Throw New NotImplementedException()
    End Function
End Class
End Namespace
