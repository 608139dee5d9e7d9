''' <summary>
''' Interaction logic for MediaItemRowView.xaml
''' </summary>
<System.Windows.Markup.ContentProperty("AdditionalContent")>
Public Class MediaItemRowView
    Inherits MediaItemViewBase

    ' These properties are not provided by the base class because they only apply to a simple row view, not the more general case.
    Public Shared ReadOnly AdditionalContentProperty As DependencyProperty =
DependencyProperty.Register("AdditionalContent", GetType(Object), GetType(MediaItemRowView), New PropertyMetadata(Nothing))
    ''' <summary>
    ''' Registered with this class as owner, so it is a separate property from
    ''' MediaItemSimpleRowView's. Child elements inside this view's tag land here, not in
    ''' Content.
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
