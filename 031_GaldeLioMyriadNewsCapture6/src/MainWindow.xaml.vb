Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports GaldeLio.Common6.UI
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadNewsDatabaseCore6.Sources
Imports Hardcodet.Wpf.TaskbarNotification

''' <summary>
''' News Capture's window: the news sources with their state, the capture log, and the program's
''' commands. It goes to the system tray when minimised (if the settings ask for it) and comes back
''' when the tray icon is double-clicked; closing it ends the program.
''' </summary>
Public Class MainWindow

    Private Const MaxLogLines As Integer = 500

    Public ReadOnly Property LogLines As New ObservableCollection(Of String)

    Private WithEvents _Log As AppLog

    Private Sub MainWindow_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        DataContext = My.Application.CaptureEngine
        _Log = My.Application.CaptureEngine?.SharedLogging
        Title = $"{My.Application.Info.Title} - {My.Application.NewsDatabase?.DatabaseName}"
        ' The tray shows the program's own icon, taken from its executable as the updater's window does.
        Using icon = System.Drawing.Icon.ExtractAssociatedIcon(Reflection.Assembly.GetEntryAssembly.Location)
            SystemTrayIcon.IconSource = Interop.Imaging.CreateBitmapSourceFromHIcon(icon.Handle, Int32Rect.Empty, Windows.Media.Imaging.BitmapSizeOptions.FromEmptyOptions())
        End Using
    End Sub

    Protected Overrides Sub OnSourceInitialized(e As EventArgs)
        MyBase.OnSourceInitialized(e)
        If TelerikMethods.Current.IsDarkTheme Then BackgroundColourManager.HookWindowForBackground(Me)
    End Sub

    Public Sub ShowBalloonTip(title As String, message As String, icon As BalloonIcon)
        SystemTrayIcon.ShowBalloonTip(title, message, icon)
    End Sub

    Private Sub _Log_ItemAdded(sender As AppLog, item As AppLogItemStruct) Handles _Log.ItemAdded
        Dispatcher.BeginInvoke(Sub()
                                   LogLines.Add(item.ToString)
                                   If LogLines.Count > MaxLogLines Then LogLines.RemoveAt(0)
                               End Sub)
    End Sub

#Region "Tray"
    Private Sub MainWindow_StateChanged(sender As Object, e As EventArgs) Handles Me.StateChanged
        If WindowState = WindowState.Minimized AndAlso My.Application.CaptureSettings.MinimiseToSystemTray Then
            ShowInTaskbar = False
            Hide()
        End If
    End Sub

    Private Sub SystemTrayIcon_TrayMouseDoubleClick(sender As Object, e As RoutedEventArgs) Handles SystemTrayIcon.TrayMouseDoubleClick
        Show()
        ShowInTaskbar = True
        WindowState = WindowState.Normal
        Activate()
    End Sub
#End Region

    Private Async Sub MainWindow_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        SystemTrayIcon.Dispose()
        If Not My.Application.ExitInProgress Then Await My.Application.ShutdownApplicationAsync()
    End Sub

    Private Sub ExitMenuItem_Click(sender As Object, e As RoutedEventArgs) Handles ExitMenuItem.Click
        Close()
    End Sub

#Region "Settings and users"
    Private Sub SettingsMenuItem_Click(sender As Object, e As RoutedEventArgs) Handles SettingsMenuItem.Click
        Dim win As New NewsCaptureSettingsWindow(My.Application.SharedSettings, My.Application.CaptureSettings, My.Application.NewsDatabase?.MyriadDatabase) With {.Owner = Me}
        win.ShowDialog()
    End Sub

    Private Async Sub UsersMenuItem_Click(sender As Object, e As RoutedEventArgs) Handles UsersMenuItem.Click
        UserManagement.MyriadDatabase = My.Application.NewsDatabase?.MyriadDatabase
        Await UserManagement.OpenUserManagementAsync(Me)
    End Sub
#End Region

#Region "Sources"
    Private ReadOnly Property SelectedSource As NewsSource
        Get
            Return TryCast(SourcesListView.SelectedItem, NewsSource)
        End Get
    End Property

    Private Sub SourceSettingsMenuItem_Click(sender As Object, e As RoutedEventArgs) Handles SourceSettingsMenuItem.Click
        If SelectedSource Is Nothing Then Return
        Dim win As New NewsSourceSettingsWindow(SelectedSource) With {.Owner = Me}
        win.ShowDialog()
    End Sub

    Private Sub StartSourceMenuItem_Click(sender As Object, e As RoutedEventArgs) Handles StartSourceMenuItem.Click
        If SelectedSource IsNot Nothing Then SelectedSource.IsEnabled = True
    End Sub

    Private Sub StopSourceMenuItem_Click(sender As Object, e As RoutedEventArgs) Handles StopSourceMenuItem.Click
        If SelectedSource IsNot Nothing Then SelectedSource.IsEnabled = False
    End Sub
#End Region

#Region "Import from News SE"
    ''' <summary>
    ''' Asks for the News SE (v4) database to import from; "" when the user cancels.
    ''' </summary>
    Private Function SelectNewsSEDatabase(title As String) As String
        Return SelectDatabaseWindow.Show(Me, My.Application.SharedSettings.FileLocations.SqlConnectionSettings.ConnectionString, DatabaseDescription.DatabaseTypeEnum.Scoopv4, title, New SelectDatabaseParams)
    End Function

    Private Async Sub ImportCategoriesMenuItem_Click(sender As Object, e As RoutedEventArgs) Handles ImportCategoriesMenuItem.Click
        Dim database4Name = SelectNewsSEDatabase("Import story categories from News SE")
        If database4Name = "" Then Return
        Dim result = Await My.Application.ImportStoryCategoriesFromNewsSEAsync(database4Name)
        If Not result.IsSuccess Then MessageBox.Show(Me, result.FailOrExceptionMessage, Title, MessageBoxButton.OK, MessageBoxImage.Warning)
    End Sub

    Private Async Sub ImportStoriesMenuItem_Click(sender As Object, e As RoutedEventArgs) Handles ImportStoriesMenuItem.Click
        Dim database4Name = SelectNewsSEDatabase("Import stories from News SE")
        If database4Name = "" Then Return
        Dim result = Await My.Application.ImportStoriesFromNewsSEAsync(database4Name)
        If result.FailOrExceptionMessage > "" Then
            MessageBox.Show(Me, result.FailOrExceptionMessage, Title, MessageBoxButton.OK, MessageBoxImage.Warning)
        Else
            MessageBox.Show(Me, $"Imported {result.Result} stories.", Title, MessageBoxButton.OK, MessageBoxImage.Information)
        End If
    End Sub
#End Region

End Class
