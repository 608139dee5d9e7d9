Imports System.Globalization
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Data

Namespace Publishing6
''' <summary>Converts a Boolean to a grid row height that is 1* or 0</summary>
''' <remarks></remarks>
<ValueConversion(GetType(Boolean), GetType(GridLength))>
Public Class BoolToGridRowHeightConverter
    Implements IValueConverter

    ''' <summary>Returns a grid length of "1*" for True, otherwise "0".</summary>
    ''' <param name="value">a bool</param>
    ''' <returns>True returns a grid height of 1*, False returns a grid height of 0.</returns>
    Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
        ' CBool accepts Booleans, numbers and "True"/"False" strings. Nothing gives False and
        ' collapses the row to 0, while True lets the row fill the remaining space.
        Return If(CBool(value), New GridLength(1, GridUnitType.Star), New GridLength(0))
    End Function

    ''' <summary>Not supported; returns Nothing.</summary>
    Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
        ' Nothing is handed back to the source.
        Return Nothing
    End Function
End Class
End Namespace
