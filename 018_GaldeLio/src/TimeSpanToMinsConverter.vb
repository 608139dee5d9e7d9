Imports System.Globalization
Imports System.Windows.Data

''' <summary>
''' Converts between a TimeSpan value and its whole number of minutes for WPF bindings: Convert
''' parses the value's text and truncates its total minutes, and ConvertBack builds a TimeSpan from
''' a minute count.
''' </summary>
Public Class TimeSpanToMinsConverter
	Implements IValueConverter

	Public Function Convert(ByVal value As Object, ByVal targetType As System.Type, ByVal parameter As Object, ByVal culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.Convert
		Dim result As TimeSpan = Nothing

		If TimeSpan.TryParse(value.ToString, result) Then
			' Whole total minutes, so "01:30:00" shows 90. A Nothing
			' value throws on ToString.
			Return CLng(Math.Truncate(result.TotalMinutes))
		Else
			' Text that doesn't parse as a TimeSpan makes the binding use its fallback or default
			' value instead of a number.
			Return System.Windows.DependencyProperty.UnsetValue
		End If
	End Function

	Public Function ConvertBack(ByVal value As Object, ByVal targetType As System.Type, ByVal parameter As Object, ByVal culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.ConvertBack
		' CInt rounds, so 90.4 gives 01:30:00.
		Return TimeSpan.FromMinutes(CInt(value))
	End Function
End Class
