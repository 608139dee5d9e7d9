' A WPF user control that keeps a string Expression dependency property in step with one DOCItem,
' which is the only entry in MainCombo and is preselected. Any change to the property goes through
' the shared callback to the instance OnExpressionChanged. That method swaps blank input for a
' default, pushes the value into the item and writes the normalized value back. Suffix and Items
' raise PropertyChanged for bindings. Pressing Right opens the drop-down, and opening it focuses
' the DayUpDown spinner and selects its contents.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports System.Windows.Input
Public Class DateOffsetControl
	Inherits UserControl
	Implements INotifyPropertyChanged

	Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

	Protected Friend Sub NotifyPropertyChanged(propName As String)
		RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
	End Sub

	Public Enum HourModeEnum
		Offset
		Fixed
	End Enum

	Shared Sub New()
		ExpressionProperty = DependencyProperty.Register("Expression", GetType(String), GetType(DateOffsetControl), New PropertyMetadata(Nothing, AddressOf OnExpressionChanged))
	End Sub

	Private Shared Sub OnExpressionChanged(d As DependencyObject, e As DependencyPropertyChangedEventArgs)
		Dim offsetControl As DateOffsetControl = CType(d, DateOffsetControl)
		' Object.Equals tells Nothing from an empty string, so that switch also reaches the
		' instance handler.
		If Not Object.Equals(e.NewValue, e.OldValue) Then
			offsetControl.OnExpressionChanged(e.NewValue)
		End If
	End Sub

	Public Shared ReadOnly ExpressionProperty As System.Windows.DependencyProperty

	Public Property Suffix As String
		Get
			Return _Suffix
		End Get
		Set(value As String)
			' When both the old and new values are Nothing, the Equals check is skipped, so
			' PropertyChanged is still raised.
			If _Suffix Is Nothing OrElse Not _Suffix.Equals(value) Then
				_Suffix = value
				Call NotifyPropertyChanged("Suffix")
			End If
		End Set
	End Property
	Private _Suffix As String

	Public Property Expression As String
		Get
			Return CType(GetValue(ExpressionProperty), String)
		End Get
		Set(value As String)
			SetValue(ExpressionProperty, value)
		End Set
	End Property


	Private Property Items As ReadOnlyCollection(Of DOCItem)
		Get
			Return _Items
		End Get
		Set(value As ReadOnlyCollection(Of DOCItem))
			If _Items Is Nothing OrElse Not _Items.Equals(value) Then
				_Items = value
				Call NotifyPropertyChanged("Items")
			End If
		End Set
	End Property
	Private _Items As ReadOnlyCollection(Of DOCItem)

	Private WithEvents _item As DOCItem

	Public Sub New()
		InitializeComponent()
		_item = New DOCItem(Me)
		' A one-element array as ItemsSource lets the combo show the item itself as its selected
		' content.
		CType(MainCombo, ItemsControl).ItemsSource = {_item}
		CType(MainCombo, Selector).SelectedItem = _item
		_item.BuildSummary()
	End Sub


	Public Function GetItem() As DOCItem
		Return _item
	End Function

	Public Sub OnExpressionChanged(newValue As String)
		If String.IsNullOrWhiteSpace(newValue) Then
			newValue = "nowdayTnowhour"
		End If
		If newValue <> _item.Expression Then
			_item.Expression = newValue
		End If
		If newValue <> Expression Then
			SetValue(ExpressionProperty, newValue)
			NotifyPropertyChanged("Expression")
		End If
	End Sub

	Private Sub DateOffsetControl_PreviewKeyDown(sender As Object, e As KeyEventArgs) Handles Me.PreviewKeyDown
		If e.Key = Key.Right Then
			If Not MainCombo.IsDropDownOpen Then
				MainCombo.IsDropDownOpen = True
				' The key is only consumed when it opens the list, so an open drop-down still
				' receives Right.
				e.Handled = True
			End If
		End If
	End Sub

	Private Sub MainCombo_DropDownOpened(sender As Object, e As EventArgs) Handles MainCombo.DropDownOpened
		Dim timeDialogue = HelperWpf.FindVisualChild(Of Telerik.Windows.Controls.RadNumericUpDown)(Me, "DayUpDown")
		' The null-conditional calls do nothing if no child named DayUpDown is found.
		timeDialogue?.Focus()
		timeDialogue?.SelectAll()
	End Sub

End Class
