' Returns, as a TimeSpan, how much of a segue item lies inside the editor's visible window. It
' trims the visible length by the gaps on either side of the item, reading the window bounds from
' the editor itself.
Imports System.Globalization
Imports System.Windows
Imports System.Windows.Data

Class SegueEditorWaveformLengthMultiValueConverter
    Implements IMultiValueConverter
    Public Function Convert(ByVal values() As Object, ByVal targetType As System.Type, ByVal parameter As Object, ByVal culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IMultiValueConverter.Convert
        If values.Count < 2 Then
            Return DependencyProperty.UnsetValue
        End If

        If Not TypeOf values(0) Is SegueEditorItem Then
            Return DependencyProperty.UnsetValue
        End If
        If Not TypeOf values(1) Is SegueEditor Then
            Return DependencyProperty.UnsetValue
        End If

        Dim item As SegueEditorItem = CType(values(0), SegueEditorItem)
        Dim segueEditor As SegueEditor = CType(values(1), SegueEditor)

        ' Each gap is floored at zero, but the result is not clamped and no overlap test precedes
        ' it. Example: window 0 s to 30 s, item 10 s to 20 s gives 30 - (10 + 10) = 10 s.
        Return segueEditor.VisibleLength - (Max(item.StartTimeInSegue - segueEditor.FirstVisibleTime, TimeSpan.Zero) + Max(segueEditor.LastVisibleTime - item.EndTimeInSegue, TimeSpan.Zero))
    End Function

    Public Function ConvertBack(ByVal value As Object, ByVal targetTypes() As System.Type, ByVal parameter As Object, ByVal culture As System.Globalization.CultureInfo) As Object() Implements System.Windows.Data.IMultiValueConverter.ConvertBack
        Throw New NotImplementedException
    End Function
End Class
