' A print layout control that lists caption and value pairs in a two-column grid, adding one row
' for each AddItem call, and takes the current thread's culture as its language once loaded.
Imports System.Windows
Imports System.Windows.Controls


Namespace ContactsUi

Public Class ContactPrintControl
    Inherits UserControl

	''' <summary>
	''' Both text blocks use Count - 1, the index of the row just added, so when three rows already
	''' exist the pair goes into row 3.
	''' </summary>
	Public Sub AddItem(ByVal caption As String, ByVal text As String)
		Me.MainGrid.RowDefinitions.Add(New RowDefinition())
		Dim textBlock As New TextBlock
		textBlock.Text = caption
		textBlock.Margin = New Thickness(15, 5, 20, 5)
		textBlock.FontWeight = FontWeights.Bold
		textBlock.HorizontalAlignment = HorizontalAlignment.Right
		Grid.SetColumn(textBlock, 0)
		Grid.SetRow(textBlock, MainGrid.RowDefinitions.Count - 1)
		Me.MainGrid.Children.Add(textBlock)

		textBlock = New TextBlock()
		textBlock.Text = text
		textBlock.Margin = New Thickness(5, 5, 20, 5)
		' Long values wrap inside 480 units instead of widening the value column.
		textBlock.MaxWidth = 480
		textBlock.HorizontalAlignment = HorizontalAlignment.Stretch
		textBlock.TextWrapping = Windows.TextWrapping.Wrap
		Grid.SetColumn(textBlock, 1)
		Grid.SetRow(textBlock, MainGrid.RowDefinitions.Count - 1)
		Me.MainGrid.Children.Add(textBlock)
	End Sub

	Private Sub ContactPrintControl_Loaded(sender As Object, e As Windows.RoutedEventArgs) Handles MyBase.Loaded
		' Sets Language on Loaded so culture-sensitive formatting in this control follows the
		' thread culture.
		Me.Language = Markup.XmlLanguage.GetLanguage(System.Threading.Thread.CurrentThread.CurrentCulture.Name)
	End Sub

End Class

End Namespace
