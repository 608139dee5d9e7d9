Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports System.Windows.Documents
Imports System.Windows.Input
Imports System.Windows.Media

' Attached properties that views set on their windows, text boxes and lists.

''' <summary>
''' What a window is for, in a line: the description a window gives of itself.
''' </summary>
Public NotInheritable Class StageManagerProxy

    Private Sub New()
    End Sub

    Public Shared ReadOnly DescriptionProperty As DependencyProperty = DependencyProperty.RegisterAttached(
        "Description", GetType(String), GetType(StageManagerProxy), New PropertyMetadata(Nothing))

    Public Shared Function GetDescription(element As DependencyObject) As String
        Return CStr(element.GetValue(DescriptionProperty))
    End Function

    Public Shared Sub SetDescription(element As DependencyObject, value As String)
        element.SetValue(DescriptionProperty, value)
    End Sub

End Class

''' <summary>
''' When enabled, Enter in the element moves the focus on to the next control, as Tab does.
''' </summary>
Public NotInheritable Class EnterKeyTraversal

    Private Sub New()
    End Sub

    Public Shared ReadOnly IsEnabledProperty As DependencyProperty = DependencyProperty.RegisterAttached(
        "IsEnabled", GetType(Boolean), GetType(EnterKeyTraversal), New PropertyMetadata(False, AddressOf OnIsEnabledChanged))

    Public Shared Function GetIsEnabled(element As DependencyObject) As Boolean
        Return CBool(element.GetValue(IsEnabledProperty))
    End Function

    Public Shared Sub SetIsEnabled(element As DependencyObject, value As Boolean)
        element.SetValue(IsEnabledProperty, value)
    End Sub

    Private Shared Sub OnIsEnabledChanged(d As DependencyObject, e As DependencyPropertyChangedEventArgs)
        Dim element = TryCast(d, UIElement)
        If element Is Nothing Then Return
        RemoveHandler element.PreviewKeyDown, AddressOf Element_PreviewKeyDown
        If CBool(e.NewValue) Then AddHandler element.PreviewKeyDown, AddressOf Element_PreviewKeyDown
    End Sub

    Private Shared Sub Element_PreviewKeyDown(sender As Object, e As KeyEventArgs)
        ' Shift+Enter is left to the element, so a multi-line box can still take a new line.
        If e.Key <> Key.Enter OrElse (Keyboard.Modifiers And ModifierKeys.Shift) = ModifierKeys.Shift Then Return
        Dim focused = TryCast(Keyboard.FocusedElement, UIElement)
        If focused IsNot Nothing Then
            focused.MoveFocus(New TraversalRequest(FocusNavigationDirection.Next))
            e.Handled = True
        End If
    End Sub

End Class

''' <summary>
''' When set, a text box selects all its text as it takes the keyboard focus.
''' </summary>
Public NotInheritable Class TextBoxProperties

    Private Sub New()
    End Sub

    Public Shared ReadOnly SelectAllOnFocusProperty As DependencyProperty = DependencyProperty.RegisterAttached(
        "SelectAllOnFocus", GetType(Boolean), GetType(TextBoxProperties), New PropertyMetadata(False, AddressOf OnSelectAllOnFocusChanged))

    Public Shared Function GetSelectAllOnFocus(element As DependencyObject) As Boolean
        Return CBool(element.GetValue(SelectAllOnFocusProperty))
    End Function

    Public Shared Sub SetSelectAllOnFocus(element As DependencyObject, value As Boolean)
        element.SetValue(SelectAllOnFocusProperty, value)
    End Sub

    Private Shared Sub OnSelectAllOnFocusChanged(d As DependencyObject, e As DependencyPropertyChangedEventArgs)
        Dim box = TryCast(d, TextBoxBase)
        If box Is Nothing Then Return
        RemoveHandler box.GotKeyboardFocus, AddressOf Box_GotKeyboardFocus
        If CBool(e.NewValue) Then AddHandler box.GotKeyboardFocus, AddressOf Box_GotKeyboardFocus
    End Sub

    Private Shared Sub Box_GotKeyboardFocus(sender As Object, e As KeyboardFocusChangedEventArgs)
        DirectCast(sender, TextBoxBase).SelectAll()
    End Sub

End Class

''' <summary>
''' Runs the command with the selected item when a list box item is double-clicked.
''' </summary>
Public NotInheritable Class ListBoxDoubleClickBinder

    Private Sub New()
    End Sub

    Public Shared ReadOnly DoubleClickCommandProperty As DependencyProperty = DependencyProperty.RegisterAttached(
        "DoubleClickCommand", GetType(ICommand), GetType(ListBoxDoubleClickBinder), New PropertyMetadata(Nothing, AddressOf OnDoubleClickCommandChanged))

    Public Shared Function GetDoubleClickCommand(element As DependencyObject) As ICommand
        Return DirectCast(element.GetValue(DoubleClickCommandProperty), ICommand)
    End Function

    Public Shared Sub SetDoubleClickCommand(element As DependencyObject, value As ICommand)
        element.SetValue(DoubleClickCommandProperty, value)
    End Sub

    Private Shared Sub OnDoubleClickCommandChanged(d As DependencyObject, e As DependencyPropertyChangedEventArgs)
        Dim list = TryCast(d, ListBox)
        If list Is Nothing Then Return
        RemoveHandler list.MouseDoubleClick, AddressOf List_MouseDoubleClick
        If e.NewValue IsNot Nothing Then AddHandler list.MouseDoubleClick, AddressOf List_MouseDoubleClick
    End Sub

    Private Shared Sub List_MouseDoubleClick(sender As Object, e As MouseButtonEventArgs)
        Dim list = DirectCast(sender, ListBox)
        ' Only a double-click on an item counts, not one on the scroll bar or empty space.
        If ItemsControl.ContainerFromElement(list, TryCast(e.OriginalSource, DependencyObject)) Is Nothing Then Return
        Dim command = GetDoubleClickCommand(list)
        If command IsNot Nothing AndAlso command.CanExecute(list.SelectedItem) Then command.Execute(list.SelectedItem)
    End Sub

