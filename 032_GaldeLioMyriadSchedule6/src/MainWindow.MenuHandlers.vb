''' <summary>
''' The File menu's login and logout: they hand on to the program's login and logout steps.
''' </summary>
Partial Class MainWindow

    Private Async Sub LoginMenuItem_Click(sender As Object, e As RoutedEventArgs) Handles LoginMenuItem.Click
        Await My.Application.PromptForLoginAsync(Application.LoginReasonEnum.MainMenuLogin, Nothing, False)
    End Sub

    Private Async Sub LogoutMenu_Click(sender As Object, e As RoutedEventArgs) Handles LogoutMenu.Click
        Await My.Application.LogoutAsync(Application.LogoutReasonEnum.MainMenuLogout, True)
    End Sub

End Class
