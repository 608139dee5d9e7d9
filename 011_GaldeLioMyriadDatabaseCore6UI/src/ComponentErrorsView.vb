Imports System.Collections
Imports System.Windows
Imports System.Windows.Controls

' A list of the errors found in something (for example the problems a media import found in a
' file), one a line.
Public Class ComponentErrorsView
    Inherits UserControl

    Public Shared ReadOnly ErrorsProperty As DependencyProperty = DependencyProperty.Register(NameOf(Errors), GetType(IEnumerable), GetType(ComponentErrorsView), New PropertyMetadata(Nothing, Sub(d, e) CType(d, ComponentErrorsView)._List.ItemsSource = CType(e.NewValue, IEnumerable)))

    Private ReadOnly _List As New ListBox With {.BorderThickness = New Thickness(0)}

    Public Sub New()
        ScrollViewer.SetHorizontalScrollBarVisibility(_List, ScrollBarVisibility.Disabled)
        Content = _List
    End Sub

    Public Property Errors As IEnumerable
        Get
            Return CType(GetValue(ErrorsProperty), IEnumerable)
        End Get
        Set(value As IEnumerable)
            SetValue(ErrorsProperty, value)
        End Set
    End Property

End Class