End Class

''' <summary>
''' A hint shown in an empty text box, drawn over it until text is entered.
''' </summary>
Public NotInheritable Class InputAdorner

    Private Sub New()
    End Sub

    Public Shared ReadOnly WatermarkProperty As DependencyProperty = DependencyProperty.RegisterAttached(
        "Watermark", GetType(Object), GetType(InputAdorner), New PropertyMetadata(Nothing, AddressOf OnWatermarkChanged))

    Public Shared Function GetWatermark(element As DependencyObject) As Object
        Return element.GetValue(WatermarkProperty)
    End Function

    Public Shared Sub SetWatermark(element As DependencyObject, value As Object)
        element.SetValue(WatermarkProperty, value)
    End Sub

    Private Shared Sub OnWatermarkChanged(d As DependencyObject, e As DependencyPropertyChangedEventArgs)
        Dim box = TryCast(d, TextBox)
        If box Is Nothing Then Return
        RemoveHandler box.Loaded, AddressOf Box_Changed
        RemoveHandler box.TextChanged, AddressOf Box_Changed
        AddHandler box.Loaded, AddressOf Box_Changed
        AddHandler box.TextChanged, AddressOf Box_Changed
        If box.IsLoaded Then Update(box)
    End Sub

    Private Shared Sub Box_Changed(sender As Object, e As RoutedEventArgs)
        Update(DirectCast(sender, TextBox))
    End Sub

    Private Shared Sub Update(box As TextBox)
        Dim layer = AdornerLayer.GetAdornerLayer(box)
        If layer Is Nothing Then Return
        Dim existing = layer.GetAdorners(box)?.OfType(Of WatermarkAdorner).FirstOrDefault()
        Dim show = String.IsNullOrEmpty(box.Text) AndAlso GetWatermark(box) IsNot Nothing
        If show AndAlso existing Is Nothing Then
            layer.Add(New WatermarkAdorner(box, GetWatermark(box)))
        ElseIf Not show AndAlso existing IsNot Nothing Then
            layer.Remove(existing)
        End If
    End Sub

    Private Class WatermarkAdorner
        Inherits Adorner

        Private ReadOnly _Content As ContentPresenter

        Public Sub New(box As TextBox, watermark As Object)
            MyBase.New(box)
            IsHitTestVisible = False
            _Content = New ContentPresenter With {.Content = watermark, .Opacity = 0.5, .Margin = New Thickness(box.Padding.Left + 3, box.Padding.Top + 1, 0, 0)}
            AddVisualChild(_Content)
        End Sub

        Protected Overrides ReadOnly Property VisualChildrenCount As Integer
            Get
                Return 1
            End Get
        End Property

        Protected Overrides Function GetVisualChild(index As Integer) As Visual
            Return _Content
        End Function

        Protected Overrides Function MeasureOverride(constraint As Size) As Size
            _Content.Measure(AdornedElement.RenderSize)
            Return AdornedElement.RenderSize
        End Function

        Protected Overrides Function ArrangeOverride(finalSize As Size) As Size
            _Content.Arrange(New Rect(finalSize))
            Return finalSize
        End Function
    End Class

End Class
