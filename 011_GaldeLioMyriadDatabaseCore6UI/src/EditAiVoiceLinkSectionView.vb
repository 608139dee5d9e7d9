Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Data

' One section of an AI voice link in its editor: the section's script, or the marker where the next
' item starts, with a button that asks the editor to remove the section.
Public Class EditAiVoiceLinkSectionView
    Inherits UserControl

    Public Shared ReadOnly VoiceLinkSectionProperty As DependencyProperty = DependencyProperty.Register(NameOf(VoiceLinkSection), GetType(AiVoiceLinkSection), GetType(EditAiVoiceLinkSectionView), New PropertyMetadata(Nothing, AddressOf OnVoiceLinkSectionChanged))

    Private ReadOnly _ScriptBox As New TextBox With {.MinHeight = 60, .TextWrapping = TextWrapping.Wrap, .AcceptsReturn = True, .Margin = New Thickness(0, 0, 4, 0)}
    Private ReadOnly _MarkerText As New TextBlock With {.Text = "Start next item", .FontStyle = FontStyles.Italic, .VerticalAlignment = VerticalAlignment.Center}

    Public Sub New()
        Dim removeButton As New Button With {.Content = "Remove", .VerticalAlignment = VerticalAlignment.Top, .MinWidth = 60}
        Dim layout As New DockPanel With {.Margin = New Thickness(4)}
        DockPanel.SetDock(removeButton, Dock.Right)
        layout.Children.Add(removeButton)
        layout.Children.Add(_MarkerText)
        layout.Children.Add(_ScriptBox)
        Content = layout
    End Sub

    Public Property VoiceLinkSection As AiVoiceLinkSection
        Get
            Return CType(GetValue(VoiceLinkSectionProperty), AiVoiceLinkSection)
        End Get
        Set(value As AiVoiceLinkSection)
            SetValue(VoiceLinkSectionProperty, value)
        End Set
    End Property

    Private Shared Sub OnVoiceLinkSectionChanged(d As DependencyObject, e As DependencyPropertyChangedEventArgs)
        Dim view = CType(d, EditAiVoiceLinkSectionView)
        Dim section = TryCast(e.NewValue, AiVoiceLinkSection)
        Dim isMarker = section IsNot Nothing AndAlso section.SectionType = AiVoiceLinkSection.SectionTypeEnum.StartNextItem
        view._MarkerText.Visibility = If(isMarker, Visibility.Visible, Visibility.Collapsed)
        view._ScriptBox.Visibility = If(isMarker, Visibility.Collapsed, Visibility.Visible)
        BindingOperations.ClearBinding(view._ScriptBox, TextBox.TextProperty)
        If section IsNot Nothing Then
            view._ScriptBox.SetBinding(TextBox.TextProperty, New Binding(NameOf(AiVoiceLinkSection.ScriptText)) With {.Source = section, .UpdateSourceTrigger = UpdateSourceTrigger.PropertyChanged})
        End If
    End Sub

End Class
