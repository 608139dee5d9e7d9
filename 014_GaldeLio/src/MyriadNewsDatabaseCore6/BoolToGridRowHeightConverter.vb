' Turns a Boolean binding source into a WPF grid row height, so a row either takes its star share
' of the free space or collapses to nothing. Converting back is not supported and returns Nothing.
Imports System.Globalization
Imports System.Windows
Imports System.Windows.Data

Namespace MyriadNewsDatabaseCore6
<ValueConversion(GetType(Boolean), GetType(GridLength))>
Public Class BoolToGridRowHeightConverter
    Implements IValueConverter

    Public Function Convert(ByVal value As Object, ByVal targetType As Type, ByVal parameter As Object, ByVal culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.Convert
        ' True gives 1* (one share of the space left over), and anything that converts to False
        ' gives a fixed height of 0.
        Return If(CBool(value), New GridLength(1, GridUnitType.Star), New GridLength(0))
    End Function

    Function ConvertBack(ByVal value As System.Object, ByVal targetType As System.Type, ByVal parameter As System.Object, ByVal culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.ConvertBack
        Return Nothing
    End Function

End Class
End Namespace
