Imports System.Collections.ObjectModel
Imports System.Windows
Imports System.Windows.Controls
Imports GaldeLio.MyriadMediaEngineCore6

' The station attributes window's dialog for an attribute's aliases (the other names an import may
' give the attribute): one alias a line. Aliases holds the edited list once OK is pressed.
Namespace Stations.Attributes
    Public Class EditAliasesWindow
        Inherits Window

        Private ReadOnly _AliasesBox As New TextBox With {.AcceptsReturn = True, .TextWrapping = TextWrapping.NoWrap, .VerticalScrollBarVisibility = ScrollBarVisibility.Auto, .MinHeight = 200, .MinWidth = 320}

        Public Sub New(aliases As List(Of String), attributeType As AttributeTypeInfo)
            Title = If(attributeType?.Description, "") & " Aliases"
            SizeToContent = SizeToContent.WidthAndHeight
            ShowInTaskbar = False
            _AliasesBox.Text = String.Join(Environment.NewLine, If(aliases, New List(Of String)))

            Dim okButton As New Button With {.Content = "_OK", .IsDefault = True, .MinWidth = 80, .Margin = New Thickness(0, 0, 6, 0)}
            AddHandler okButton.Click, Sub() DialogResult = True
            Dim cancelButton As New Button With {.Content = "_Cancel", .IsCancel = True, .MinWidth = 80}
            Dim buttons As New StackPanel With {.Orientation = Orientation.Horizontal, .HorizontalAlignment = HorizontalAlignment.Right, .Margin = New Thickness(0, 8, 0, 0)}
            buttons.Children.Add(okButton)
            buttons.Children.Add(cancelButton)
            Dim layout As New DockPanel With {.Margin = New Thickness(10)}
            Dim caption As New TextBlock With {.Text = "One alias a line:", .Margin = New Thickness(0, 0, 0, 4)}
            DockPanel.SetDock(caption, Dock.Top)
            DockPanel.SetDock(buttons, Dock.Bottom)
            layout.Children.Add(caption)
            layout.Children.Add(buttons)
            layout.Children.Add(_AliasesBox)
            Content = layout
        End Sub

        ''' <summary>
        ''' The aliases entered, trimmed, without blanks or repeats.
        ''' </summary>
        Public ReadOnly Property Aliases As ObservableCollection(Of String)
            Get
                Dim lines = _AliasesBox.Text.Split({vbCrLf, vbLf, vbCr}, StringSplitOptions.RemoveEmptyEntries)
                Return New ObservableCollection(Of String)(lines.Select(Function(l) l.Trim()).Where(Function(l) l.Length > 0).Distinct(StringComparer.CurrentCultureIgnoreCase))
            End Get
        End Property

    End Class
End Namespace
