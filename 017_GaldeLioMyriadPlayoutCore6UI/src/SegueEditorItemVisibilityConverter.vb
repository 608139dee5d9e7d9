' Decides whether a segue item is shown in the editor's visible time window. The binding supplies
' the item, the editor, and the window's start and length. The item is collapsed when it lies
' wholly outside that window. Input that is missing or of the wrong type yields UnsetValue, so the
' binding falls back to its default instead of throwing.
Imports System.Globalization
Imports System.Windows
Imports System.Windows.Data

Class SegueEditorItemVisibilityConverter
    Implements IMultiValueConverter
    Public Function Convert(ByVal values() As Object, ByVal targetType As System.Type, ByVal parameter As Object, ByVal culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IMultiValueConverter.Convert
        ' A short array or any slot of the wrong type returns UnsetValue before any cast, so a
        ' binding that is still resolving never raises a cast error.
        If values.Count < 6 Then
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
        If Not TypeOf values(4) Is TimeSpan Then
            Return DependencyProperty.UnsetValue
        End If
        If Not TypeOf values(5) Is TimeSpan Then
            Return DependencyProperty.UnsetValue
        End If

        Dim item As SegueEditorItem = CType(values(0), SegueEditorItem)
        Dim segueEditor As SegueEditor = CType(values(1), SegueEditor)
        Dim startPosition As TimeSpan = CType(values(2), TimeSpan)
        ' Clamped to one tick, so a zero or negative visible length still gives a window with some
        ' extent.
        Dim visibleLength As TimeSpan = Max(CType(values(3), TimeSpan), TimeSpan.FromTicks(1))

        Dim partStart As TimeSpan = item.StartTimeInSegue
        Dim partEnd As TimeSpan = item.EndTimeInSegue

        ' An item that only touches an edge stays visible: with a window of 10 s to 40 s, an item
        ' ending exactly at 10 s or starting exactly at 40 s passes both tests.
        If partEnd < startPosition Then
            'Part ends before the waveformcontrol does
            Return Visibility.Collapsed
        End If

        If partStart > startPosition + visibleLength Then
            'Part begins after the waveformcontrol ends
            Return Visibility.Collapsed
        End If

        Return Visibility.Visible
    End Function

    Public Function ConvertBack(ByVal value As Object, ByVal targetTypes() As System.Type, ByVal parameter As Object, ByVal culture As System.Globalization.CultureInfo) As Object() Implements System.Windows.Data.IMultiValueConverter.ConvertBack
        Throw New NotImplementedException
    End Function
End Class
