Imports System.Globalization

''' <summary>
''' Draws the split-artist-names button's icon from the button's size (height, width...): a box cut
''' in two, as an image the size of the smallest value given.
''' </summary>
Public Class PathFabricConverter
    Implements IMultiValueConverter

    Public Function Convert(values() As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IMultiValueConverter.Convert
        Dim size As Double = values.OfType(Of Double).Where(Function(v) v > 0 AndAlso Not Double.IsNaN(v) AndAlso Not Double.IsInfinity(v)).DefaultIfEmpty(16).Min()
        Dim geometry As New GeometryGroup
        geometry.Children.Add(New RectangleGeometry(New Rect(0, 0, size, size)))
        geometry.Children.Add(New LineGeometry(New Point(size / 2, 0), New Point(size / 2, size)))
        Dim image As New DrawingImage(New GeometryDrawing(Nothing, New Pen(Brushes.Gray, Math.Max(1, size / 12)), geometry))
        image.Freeze()
        Return image
    End Function

    Public Function ConvertBack(value As Object, targetTypes() As Type, parameter As Object, culture As CultureInfo) As Object() Implements IMultiValueConverter.ConvertBack
        Throw New NotSupportedException()
    End Function

End Class
