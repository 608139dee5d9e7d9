' The editor of a security group's or a user's permissions that UserManagement opens: a check box
' for each permission of the Directory and of each Myriad permission section. The permissions are
' written back to the objects only on OK.
Imports System.Reflection
Imports System.Windows.Controls
Imports GaldeLio.Directory6
Imports GaldeLio.MyriadDatabaseCore6

Public Class EditMyriadPermissionsWindow
    Inherits Window

    Public Property DirectoryPermissions As DirectoryPermissions
    Public Property MyriadPermissions As MyriadPermissions

    Private ReadOnly _Boxes As New List(Of (Target As Object, [Property] As PropertyInfo, Box As CheckBox))

    Public Sub New()
        Title = "Permissions"
        Width = 460
        Height = 600
        WindowStartupLocation = WindowStartupLocation.CenterOwner
    End Sub

    Private Sub EditMyriadPermissionsWindow_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        Dim list As New StackPanel With {.Margin = New Thickness(8)}
        AddSection(list, "Directory", DirectoryPermissions)
        If MyriadPermissions IsNot Nothing Then
            For Each section In MyriadPermissions.GetType.GetProperties.Where(Function(p) GetType(MyriadPermissionsBase).IsAssignableFrom(p.PropertyType))
                AddSection(list, section.Name, section.GetValue(MyriadPermissions))
            Next
        End If

        Dim okButton As New Button With {.Content = "OK", .Width = 80, .IsDefault = True, .Margin = New Thickness(0, 0, 8, 0)}
        AddHandler okButton.Click, AddressOf OkButton_Click
        Dim buttons As New StackPanel With {.Orientation = Orientation.Horizontal, .HorizontalAlignment = HorizontalAlignment.Right, .Margin = New Thickness(8)}
        buttons.Children.Add(okButton)
        buttons.Children.Add(New Button With {.Content = "Cancel", .Width = 80, .IsCancel = True})

        Dim layout As New DockPanel
        DockPanel.SetDock(buttons, Dock.Bottom)
        layout.Children.Add(buttons)
        layout.Children.Add(New ScrollViewer With {.Content = list})
        Content = layout
    End Sub

    Private Sub AddSection(list As StackPanel, header As String, target As Object)
        If target Is Nothing Then Return
        list.Children.Add(New TextBlock With {.Text = header, .FontWeight = FontWeights.Bold, .Margin = New Thickness(0, 8, 0, 4)})
        For Each p In target.GetType.GetProperties.Where(Function(x) x.PropertyType Is GetType(Boolean) AndAlso x.CanWrite)
            Dim box As New CheckBox With {.Content = p.Name, .IsChecked = CBool(p.GetValue(target)), .Margin = New Thickness(8, 2, 0, 2)}
            _Boxes.Add((target, p, box))
            list.Children.Add(box)
        Next
    End Sub

    Private Sub OkButton_Click(sender As Object, e As RoutedEventArgs)
        For Each b In _Boxes
            b.Property.SetValue(b.Target, b.Box.IsChecked = True)
        Next
        DialogResult = True
    End Sub

End Class
