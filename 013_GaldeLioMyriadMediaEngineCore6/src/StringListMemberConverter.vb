' Shows the list entry at the index held by the first binding, using the list from the second
' binding. Any list is accepted: entries that are not strings are turned into text, and null
' entries become empty strings. Missing or unreadable inputs give Fallback. An index outside the
' list gives OutOfRangeFallback when it is set, and Fallback otherwise. ConvertBack only writes
' the index.
Imports System.Globalization
Imports System.Windows.Data

''' <summary>
'''     A converter that given a binding to an option from a list and a binding to the list itself, will present the member of
'''     the list for the given option index, or a fallback value if the index is out of range or the list data is missing.
''' </summary>
Public Class StringListMemberConverter
	Implements IMultiValueConverter

	Public Sub New()
		Fallback = String.Empty
		OutOfRangeFallback = Nothing
	End Sub

	Public Property Fallback As String
	Public Property OutOfRangeFallback As String

	Public Function Convert(values() As Object, targetType As Type, parameter As Object,
							culture As CultureInfo) As Object _
			Implements IMultiValueConverter.Convert

		If values Is Nothing OrElse values.Length < 2 Then
			Return Fallback
		End If

		If values(0) Is Nothing Then
			Return Fallback
		End If

		Dim selectedOption As Integer
		' The index may arrive as a number or as text, so "2" works like 2.
		If TypeOf values(0) Is Integer Then
			selectedOption = CInt(values(0))
		ElseIf Not Integer.TryParse(System.Convert.ToString(values(0), culture), selectedOption) Then
			Return Fallback
		End If

		Dim availableOptions = TryCast(values(1), IList(Of String))

		If availableOptions Is Nothing Then
			Dim enumerableOptions = TryCast(values(1), System.Collections.IEnumerable)
			If enumerableOptions IsNot Nothing Then
				availableOptions =
					enumerableOptions.Cast(Of Object).Select(Function(o) If(o, String.Empty).ToString()).ToList()
			End If
		End If
		If availableOptions Is Nothing OrElse availableOptions.Count = 0 Then
			Return Fallback
		End If

		' With list {"a","b","c"}, index 2 gives "c", while 5 or -1 takes the out-of-range path.
		If selectedOption < 0 OrElse selectedOption >= availableOptions.Count Then
			Return If(OutOfRangeFallback, Fallback)
		End If

		Return availableOptions(selectedOption)

	End Function

	Public Function ConvertBack(value As Object, targetTypes() As Type, parameter As Object,
								culture As CultureInfo) _
			As Object() Implements IMultiValueConverter.ConvertBack
		' ConvertBack cannot see the bound list, so the list comes through ConverterParameter.
		' Both slots start as DoNothing, so the list binding is never written and the index is
		' left unchanged when nothing matches.
		Dim result(1) As Object
		result(0) = Binding.DoNothing
		result(1) = Binding.DoNothing

		Dim m As String = TryCast(value, String)

		If m Is Nothing Then
			Return result
		End If

		Dim availableOptions As IList(Of String) = Nothing
		If parameter IsNot Nothing Then
			availableOptions = TryCast(parameter, IList(Of String))

			If availableOptions Is Nothing Then
				Dim enumerableOptions = TryCast(parameter, System.Collections.IEnumerable)
				If enumerableOptions IsNot Nothing Then
					availableOptions =
						enumerableOptions.Cast(Of Object).Select(Function(o) If(o, String.Empty).ToString()).ToList()
				End If
			End If

		End If

		If availableOptions Is Nothing Then
			Return result
		End If

		' IndexOf gives the first match, so with duplicate entries the earliest index is written
		' back.
		Dim i As Integer = availableOptions.IndexOf(m)
		If i >= 0 Then
			result(0) = i
		End If
		Return result
	End Function
End Class
