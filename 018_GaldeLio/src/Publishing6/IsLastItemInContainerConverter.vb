Imports System.Globalization
Imports System.Windows

Imports System.Windows.Controls
Imports System.Windows.Data

Namespace Publishing6
''' <summary>Determines whether an item container is the last item of its ItemsControl.</summary>
''' <remarks></remarks>
Public Class IsLastItemInContainerConverter
    Implements IValueConverter

    ''' <summary>Checks whether the container is the last one in its ItemsControl.</summary>
    ''' <param name="value">The item container, as a DependencyObject.</param>
    ''' <returns> Returns True if the container is the last item, otherwise False.</returns>
    Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
        ' The value must be an item container; other types throw on the cast.
        Dim item As DependencyObject = CType(value, DependencyObject)

        Dim ic As ItemsControl = ItemsControl.ItemsControlFromItemContainer(item)
        ' A container that is not inside an ItemsControl is reported as not last.
        If (ic Is Nothing) Then Return False
        ' With three items, only the container at index 2 gives True. A container the generator
        ' does not know gives -1, which equals Count - 1 only when the list is empty.
        Return (ic.ItemContainerGenerator.IndexFromContainer(item) =
         ic.Items.Count - 1)
    End Function

    ''' <summary>Not currently Implemented</summary>
    ''' <exception cref="NotImplementedException">Not currently implemented</exception>
    Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
        Throw New NotImplementedException()
    End Function
End Class
End Namespace
