' The editor of one additional media location that the file locations view opens: the range of
' media IDs kept in another folder, and that folder. OK writes the values to the location when the
' range is valid and overlaps none of the other locations.
Imports System.Collections.ObjectModel

Public Class AdditionalMediaLocationWindow
    Inherits Window

    Public Property AllLocations As ObservableCollection(Of SharedSettings.FileLocationsClass.AdditionalMediaLocation)
    Public Property OriginalMediaLocation As SharedSettings.FileLocationsClass.AdditionalMediaLocation

    Private ReadOnly _Start As New TextBox With {.Margin = New Thickness(4)}
    Private ReadOnly _End As New TextBox With {.Margin = New Thickness(4)}
    Private ReadOnly _Path As New TextBox With {.Margin = New Thickness(4), .MinWidth = 300}

    Public Sub New()
        Title = "Additional Media Location"
        SizeToContent = SizeToContent.WidthAndHeight
        WindowStartupLocation = WindowStartupLocation.CenterOwner
    End Sub

    Private Sub AdditionalMediaLocationWindow_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        If OriginalMediaLocation IsNot Nothing Then
            _Start.Text = CStr(OriginalMediaLocation.StartMediaId)
            _End.Text = CStr(OriginalMediaLocation.EndMediaId)
            _Path.Text = OriginalMediaLocation.Path
        End If

        Dim fields As New Grid With {.Margin = New Thickness(8)}
        fields.ColumnDefinitions.Add(New ColumnDefinition With {.Width = GridLength.Auto})
        fields.ColumnDefinitions.Add(New ColumnDefinition)
        AddRow(fields, "First media ID", _Start)
        AddRow(fields, "Last media ID", _End)
        AddRow(fields, "Folder", _Path)

        Dim okButton As New Button With {.Content = "OK", .Width = 80, .IsDefault = True, .Margin = New Thickness(0, 0, 8, 0)}
        AddHandler okButton.Click, AddressOf OkButton_Click
        Dim buttons As New StackPanel With {.Orientation = Orientation.Horizontal, .HorizontalAlignment = HorizontalAlignment.Right, .Margin = New Thickness(8)}
        buttons.Children.Add(okButton)
        buttons.Children.Add(New Button With {.Content = "Cancel", .Width = 80, .IsCancel = True})

        Dim layout As New StackPanel
        layout.Children.Add(fields)
        layout.Children.Add(buttons)
        Content = layout
    End Sub

    Private Shared Sub AddRow(grid As Grid, label As String, box As TextBox)
        grid.RowDefinitions.Add(New RowDefinition With {.Height = GridLength.Auto})
        Dim text As New TextBlock With {.Text = label, .VerticalAlignment = VerticalAlignment.Center, .Margin = New Thickness(4)}
        Grid.SetRow(text, grid.RowDefinitions.Count - 1)
        Grid.SetRow(box, grid.RowDefinitions.Count - 1)
        Grid.SetColumn(box, 1)
        grid.Children.Add(text)
        grid.Children.Add(box)
    End Sub

    Private Sub OkButton_Click(sender As Object, e As RoutedEventArgs)
        Dim startId, endId As Integer
        If Not Integer.TryParse(_Start.Text, startId) OrElse Not Integer.TryParse(_End.Text, endId) OrElse startId <= 0 OrElse endId < startId Then
            MessageBox.Show("The media IDs must be a range of positive numbers.", GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
            Return
        End If
        Dim overlapping = AllLocations?.FirstOrDefault(Function(l) l IsNot OriginalMediaLocation AndAlso l.StartMediaId <= endId AndAlso l.EndMediaId >= startId)
        If overlapping IsNot Nothing Then
            MessageBox.Show($"The range overlaps the location of media IDs {overlapping.StartMediaId} to {overlapping.EndMediaId}.", GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
            Return
        End If
        If OriginalMediaLocation IsNot Nothing Then
            OriginalMediaLocation.StartMediaId = startId
            OriginalMediaLocation.EndMediaId = endId
            OriginalMediaLocation.Path = _Path.Text
        End If
        DialogResult = True
    End Sub

End Class
