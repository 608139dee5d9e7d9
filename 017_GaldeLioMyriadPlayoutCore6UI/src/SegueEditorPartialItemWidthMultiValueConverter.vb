' Computes the pixel width of only the part of a segue item that falls inside the editor's visible
' window, clipping both ends against the window's start and length. An item wholly outside the
' window gives UnsetValue, and so does an item with nothing left after clipping; the binding then
' uses its fallback. Otherwise the clipped span, as a fraction of the visible length, is scaled by
' the control width.
Imports System.Globalization
Imports System.Windows
Imports System.Windows.Data

Class SegueEditorPartialItemWidthMultiValueConverter
    Implements IMultiValueConverter
    Public Function Convert(ByVal values() As Object, ByVal targetType As System.Type, ByVal parameter As Object, ByVal culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IMultiValueConverter.Convert
        If values.Count < 5 Then
            Return DependencyProperty.UnsetValue
        End If

        If Not TypeOf values(0) Is SegueEditorItem Then
            Return DependencyProperty.UnsetValue
        End If
        If Not TypeOf values(1) Is SegueEditor Then
            Return DependencyProperty.UnsetValue
        End If
        If Not TypeOf values(2) Is TimeSpan Then
            Return DependencyProperty.UnsetValue
        End If
        If Not TypeOf values(3) Is TimeSpan Then
            Return DependencyProperty.UnsetValue
        End If
        If Not TypeOf values(4) Is Double Then
            Return DependencyProperty.UnsetValue
        End If
        If Not TypeOf values(5) Is TimeSpan Then
            Return DependencyProperty.UnsetValue
        End If
        If Not TypeOf values(6) Is TimeSpan Then
            Return DependencyProperty.UnsetValue
        End If

        Dim item As SegueEditorItem = CType(values(0), SegueEditorItem)
        Dim segueEditor As SegueEditor = CType(values(1), SegueEditor)
        Dim startPosition As TimeSpan = CType(values(2), TimeSpan)
        Dim visibleLength As TimeSpan = Max(CType(values(3), TimeSpan), TimeSpan.FromTicks(1))
        Dim controlWidth As Double = CType(values(4), Double)

        Dim partStart As TimeSpan = item.StartTimeInSegue
        Dim partEnd As TimeSpan = item.EndTimeInSegue

        ' Same overlap tests as the visibility converter, so the width and the visibility agree on
        ' which items are outside the window.
        If partEnd < startPosition Then
            'Part ends before the waveformcontrol does
            Return DependencyProperty.UnsetValue
        End If

        If partStart > startPosition + visibleLength Then
            'Part begins after the waveformcontrol ends
            Return DependencyProperty.UnsetValue
        End If

        ' Subtracts two gaps from the window, each floored at zero: the gap before the item starts
        ' and the gap after it ends. Example: window 10 s to 40 s, item 5 s to 25 s: the gaps are
        ' max(-5, 0) = 0 and max(15, 0) = 15, so 30 - 15 = 15 s is visible.
        Dim partialMediaItemLength As TimeSpan = visibleLength - (Max(partStart - startPosition, TimeSpan.Zero) + Max(startPosition + visibleLength - partEnd, TimeSpan.Zero))

        ' An item that only touches a window edge clips to zero here. For example, an item ending
        ' at 10 s in a 10 s to 40 s window leaves 30 - 30 = 0, so it gets UnsetValue.
        If partialMediaItemLength.Ticks = 0 Then
            Return DependencyProperty.UnsetValue
        Else
            Return controlWidth * (partialMediaItemLength.Ticks / visibleLength.Ticks)
        End If
    End Function

    Public Function ConvertBack(ByVal value As Object, ByVal targetTypes() As System.Type, ByVal parameter As Object, ByVal culture As System.Globalization.CultureInfo) As Object() Implements System.Windows.Data.IMultiValueConverter.ConvertBack
        Throw New NotImplementedException
    End Function
End Class
