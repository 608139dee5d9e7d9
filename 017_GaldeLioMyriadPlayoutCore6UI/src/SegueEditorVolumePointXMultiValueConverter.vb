' Places a volume point horizontally within a segue item's drawn area. The point's time, measured
' from the media's start, is scaled by the item width over the editor's visible length. When the
' item starts before the editor's first visible time, the offset is measured from that first
' visible time rather than from the item's start.
Imports System.Globalization
Imports System.Windows
Imports System.Windows.Data

Class SegueEditorVolumePointXMultiValueConverter
    Implements IMultiValueConverter
    Public Function Convert(ByVal values() As Object, ByVal targetType As System.Type, ByVal parameter As Object, ByVal culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IMultiValueConverter.Convert
        If values.Count < 4 Then
            Return DependencyProperty.UnsetValue
        End If

        If Not TypeOf values(0) Is TimeSpan Then
            Return DependencyProperty.UnsetValue
        End If
        If Not TypeOf values(1) Is SegueEditorItem Then
            Return DependencyProperty.UnsetValue
        End If
        If Not TypeOf values(2) Is SegueEditor Then
            Return DependencyProperty.UnsetValue
        End If
        If Not TypeOf values(3) Is Double Then
            Return DependencyProperty.UnsetValue
        End If
        Dim time As TimeSpan = CType(values(0), TimeSpan)
        Dim item As SegueEditorItem = CType(values(1), SegueEditorItem)
        Dim segueEditor As SegueEditor = CType(values(2), SegueEditor)
        Dim itemWidth As Double = CType(values(3), Double)
        ' A zero item width yields UnsetValue rather than a position of zero.
        If itemWidth.Equals(0.0) Then
            Return DependencyProperty.UnsetValue
        End If

        With segueEditor
            ' Falls back to zero when the item has no log item, media item or media length; the
            ' time is then used as it stands.
            Dim mediaStart As TimeSpan = If(item?.LogItem?.MediaItem?.MediaLength IsNot Nothing, item.LogItem.MediaItem.MediaLength.Start, TimeSpan.Zero)
            If item.StartTimeInSegue >= .FirstVisibleTime Then
                Return itemWidth * (time - mediaStart).Ticks / .VisibleLength.Ticks
            Else
                ' Example: the item starts at 5 s, the first visible time is 10 s, and the point
                ' is 8 s into media starting at 0. That gives 5 + 8 - 10 = 3 s past the window
                ' edge, scaled by width over visible length.
                Return itemWidth * ((item.StartTimeInSegue + (time - mediaStart)) - segueEditor.FirstVisibleTime).Ticks / .VisibleLength.Ticks
            End If
        End With
    End Function

    Public Function ConvertBack(ByVal value As Object, ByVal targetTypes() As System.Type, ByVal parameter As Object, ByVal culture As System.Globalization.CultureInfo) As Object() Implements System.Windows.Data.IMultiValueConverter.ConvertBack
        Throw New NotImplementedException
    End Function
End Class
