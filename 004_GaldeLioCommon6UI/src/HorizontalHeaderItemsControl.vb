Imports System.Windows
Imports System.Windows.Controls

''' <summary>
''' Attached settings that lay out the items of an ItemsControl as labelled controls: whether the
''' controls run across or down, and the widths and heights their templates use. A control's
''' Label is the text shown beside it.
''' </summary>
Public NotInheritable Class HorizontalHeaderItemsControl

    Private Sub New()
    End Sub

    Public Shared ReadOnly AreControlsHorizontalProperty As DependencyProperty = DependencyProperty.RegisterAttached(
        "AreControlsHorizontal", GetType(Boolean), GetType(HorizontalHeaderItemsControl), New FrameworkPropertyMetadata(False, FrameworkPropertyMetadataOptions.Inherits, AddressOf OnAreControlsHorizontalChanged))
    Public Shared ReadOnly LabelWidthProperty As DependencyProperty = DependencyProperty.RegisterAttached(
        "LabelWidth", GetType(GridLength), GetType(HorizontalHeaderItemsControl), New FrameworkPropertyMetadata(GridLength.Auto, FrameworkPropertyMetadataOptions.Inherits))
    Public Shared ReadOnly ControlWidthProperty As DependencyProperty = DependencyProperty.RegisterAttached(
        "ControlWidth", GetType(GridLength), GetType(HorizontalHeaderItemsControl), New FrameworkPropertyMetadata(New GridLength(1, GridUnitType.Star), FrameworkPropertyMetadataOptions.Inherits))
    Public Shared ReadOnly SpacerWidthProperty As DependencyProperty = DependencyProperty.RegisterAttached(
        "SpacerWidth", GetType(GridLength), GetType(HorizontalHeaderItemsControl), New FrameworkPropertyMetadata(New GridLength(0), FrameworkPropertyMetadataOptions.Inherits))
    Public Shared ReadOnly VerticalItemHeightProperty As DependencyProperty = DependencyProperty.RegisterAttached(
        "VerticalItemHeight", GetType(Double), GetType(HorizontalHeaderItemsControl), New FrameworkPropertyMetadata(Double.NaN, FrameworkPropertyMetadataOptions.Inherits))
    Public Shared ReadOnly LabelProperty As DependencyProperty = DependencyProperty.RegisterAttached(
        "Label", GetType(Object), GetType(HorizontalHeaderItemsControl), New FrameworkPropertyMetadata(Nothing))

    Public Shared Function GetAreControlsHorizontal(element As DependencyObject) As Boolean
        Return CBool(element.GetValue(AreControlsHorizontalProperty))
    End Function
    Public Shared Sub SetAreControlsHorizontal(element As DependencyObject, value As Boolean)
        element.SetValue(AreControlsHorizontalProperty, value)
    End Sub
    Public Shared Function GetLabelWidth(element As DependencyObject) As GridLength
        Return CType(element.GetValue(LabelWidthProperty), GridLength)
    End Function
    Public Shared Sub SetLabelWidth(element As DependencyObject, value As GridLength)
        element.SetValue(LabelWidthProperty, value)
    End Sub
    Public Shared Function GetControlWidth(element As DependencyObject) As GridLength
        Return CType(element.GetValue(ControlWidthProperty), GridLength)
    End Function
    Public Shared Sub SetControlWidth(element As DependencyObject, value As GridLength)
        element.SetValue(ControlWidthProperty, value)
    End Sub
    Public Shared Function GetSpacerWidth(element As DependencyObject) As GridLength
        Return CType(element.GetValue(SpacerWidthProperty), GridLength)
    End Function
    Public Shared Sub SetSpacerWidth(element As DependencyObject, value As GridLength)
        element.SetValue(SpacerWidthProperty, value)
    End Sub
    Public Shared Function GetVerticalItemHeight(element As DependencyObject) As Double
        Return CDbl(element.GetValue(VerticalItemHeightProperty))
    End Function
    Public Shared Sub SetVerticalItemHeight(element As DependencyObject, value As Double)
        element.SetValue(VerticalItemHeightProperty, value)
    End Sub
    Public Shared Function GetLabel(element As DependencyObject) As Object
        Return element.GetValue(LabelProperty)
    End Function
    Public Shared Sub SetLabel(element As DependencyObject, value As Object)
        element.SetValue(LabelProperty, value)
    End Sub

    ''' <summary>
    ''' An ItemsControl lays its items across when set, else down.
    ''' </summary>
    Private Shared Sub OnAreControlsHorizontalChanged(d As DependencyObject, e As DependencyPropertyChangedEventArgs)
        Dim itemsControl = TryCast(d, ItemsControl)
        If itemsControl Is Nothing Then Return
        Dim panel As New FrameworkElementFactory(GetType(StackPanel))
        panel.SetValue(StackPanel.OrientationProperty, If(CBool(e.NewValue), Orientation.Horizontal, Orientation.Vertical))
        itemsControl.ItemsPanel = New ItemsPanelTemplate(panel)
    End Sub

End Class
