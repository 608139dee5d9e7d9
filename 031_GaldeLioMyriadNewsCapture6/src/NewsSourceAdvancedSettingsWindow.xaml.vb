Imports System.Windows
Imports GaldeLio.MyriadNewsDatabaseCore6.Sources

''' <summary>
''' The settings of a news source's configuration that the main settings window doesn't show. The
''' fields are edited as one group: OK writes them all to the configuration, Cancel none.
''' </summary>
Public Class NewsSourceAdvancedSettingsWindow

    Public Sub New(source As NewsSource)
        InitializeComponent()
        Me.Source = source
        SearchOrderComboBox.ItemsSource = [Enum].GetValues(GetType(TextFieldSearchOrderEnum))
        DataContext = source.Configuration
        SettingsBindingGroup.BeginEdit()
    End Sub

    Public ReadOnly Property Source As NewsSource

    Private Sub OkButton_Click(sender As Object, e As RoutedEventArgs) Handles OkButton.Click
        If SettingsBindingGroup.CommitEdit() Then DialogResult = True
    End Sub

    Private Sub CancelButton_Click(sender As Object, e As RoutedEventArgs) Handles CancelButton.Click
        SettingsBindingGroup.CancelEdit()
        DialogResult = False
    End Sub

End Class
