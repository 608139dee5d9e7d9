Imports System.Windows
Imports GaldeLio.Common6.UI
Imports GaldeLio.Directory6
Imports GaldeLio.Licensing6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadPlayoutCore6
Imports GaldeLio.MyriadPlayoutCore6.UI
Imports Prism.Commands

''' <summary>
''' More members the Application's pieces and windows use: the directory's event log, the theme of
''' the open windows, the preferences of the extra windows, the licence details, logging in again
''' and finding the open view tiles.
''' </summary>
Partial Public Class Application

    ''' <summary>The logins of this run, for the status bar.</summary>
    Friend LoginCount As Integer

    ''' <summary>The favourites sets the tiles share; their keys fire through the program's quick play.</summary>
    Friend ReadOnly Property Favourites As New FavouritesModel With {.AppCallback = Me}

    Friend Property MediaReportWindowPreferences As MediaLibraryTilePreferences
    Friend Property ReplicateMediaWindowLibraryPreferences As MediaLibraryTilePreferences

    ''' <summary>
    ''' Keeps the media report window's preferences in the user's OtherPreferences6x.xml (read at login),
    ''' beside the other windows' preferences already there.
    ''' </summary>
    Friend Async Function SaveMediaReportWindowPreferencesToFileAsync() As Task(Of Boolean)
        Dim folder = CurrentUser?.Preferences?.BaseDirectory
        If folder Is Nothing OrElse MediaReportWindowPreferences Is Nothing Then Return False
        Dim filename = IO.Path.Combine(folder, "OtherPreferences6x.xml")
        Dim preferences = MediaReportWindowPreferences
        Return Await Task.Run(Function()
                                  Dim saved = DesktopAppShared.ReadUserTilePreferences(filename)
                                  saved("MediaReportWindow.MediaLibraryView") = preferences
                                  Return DesktopAppShared.WriteUserTilePreferences(filename, saved, True)
                              End Function)
    End Function

    ''' <summary>
    ''' Opens the item's scheduled operations (its future moves) beside the owner, titled with the
    ''' item; False when no database is open or there is no item.
    ''' </summary>
    Friend Function DisplayScheduledMediaOperationWindowAsync(owner As Window, mediaId As Integer, titleText As String) As Task(Of Boolean)
        If MyriadDatabase Is Nothing OrElse mediaId <= 0 Then Return Task.FromResult(False)
        Dim win As New MyriadDatabaseCore6.UI.FutureMoves.MediaItemFutureMovesWindow(MyriadDatabase, mediaId) With {.Owner = owner}
        win.Title = win.Title & ": " & titleText
        win.Show()
        Return Task.FromResult(True)
    End Function

    ''' <summary>Where the live read script window was last; a Width of 0 when it has not been open.</summary>
    Friend LiveScriptWindowLastPosition As Rect

    ''' <summary>The program as the licence details show it, kept current as stations open and close.</summary>
    Friend ReadOnly Property LicensedAppDetails As New LicensedAppDetails

    ''' <summary>
    ''' Writes the event to the Directory's history; nothing is written while no Directory is open.
    ''' </summary>
    Friend Function AddEventToDirectoryAsync(item As EventItem) As Task
        If DirectoryDatabase Is Nothing OrElse item Is Nothing Then Return Task.CompletedTask
        Return DirectoryDatabase.AddEventAsync(item)
    End Function

    ''' <summary>
    ''' After the theme changed: the open windows take the new theme's background and foreground.
    ''' </summary>
    Private Sub UpdateTheme()
        For Each w As Window In Windows
            BackgroundColourManager.HookWindowForBackground(w)
        Next
    End Sub

    ''' <summary>
    ''' Prompts for a login again after a logout.
    ''' </summary>
    Private Async Sub LoginAsync()
        Await PromptForLoginAsync(LoginReasonEnum.PostLogout, "", CmdLineSilent)
    End Sub

    Private Sub UpdateLicenseManagerAppData()
        With LicensedAppDetails
            .ApplicationTitle = GetApplicationTitle()
            .AppProductId = LICENSE_PRODUCTID
            .AppAssemblyName = Info.AssemblyName
        End With
    End Sub

    ''' <summary>
    ''' The attributes station of the first open station; -1 when none is open.
    ''' </summary>
    Friend Function GetFirstActiveAttributesStationId() As Integer
        Dim stationId = GetFirstActiveStationId()
        If stationId < 0 OrElse MyriadDatabase Is Nothing Then Return stationId
        Return MyriadDatabase.GetStationAttributesId(stationId)
    End Function

    ' The keyboard's player, log and recorder commands (DesktopAppShared's key bindings).
    Friend ReadOnly Property MediaPlayerPlayPauseToggleCommand As New DelegateCommand(Of MediaPlayerBase)(AddressOf MediaPlayerPlayPauseToggle)
    Friend ReadOnly Property MediaPlayerPlayCommand As New DelegateCommand(Of MediaPlayerBase)(AddressOf MediaPlayerPlay)
    Friend ReadOnly Property MediaPlayerPauseCommand As New DelegateCommand(Of MediaPlayerBase)(AddressOf MediaPlayerPause)
    Friend ReadOnly Property MediaPlayerReCueCommand As New DelegateCommand(Of MediaPlayerBase)(AddressOf MediaPlayerReCue)
    Friend ReadOnly Property MediaPlayerCloseCommand As New DelegateCommand(Of MediaPlayerBase)(AddressOf MediaPlayerClose)
    Friend ReadOnly Property RecordIntoPersonalRangeCommand As New DelegateCommand(AddressOf RecordIntoPersonalRangeAsync)
    ''' <summary>The first open log view goes to now.</summary>
    Friend ReadOnly Property LogViewJumpHomeCommand As New DelegateCommand(Async Sub()
                                                                              Dim view = GetFirstViewTileOfType(Of LogView)()
                                                                              If view IsNot Nothing Then Await view.JumpToNowAsync()
                                                                          End Sub)

    Friend Function GetAllViewTilesOfType(Of T)() As List(Of T)
        Return ActiveTiles.OfType(Of T).ToList
    End Function

    Friend Function GetFirstViewTileOfType(Of T)() As T
        Return ActiveTiles.OfType(Of T).FirstOrDefault
    End Function

End Class
