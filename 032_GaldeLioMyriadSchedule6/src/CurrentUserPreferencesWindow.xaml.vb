Imports GaldeLio.MyriadDatabaseCore6

''' <summary>
''' Edits the signed-in user's own preferences for this program and saves them to the user's
''' preferences file.
''' </summary>
Partial Public Class CurrentUserPreferencesWindow
    Inherits Window

    Private ReadOnly _Preferences As Preferences
    Private ReadOnly _SilentMode As Boolean

    Public Sub New(database As MyriadDatabase, currentUser As MyriadUser, silentMode As Boolean)
        InitializeComponent()
        _Preferences = currentUser.Preferences
        _SilentMode = silentMode
        With _Preferences
            ScheduleThemeComboBox.ItemsSource = [Enum].GetValues(.General.ScheduleTheme.GetType)
            ScheduleThemeComboBox.SelectedItem = .General.ScheduleTheme
            HideOSWarningMessageCheckBox.IsChecked = .General.HideOSWarningMessage
            FillEntireClockItemWithColorCheckBox.IsChecked = .ScheduleEdit.FillEntireClockItemWithColor
            ShowDeckPositionsCheckBox.IsChecked = .ScheduleEdit.ShowDeckPositions
        End With
    End Sub

    Private Sub BT_Ok_Click(sender As Object, e As RoutedEventArgs)
        With _Preferences
            .General.ScheduleTheme = ScheduleThemeComboBox.SelectedItem
            .General.HideOSWarningMessage = HideOSWarningMessageCheckBox.IsChecked
            .ScheduleEdit.FillEntireClockItemWithColor = FillEntireClockItemWithColorCheckBox.IsChecked
            .ScheduleEdit.ShowDeckPositions = ShowDeckPositionsCheckBox.IsChecked
            DialogResult = .SavePreferences(_SilentMode)
        End With
    End Sub

End Class
