Imports System.Text
Imports System.Windows
Imports System.Windows.Controls
Imports GaldeLio.Common6.UI
Imports GaldeLio.HardCoreClient6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.UI.Schedule
Imports GaldeLio.MyriadMediaEngineCore6.UI
Imports GaldeLio.MyriadPlayoutCore6.Commands
Imports GaldeLio.MyriadPlayoutCore6.Hardware

''' <summary>
''' Shared set-up of the playout windows, and the dialogs that the log, the media editor and the
''' programs open through it.
''' </summary>
Public Class PlayoutCoreUIShared

    Public Shared Sub SetDebugMode(config As DebugConfig)
        ' A null config leaves debug settings unchanged.
        If config Is Nothing Then Return

        ' The lower parts' debug is set up before the playout UI's output starts.
        MediaEngCoreUIShared.SetDebugMode(config)
        ___BRDebug.InitDebug(config, True)

        ___BRDebug.Append("Myriad Playout Core UI Debug Initialised", DebugMode.Debug, DebugIndent.None)
    End Sub

    ''' <summary>
    ''' Asks the user for a hardware device and line; False when the dialog is cancelled. The
    ''' choice is written into params.
    ''' </summary>
    Public Shared Function SelectHardwareLine(owner As DependencyObject, database As MyriadDatabaseBase, hardwareManager As HardwareManagerBase,
                                              currentUser As MyriadUser, params As SelectHardwareLineParams) As Boolean
        Dim win As New Hardware.SelectHardwareLineWindow(database, hardwareManager, currentUser, params)
        Dim ownerWindow = If(owner Is Nothing, Nothing, Window.GetWindow(owner))
        If ownerWindow IsNot Nothing Then win.Owner = ownerWindow
        Return win.ShowDialog() = True
    End Function

    ''' <summary>
    ''' Asks the user for a media item in the library, searched as the browse parameters ask (text,
    ''' item type, content type, required attributes); Nothing when cancelled.
    ''' </summary>
    Public Shared Function BrowseForLibraryItemAsync(parentElement As FrameworkElement, databaseBasic As MyriadDatabaseBase, currentUser As MyriadUser,
                                                     mediaEngine As MyriadMediaEngineCore6.MediaEngine, qae As QnxtAudioEngine, appCallback As IAppCallback,
                                                     stationRecentInfo As Stations.StationRecentInformation, params As MediaLibrary.BrowseForLibraryItemParams) As Task(Of MediaItem)
        If params Is Nothing Then params = New MediaLibrary.BrowseForLibraryItemParams
        Dim searchParams As New SearchMediaParams With {
            .StationId = params.StationId,
            .AttributesStationId = params.StationId,
            .BasicSearchText = params.SearchText,
            .UseOrderByMostRested = params.UseOrderByMostRested}
        If params.MyriadItemType.HasValue Then
            searchParams.UseItemType = True
            searchParams.ItemType = CType(CInt(params.MyriadItemType.Value), MediaItemTypes)
        End If
        If params.RequiredContentType.HasValue Then
            searchParams.UseSearchContentType = True
            searchParams.SearchContentType = params.RequiredContentType.Value
        End If
        If params.RequiredAttributes.Count > 0 Then searchParams.AlternativeAttributes = New List(Of List(Of ItemAttribute)) From {params.RequiredAttributes.ToList}
        Return BrowseForLibraryItemAsync(parentElement, databaseBasic, currentUser, mediaEngine, qae, appCallback, stationRecentInfo, searchParams,
                                         params.BypassDateHourRestrictions, params.DefaultSelectedAttribute)
    End Function

    Public Shared Async Function BrowseForLibraryItemAsync(parentElement As FrameworkElement, databaseBasic As MyriadDatabaseBase, currentUser As MyriadUser,
                                                           mediaEngine As MyriadMediaEngineCore6.MediaEngine, qae As QnxtAudioEngine, appCallback As IAppCallback,
                                                           stationRecentInfo As Stations.StationRecentInformation, searchParams As SearchMediaParams, bypassDateHourRestrictions As Boolean,
                                                           Optional defaultSelectedAttribute As StationAttribute = Nothing) As Task(Of MediaItem)
        If searchParams IsNot Nothing Then searchParams.BypassDateHourRestrictions = bypassDateHourRestrictions
        Dim library = CreateLibraryView(databaseBasic, currentUser, mediaEngine, qae, appCallback, stationRecentInfo, searchParams, True)
        library.ViewModel.DefaultSelectedStationAttribute = defaultSelectedAttribute
        Dim selectButton As New Button With {.Content = My.Resources.PlayoutStringResources.SelectText, .IsDefault = True, .MinWidth = 80, .Margin = New Thickness(5)}
        Dim cancelButton As New Button With {.Content = My.Resources.GeneralResources.CancelText, .IsCancel = True, .MinWidth = 80, .Margin = New Thickness(5)}
        Dim buttons As New StackPanel With {.Orientation = Orientation.Horizontal, .HorizontalAlignment = HorizontalAlignment.Right}
        buttons.Children.Add(selectButton)
        buttons.Children.Add(cancelButton)
        Dim panel As New DockPanel
        DockPanel.SetDock(buttons, Dock.Bottom)
        panel.Children.Add(buttons)
        panel.Children.Add(library)
        Dim win = CreateLibraryWindow(parentElement, panel)
        Dim chosen As MediaItemViewModel = Nothing
        AddHandler selectButton.Click, Sub()
                                           chosen = library.ViewModel?.FilteredDisplayItems?.SelectedItem
                                           If chosen IsNot Nothing Then win.DialogResult = True
                                       End Sub
        AddHandler library.MediaItemLeftDoubleClicked, Sub(sender, e)
                                                           chosen = e.MediaItemViewModel
                                                           win.DialogResult = True
                                                       End Sub
        AddHandler win.Loaded, Sub() library.StartTile()
        If win.ShowDialog() <> True OrElse chosen Is Nothing Then Return Nothing
        If currentUser IsNot Nothing Then currentUser.Preferences.MediaItems.LastBrowsedMediaId = chosen.MediaId
        Await Task.CompletedTask
        Return chosen.MediaItem
    End Function

    ''' <summary>
    ''' Opens the media library in its own window beside the owner, showing the results of the search.
    ''' </summary>
    Public Shared Async Function ShowMediaLibraryAsync(owner As FrameworkElement, databaseBasic As MyriadDatabaseBase, currentUser As MyriadUser,
                                                       mediaEngine As MyriadMediaEngineCore6.MediaEngine, qae As QnxtAudioEngine, appCallback As IAppCallback,
                                                       stationRecentInfo As Stations.StationRecentInformation, searchParams As SearchMediaParams) As Task(Of Window)
        Dim library = CreateLibraryView(databaseBasic, currentUser, mediaEngine, qae, appCallback, stationRecentInfo, searchParams, False)
        Dim win = CreateLibraryWindow(owner, library)
        AddHandler win.Loaded, Sub() library.StartTile()
        AddHandler win.Closed, Sub() library.StopTile(True)
        win.Show()
        Await Task.CompletedTask
        Return win
    End Function

    Private Shared Function CreateLibraryView(databaseBasic As MyriadDatabaseBase, currentUser As MyriadUser, mediaEngine As MyriadMediaEngineCore6.MediaEngine,
                                              qae As QnxtAudioEngine, appCallback As IAppCallback, stationRecentInfo As Stations.StationRecentInformation,
                                              searchParams As SearchMediaParams, dialogMode As Boolean) As MediaLibraryView
        Dim stationId As Integer = If(searchParams?.StationId, 0)
        Dim library As New MediaLibraryView With {.StationId = stationId, .AttributesStationId = Math.Max(If(searchParams?.AttributesStationId, stationId), 0)}
        library.SetValue(MediaLibraryView.DialogModeProperty, dialogMode)
        library.MyriadDatabaseBasic = databaseBasic
        library.CurrentUser = currentUser
        library.MediaEngine = mediaEngine
        library.Qae = qae
        library.AppCallback = appCallback
        library.StationRecentInfo = stationRecentInfo
        If searchParams IsNot Nothing Then library.ViewModel.SearchMediaParams = searchParams
        Return library
    End Function

    Private Shared Function CreateLibraryWindow(owner As FrameworkElement, content As UIElement) As Window
        Dim win As New Window With {.Title = My.Resources.DatabaseResources.MediaLibraryText, .Content = content, .Width = 1000, .Height = 650}
        Dim ownerWindow = If(owner Is Nothing, Nothing, Window.GetWindow(owner))
        If ownerWindow IsNot Nothing Then
            win.Owner = ownerWindow
            win.WindowStartupLocation = WindowStartupLocation.CenterOwner
        Else
            win.WindowStartupLocation = WindowStartupLocation.CenterScreen
        End If
        Return win
    End Function

    ''' <summary>
    ''' Opens a media packet in its window beside the owner; Nothing (after a message) when the
    ''' packet can't be read.
    ''' </summary>
    Public Shared Async Function EditMediaPacketAsync(owner As DependencyObject, database As MyriadDatabase, stationId As Integer, currentUser As MyriadUser,
                                                      packetReference As Integer, mediaEngine As MyriadMediaEngineCore6.MediaEngine, appCallback As IAppCallback) As Task(Of MediaPacketWindow)
        If database?.Media Is Nothing OrElse packetReference = 0 Then Return Nothing
        Dim win As New MediaPacketWindow(database, stationId, currentUser)
        Dim failMessage = Await win.LoadPacketAsync(packetReference)
        If failMessage > "" Then
            MessageBox.Show(failMessage, GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
            Return Nothing
        End If
        Dim ownerWindow = If(owner Is Nothing, Nothing, Window.GetWindow(owner))
        If ownerWindow IsNot Nothing Then win.Owner = ownerWindow
        win.Show()
        Return win
    End Function

    ''' <summary>
    ''' Lists the commands that command items and macros may use, by area. Without a command
    ''' processor in this program the list is empty, and the user is sent to Smooth Edit in playout.
    ''' </summary>
    Public Shared Sub DisplayAvailableMacroCommands(sharedSettings As SharedSettings)
        Dim commands = ProcessorBase.GetAllCommands()
        If commands.Count = 0 Then
            MessageBox.Show(My.Resources.PlayoutStringResources.UseSmoothEditWithinMyriadPlayoutToSeeAvailableCommandsText, GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Information)
            Return
        End If

        Dim text As New StringBuilder
        For Each area In From c In commands Group c By key = c.Area Into Group Order By key
            text.AppendLine(area.key.ToString())
            For Each detail In From c In area.Group Order By c.Verb
                text.AppendLine("    " & detail.Format & If(String.IsNullOrEmpty(detail.Description), "", "  -  " & detail.Description))
            Next
            text.AppendLine()
        Next

        Dim win As New Window With {
            .Title = My.Resources.PlayoutStringResources.DisplayAvailableCommandsText,
            .Width = 640, .Height = 480,
            .WindowStartupLocation = WindowStartupLocation.CenterScreen,
            .Content = New TextBox With {.Text = text.ToString(), .IsReadOnly = True, .FontFamily = New Media.FontFamily("Consolas"),
                                         .VerticalScrollBarVisibility = ScrollBarVisibility.Auto, .HorizontalScrollBarVisibility = ScrollBarVisibility.Auto}}
        win.Show()
    End Sub

End Class
