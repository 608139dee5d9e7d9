''' <summary>
''' Interaction logic for MediaItemSimpleRowView.xaml
''' </summary>
<System.Windows.Markup.ContentProperty("AdditionalContent")>
Public Class MediaItemSimpleRowView
    Inherits MediaItemViewBase

    ' These properties are not provided by the base class because they only apply to a simple row view, not the more general case.
    Public Shared ReadOnly AdditionalContentProperty As DependencyProperty =
DependencyProperty.Register("AdditionalContent", GetType(Object), GetType(MediaItemSimpleRowView), New PropertyMetadata(Nothing))
''' <summary>
''' The ContentProperty attribute sends child elements written inside this view's tag here, so
''' they do not replace the UserControl's own Content.
''' </summary>
Public Property AdditionalContent() As Object
    Get
        Return GetValue(AdditionalContentProperty)
    End Get
    Set(value As Object)
        SetValue(AdditionalContentProperty, value)
    End Set
End Property

End Class
