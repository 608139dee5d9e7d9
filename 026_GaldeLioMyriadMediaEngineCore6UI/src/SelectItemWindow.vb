Imports System.Windows
Imports System.Windows.Controls

''' <summary>
''' Lets the user pick one entry of a list of keys and values. The list shows the values, or the
''' keys when SelectItemParams.DisplayKey is set; the chosen key is the result.
''' </summary>
Public Class SelectItemWindow
    Inherits Window

    ''' <summary>
    ''' The dialog's title and how it shows the entries; SelectedItem holds the chosen key after
    ''' the dialog closes with OK.
    ''' </summary>
    Public Class SelectItemParams
        Public Property DialogTitle As String = ""
        Public Property DisplayKey As Boolean
        Public Property SelectedItem As String
    End Class

    Private ReadOnly _Items As Dictionary(Of String, Object)
    Private ReadOnly _List As New ListBox With {.Margin = New Thickness(8)}

    Public Property Parameters As New SelectItemParams

    Public Sub New(items As Dictionary(Of String, Object))
        _Items = If(items, New Dictionary(Of String, Object))
        Width = 400
        Height = 350
        WindowStartupLocation = WindowStartupLocation.CenterOwner
        ShowInTaskbar = False

        Dim okButton As New Button With {.Content = "OK", .IsDefault = True, .Width = 80, .Margin = New Thickness(4)}
        Dim cancelButton As New Button With {.Content = "Cancel", .IsCancel = True, .Width = 80, .Margin = New Thickness(4)}
        AddHandler okButton.Click, Sub() Choose()
        AddHandler _List.MouseDoubleClick, Sub() Choose()

        Dim buttons As New StackPanel With {.Orientation = Orientation.Horizontal, .HorizontalAlignment = HorizontalAlignment.Right, .Margin = New Thickness(4)}
        buttons.Children.Add(okButton)
        buttons.Children.Add(cancelButton)
        DockPanel.SetDock(buttons, Dock.Bottom)
        Dim panel As New DockPanel
        panel.Children.Add(buttons)
        panel.Children.Add(_List)
        Content = panel
    End Sub

    Protected Overrides Sub OnSourceInitialized(e As EventArgs)
        MyBase.OnSourceInitialized(e)
        Title = Parameters.DialogTitle
        For Each entry In _Items
            _List.Items.Add(New ListBoxItem With {.Tag = entry.Key, .Content = If(Parameters.DisplayKey, entry.Key, If(entry.Value, "").ToString())})
        Next
        If _List.Items.Count > 0 Then _List.SelectedIndex = 0
    End Sub

    Private Sub Choose()
        Dim chosen = TryCast(_List.SelectedItem, ListBoxItem)
        If chosen Is Nothing Then Return
        Parameters.SelectedItem = CStr(chosen.Tag)
        DialogResult = True
    End Sub

    ''' <summary>
    ''' Shows the list over owner.
    ''' </summary>
    ''' <returns>The chosen key, or Nothing when the user cancels.</returns>
    Public Overloads Shared Function Show(owner As Window, items As Dictionary(Of String, Object), Optional params As SelectItemParams = Nothing) As String
        Dim win As New SelectItemWindow(items) With {.Owner = owner, .Parameters = If(params, New SelectItemParams)}
        If win.ShowDialog() <> True Then Return Nothing
        Return win.Parameters.SelectedItem
    End Function

End Class
