' Maps a point in time to an x offset in the segue editor, proportional to its distance from the
' first visible time, and then optionally clamps it. An optional sixth Double gives a minimum and
' an optional seventh Double gives a maximum. The minimum is applied first and the maximum second,
' so the maximum wins if the two cross.
Imports System.Globalization
Imports System.Windows
Imports System.Windows.Data

Class SegueEditorTimeToPositionMultiValueConverter
    Implements IMultiValueConverter
    Public Function Convert(ByVal values() As Object, ByVal targetType As System.Type, ByVal parameter As Object, ByVal culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IMultiValueConverter.Convert
        If values.Count < 5 Then
            Return DependencyProperty.UnsetValue
        End If
        If Not TypeOf values(1) Is TimeSpan Then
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

        Dim time As Long = CType(values(1), TimeSpan).Ticks
        Dim firstVisibleTime As Long = CType(values(2), TimeSpan).Ticks
        ' Floored at one tick so the division below keeps a nonzero divisor.
        Dim visibleLength As Long = Max(CType(values(3), TimeSpan).Ticks, 1)
        Dim itemWidth As Double = CType(values(4), Double)

        ' Times before the first visible time give negative offsets. For example, time 5 s, first
        ' visible 10 s, length 20 s and width 400 give 400 * (-5 / 20) = -100.
        Dim result As Double = itemWidth * ((time - firstVisibleTime) / visibleLength)

        ' Each clamp is applied only when its slot is present and holds a Double, so shorter
        ' bindings get the unclamped value.
        If values.Count >= 6 AndAlso TypeOf values(5) Is Double Then
            Dim minimumPosition As Double = CType(values(5), Double)
            result = Max(result, minimumPosition)
        End If

        If values.Count >= 7 AndAlso TypeOf values(6) Is Double Then
            Dim maximumPosition As Double = CType(values(6), Double)
            result = Min(result, maximumPosition)
        End If

        Return result
    End Function

    Public Function ConvertBack(ByVal value As Object, ByVal targetTypes() As System.Type, ByVal parameter As Object, ByVal culture As System.Globalization.CultureInfo) As Object() Implements System.Windows.Data.IMultiValueConverter.ConvertBack
        Throw New NotImplementedException
    End Function

End Class
