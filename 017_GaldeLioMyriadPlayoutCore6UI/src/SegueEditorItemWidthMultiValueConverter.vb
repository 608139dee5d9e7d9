' Turns a segue item's display length into a pixel width by scaling it against the editor's
' visible time span and the control width. The item's whole length is used, not just its visible
' part. The result can therefore exceed the control width when the item is longer than the visible
' window.
Imports System.Globalization
Imports System.Windows
Imports System.Windows.Data

Class SegueEditorItemWidthMultiValueConverter
    Implements IMultiValueConverter
    Public Function Convert(ByVal values() As Object, ByVal targetType As System.Type, ByVal parameter As Object, ByVal culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IMultiValueConverter.Convert
        If values.Count < 5 Then
            Return DependencyProperty.UnsetValue
        End If


        If Not TypeOf values(0) Is SegueEditorItem Then
            Return DependencyProperty.UnsetValue
        End If
        If Not TypeOf values(1) Is TimeSpan Then
            Return DependencyProperty.UnsetValue
        End If
        If Not TypeOf values(2) Is Double Then
            Return DependencyProperty.UnsetValue
        End If
        If Not TypeOf values(3) Is TimeSpan Then
            Return DependencyProperty.UnsetValue
        End If
        If Not TypeOf values(4) Is TimeSpan Then
            Return DependencyProperty.UnsetValue
        End If

        Dim item As SegueEditorItem = CType(values(0), SegueEditorItem)
        ' At least one tick, so the division below always has a nonzero divisor.
        Dim visibleLength As TimeSpan = Max(CType(values(1), TimeSpan), TimeSpan.FromTicks(1))
        Dim controlWidth As Double = CType(values(2), Double)
        Dim partialMediaItemLength As TimeSpan = item.DisplayLength()
        ' A zero-length item gives UnsetValue rather than a width of zero.
        If partialMediaItemLength.Ticks = 0 Then
            Return DependencyProperty.UnsetValue
        Else
            ' Ticks are divided as Doubles. For example, a 5 s item in a 20 s window over 800 px
            ' gives 800 * (5 / 20) = 200 px.
            Return controlWidth * (partialMediaItemLength.Ticks / visibleLength.Ticks)
        End If
    End Function

    Public Function ConvertBack(ByVal value As Object, ByVal targetTypes() As System.Type, ByVal parameter As Object, ByVal culture As System.Globalization.CultureInfo) As Object() Implements System.Windows.Data.IMultiValueConverter.ConvertBack
        Throw New NotImplementedException
    End Function
End Class
