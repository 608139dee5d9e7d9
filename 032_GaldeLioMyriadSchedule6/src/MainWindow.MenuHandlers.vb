Imports GaldeLio.Directory6.UI
Imports GaldeLio.Directory6.UI.ContactCollectionUi
Imports GaldeLio.Directory6.UI.ContactsUi
Imports GaldeLio.Directory6.UI.SettingsUi
Imports GaldeLio.MyriadDatabaseCore6

''' <summary>
''' The menu items and controls that hand on to the program's jobs: login and logout, a change of
''' station (from the File menu or the fast station switcher), the Directory's users, history
''' and settings, and the About window.
''' </summary>
Partial Class MainWindow

    Private Async Sub LoginMenuItem_Click(sender As Object, e As RoutedEventArgs) Handles LoginMenuItem.Click
        Await My.Application.PromptForLoginAsync(Application.LoginReasonEnum.MainMenuLogin, Nothing, False)
    End Sub

    Private Sub AboutMenu_Click(sender As Object, e As RoutedEventArgs) Handles AboutMenu.Click
        AboutWindow.DisplayCommand.Execute(Me)
    End Sub

    Private Async Sub LogoutMenu_Click(sender As Object, e As RoutedEventArgs) Handles LogoutMenu.Click
        Await My.Application.LogoutAsync(Application.LogoutReasonEnum.MainMenuLogout, True)
    End Sub

    ''' <summary>
    ''' Closes the open station (refused while its queue runs) and lets the user pick another.
    ''' </summary>
    Private Async Sub ChangeStationMenuItem_Click(sender As Object, e As RoutedEventArgs) Handles ChangeStationMenuItem.Click
        If ActiveStation IsNot Nothing AndAlso Not Await My.Application.CloseStationAsync(ActiveStation, Application.CloseStationReasonEnum.UserRequest, False) Then Return
        Await My.Application.PromptOpenSingleStationAsync(Application.LoginReasonEnum.MainMenuLogin, False)
    End Sub

    Private Async Sub FastStationSwitcherComboBox_SelectionChanged(sender As Object, e As SelectionChangedEventArgs) Handles FastStationSwitcherComboBox.SelectionChanged
        Dim target = TryCast(FastStationSwitcherComboBox.SelectedItem, StationInfoViewModel)
        If target?.Model Is Nothing OrElse IsStationSwitchingInProgress Then Return
        If ActiveStation?.StationInfo?.StationId = target.Model.StationId Then Return
        IsStationSwitchingInProgress = True
        Try
            If ActiveStation Is Nothing OrElse Await My.Application.CloseStationAsync(ActiveStation, Application.CloseStationReasonEnum.UserRequest, False) Then
                Await My.Application.OpenStationAsync(target.Model, Nothing, False)
            End If
        Finally
            IsStationSwitchingInProgress = False
        End Try
    End Sub

    Private Async Sub UserHistoryMenuItem_Click(sender As Object, e As RoutedEventArgs) Handles UserHistoryMenuItem.Click
        Await DirectoryUIMethods.ShowHistoryWindowAsync(DirectoryDatabase, Me)
    End Sub

    ''' <summary>Lists the Directory's users; opening one shows it in a contact window.</summary>
    Private Async Sub UserManagementMenuItem_Click(sender As Object, e As RoutedEventArgs) Handles UserManagementMenuItem.Click
        Using New WaitCursor
            Dim contactsWindow As New ContactCollectionWindow(DirectoryDatabase) With {.Owner = Me}
            AddHandler contactsWindow.ContactDoubleClicked, AddressOf OpenContactAsync
            AddHandler contactsWindow.OpenContact, AddressOf OpenContactAsync
            AddHandler contactsWindow.OpenNewContact, AddressOf OpenContactAsync
            AddHandler contactsWindow.OnCreateNewContact, AddressOf OpenContactAsync
            Await contactsWindow.InitialiseAsync
            contactsWindow.Show()
        End Using
    End Sub

    Private Async Sub OpenContactAsync(sender As Object, e As DirectoryEventArgs)
        Dim contactItem = If(e.Contact?.Reference > 0, Await DirectoryDatabase.ReadContactAsync(e.Contact.Reference, False), If(e.Contact, New Directory6.Contact With {.AllowLogin = True}))
        Dim contactWindow As New ContactWindow(DirectoryDatabase) With {.Owner = Me}
        Await contactWindow.InitialiseAsync(contactItem, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
        contactWindow.Show()
    End Sub

    Private Sub ManageMediaPacketsMenuItem_Click(sender As Object, e As RoutedEventArgs) Handles ManageMediaPacketsMenuItem.Click
        OpenMediaPacketsWindowAsync(Nothing)
    End Sub

    Private Sub OpenSongPacketsButton_Click(sender As Object, e As RoutedEventArgs) Handles OpenSongPacketsButton.Click
        OpenMediaPacketsWindowAsync(MyriadCore6.MediaItemTypes.Song)
    End Sub

    Private Sub OpenLinkPacketsButton_Click(sender As Object, e As RoutedEventArgs) Handles OpenLinkPacketsButton.Click
        OpenMediaPacketsWindowAsync(MyriadCore6.MediaItemTypes.Link)
    End Sub

    ''' <summary>The media packets of the open station (the first open one else), of the type or of all.</summary>
    Private Async Sub OpenMediaPacketsWindowAsync(itemType As MyriadCore6.MediaItemTypes?)
        Dim stationId As Integer = Math.Max(If(ActiveStation?.StationInfo?.StationId, My.Application.GetFirstActiveStationId), 0)
        Dim win As New MediaPacketsWindow(My.Application.MyriadDatabase, stationId, itemType, My.Application.CurrentUser, My.Application.MediaEngine, My.Application) With {.Owner = Me}
        Dim failMessage = Await win.LoadPacketsAsync()
        If failMessage > "" Then
            MessageBox.Show(failMessage, GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
            Return
        End If
        win.Show()
    End Sub

    Private Sub DirectorySettingsMenuItem_Click(sender As Object, e As RoutedEventArgs) Handles DirectorySettingsMenuItem.Click
        Dim settingsWindow As New DirectorySettingsWindow(DirectoryDatabase) With {.Owner = Me}
        settingsWindow.ShowDialog()
    End Sub

End Class
