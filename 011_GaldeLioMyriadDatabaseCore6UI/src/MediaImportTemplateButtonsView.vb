Imports System.Collections
Imports System.Windows
Imports System.Windows.Controls

' A row of template buttons under a text editor: each button puts its template's text into the
' window's text box at the caret (the social media message window's message).
Public Class MediaImportTemplateButtonsView
    Inherits UserControl

    Public Shared ReadOnly TemplatesProperty As DependencyProperty = DependencyProperty.Register(NameOf(Templates), GetType(IEnumerable), GetType(MediaImportTemplateButtonsView), New PropertyMetadata(Nothing, Sub(d, e) CType(d, MediaImportTemplateButtonsView)._Buttons.ItemsSource = CType(e.NewValue, IEnumerable)))

    Private ReadOnly _Buttons As New ItemsControl

    Public Sub New()
        Dim panel As New FrameworkElementFactory(GetType(WrapPanel))
        _Buttons.ItemsPanel = New ItemsPanelTemplate(panel)
        Dim buttonFactory As New FrameworkElementFactory(GetType(Button))
        buttonFactory.SetBinding(ContentControl.ContentProperty, New System.Windows.Data.Binding())
        buttonFactory.SetValue(FrameworkElement.MarginProperty, New Thickness(2))
        buttonFactory.AddHandler(Primitives.ButtonBase.ClickEvent, New RoutedEventHandler(AddressOf TemplateButton_Click))
        _Buttons.ItemTemplate = New DataTemplate With {.VisualTree = buttonFactory}
        Content = _Buttons
    End Sub

    ''' <summary>
    ''' The template texts, a button each.
    ''' </summary>
    Public Property Templates As IEnumerable
        Get
            Return CType(GetValue(TemplatesProperty), IEnumerable)
        End Get
        Set(value As IEnumerable)
            SetValue(TemplatesProperty, value)
        End Set
    End Property

    Private Sub TemplateButton_Click(sender As Object, e As RoutedEventArgs)
        Dim text = TryCast(TryCast(sender, Button)?.Content, String)
        Dim window = System.Windows.Window.GetWindow(Me)
        Dim editor = TryCast(window?.FindName("SocialTextBox"), TextBox)
        If editor Is Nothing OrElse String.IsNullOrEmpty(text) Then Return
        Dim caret = editor.CaretIndex
        editor.Text = editor.Text.Insert(caret, text)
        editor.CaretIndex = caret + text.Length
        editor.Focus()
    End Sub

End Class
