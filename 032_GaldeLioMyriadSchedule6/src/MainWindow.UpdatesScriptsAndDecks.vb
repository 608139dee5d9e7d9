' Handles the main window's commands and menu actions for update checks, the demo media pack bar,
' live-read scripts, song and link category decks, and the research pane. Each command property
' returns a Prism DelegateCommand backing field, and the private methods beside it do the work.
' The research pane's layout comes from the current user's schedule-edit preferences. Assigning
' ResearchEngine or IsResearchPaneVisible calls UpdateResearchPaneActualVisibility, which sizes
' ResearchPaneColumn, saves the width through SaveResearchPaneWidth and raises change
' notifications for the derived availability and visibility properties. Live-read scripts are read
' again from the database each time their submenu opens.
Imports Telerik.Windows.Controls
Imports System.ComponentModel
Imports System.IO
Imports GaldeLio.MyriadMediaEngineCore6.MediaEngine
Imports GaldeLio.MyriadSchedule6.HelperWpf
Imports GaldeLio.MyriadMediaEngineCore6.UI
Imports System.Diagnostics
Imports System.Text
Imports System.Windows.Documents
Imports System.Windows.Input
Imports Telerik.Windows.Controls.Docking
Imports GaldeLio.MyriadCore6.AudioVideoCoreTypes
Imports GaldeLio.MyriadCore6.MyriadSchedulingTypes
Imports GaldeLio.MyriadPlayoutCore6
Imports GaldeLio.MyriadPlayoutCore6.UI
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.UI
Imports GaldeLio.Common6.Metrics
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadCore6.MyriadScheduling
Imports GaldeLio.MyriadCore6.MediaInfoTypes
Imports System.Windows
Imports GaldeLio.Common6
Imports GaldeLio.MyriadDatabaseCore6.Research
Imports GaldeLio.MyriadDatabaseCore6.UI.SearchControl
Imports ItemSearchResults = GaldeLio.MyriadDatabaseCore6.MyriadDatabaseSearch.ItemSearchResults
Imports GaldeLio.MyriadDatabaseCore6.MyriadDatabaseSearch
Imports System.Windows.Threading
Imports Microsoft.Win32
Imports GaldeLio.MyriadMediaEditorCore6.UI
Imports GaldeLio.Common6.UI.MultiSelectTreeView
Imports System.Globalization.CultureInfo
Imports System.Xml.Serialization
Imports Telerik.Windows.Controls.GridView
Imports TelerikCommon = Telerik.Windows.Controls
Imports TelerikInput = Telerik.Windows.Controls
Imports GaldeLio.Common6.CommonWarnings
Imports GaldeLio.Common6.DataGridHelpers
Imports GaldeLio.Common6.UI.DragDropFilesProvider
Imports GaldeLio.MyriadDatabaseCore6.ScheduleWatching
Imports GaldeLio.MyriadDatabaseCore6.Scheduling
Imports GaldeLio.MyriadDatabaseCore6.TrafficSystems
Imports Telerik.Licensing.Client.Runtime
Imports Encoder = System.Text.Encoder
Imports Newtonsoft.Json
Imports Files = GaldeLio.Common6.SystemFiles.Files
Imports Path = GaldeLio.Common6.SystemFiles.Path
Imports GaldeLio.Publishing6
Imports NetSparkle.UI.WPF

Partial Friend Class MainWindow
    Inherits System.Windows.Window

#Region "Backing variables that can be registered"
    ' Backing variables that can be registered

#End Region

#Region "Commands"
    ' Commands

    ''' <summary>
    ''' This command is in the model object because the functionality applies
    ''' to many objects and can be accessed via different user interface items on
    ''' different windows.
    ''' </summary>
    Public ReadOnly Property CheckForUpdatesCommand As Prism.Commands.DelegateCommand
        Get
            ' The property has no setter, so whatever assigns _CheckForUpdatesCommand decides
            ' which handler runs.
            Return _CheckForUpdatesCommand
        End Get
    End Property

    ' Temporary store of services playing tasks

    Public Property IsDemoPackBarVisible As Boolean
        Get
            Return _IsDemoPackBarVisible
        End Get
        Set(Value As Boolean)
            ' The equality check means an unchanged assignment raises no PropertyChanged, so
            ' bindings refresh only on a real change.
            If Not _IsDemoPackBarVisible.Equals(Value) Then
                _IsDemoPackBarVisible = Value
                NotifyPropertyChanged(NameOf(IsDemoPackBarVisible))
            End If
        End Set
    End Property

    Public ReadOnly Property HideDemoPackBarCommand As Prism.Commands.DelegateCommand
        Get
            Return _HideDemoPackBarCommand
        End Get
    End Property

    Private Sub HideDemoPackBar()
        ' Hides the bar for the current session only; unlike NeverShowDemoBar, nothing is written
        ' to settings.
        IsDemoPackBarVisible = False
    End Sub

    Public ReadOnly Property NeverShowDemoBarCommand As Prism.Commands.DelegateCommand
        Get
            Return _NeverShowDemoBarCommand
        End Get
    End Property

    Private Sub NeverShowDemoBar()
        ' The message is shown before the setting is saved, so the user learns about the File menu
        ' alternative even if saving fails.
        MessageBox.Show(My.Resources.PlayoutStringResources.ThereIsAMenuItemOnFileMenuToDownloadDemoPackText,
                         ___BRGeneral.GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Information)
        ' Any exception from hiding the bar or saving settings is swallowed, and the method
        ' returns normally.
        Try
            IsDemoPackBarVisible = False
            ' My.Settings.Save writes the flag to user settings straight away, so the choice
            ' persists after the application closes.
            My.Settings.NeverShowDownloadBar = True
            My.Settings.Save()
        Catch ex As Exception
        End Try
    End Sub

    Public ReadOnly Property DownloadDemoPackCommand As Prism.Commands.DelegateCommand
        Get
            Return _DownloadDemoPackCommand
        End Get
    End Property

    ''' <summary>
    ''' After the user agrees, installs the demo media pack the user picks, as Import Media Pack does.
    ''' </summary>
    Private Sub DownloadDemoPackAsync()
        ' Any answer other than Yes, including closing the dialog, exits with the bar unchanged;
        ' Yes is the default button.
        If MessageBox.Show(My.Resources.PlayoutStringResources.DownloadAndInstallDemoMediaPackPromptText, ___BRGeneral.GetApplicationTitle(),
                           MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.Yes) <> MessageBoxResult.Yes Then Exit Sub
        IsDemoPackBarVisible = False
        ' Reuses the Import Media Pack menu handler directly, passing this window as sender and
        ' Nothing as the event args.
        ImportMediaPackMenuItem_Click(Me, Nothing)
    End Sub

    ''' <summary>
    ''' Asks the updater for a newer version, making it first when updates are on and none was made.
    ''' </summary>
    Private Async Sub CheckForUpdatesAsync()
        ' The handler is created lazily. The second check covers setup leaving SparkleHandler as
        ' Nothing, in which case the request does nothing.
        If My.Application.SparkleHandler Is Nothing Then Await My.Application.SetupUpdateHandlerAsync()
        If My.Application.SparkleHandler IsNot Nothing Then Await My.Application.SparkleHandler.CheckForUpdatesAtUserRequest()
    End Sub

    ''' <summary>
    ''' The play histories of media items, for the current station (the first open one else).
    ''' </summary>
    Private Async Sub ShowItemHistories()
        ' An active station with id 5 gives 5. With no active station, GetFirstActiveStationId is
        ' used instead, and a negative result such as -1 is clamped to 0 by Math.Max.
        Dim stationId As Integer = Math.Max(If(Me.ActiveStation?.StationInfo?.StationId, My.Application.GetFirstActiveStationId), 0)
        Dim win As New MediaItemHistoryWindow(My.Application.MyriadDatabase, stationId, My.Application) With {
            .Owner = Me, .DisplayMode = MediaItemHistoryWindow.DisplayModeEnum.Items}
        ' Information is loaded before Show, so the window first appears already populated.
        Await win.LoadInformationAsync(False)
        win.Show()
    End Sub

    Public Property LiveReadScripts As List(Of MyriadDatabaseBase.LiveReadScriptInfo)
        Get
            ' The getter never returns Nothing: after Nothing has been assigned, the next read
            ' creates and keeps a new empty list.
            If _LiveReadScripts Is Nothing Then
                _LiveReadScripts = New List(Of MyriadDatabaseBase.LiveReadScriptInfo)
            End If
            Return _LiveReadScripts
        End Get
        Set(Value As List(Of MyriadDatabaseBase.LiveReadScriptInfo))
            ' List.Equals compares references, so assigning a freshly read list always notifies,
            ' even when its contents match the old one.
            If _LiveReadScripts Is Nothing OrElse Not _LiveReadScripts.Equals(Value) Then
                _LiveReadScripts = Value
                NotifyPropertyChanged(NameOf(LiveReadScripts))
            End If

        End Set
    End Property

    Private WithEvents _LiveReadScripts As List(Of MyriadDatabaseBase.LiveReadScriptInfo)

    Private Sub LiveReadScriptsMenu_SubmenuOpened(sender As Object, e As RoutedEventArgs) Handles LiveReadScriptsMenu.SubmenuOpened
        ' Re-reading on every opening keeps the menu current with the scripts folder. If
        ' MyriadDatabase is Nothing, the property is set to Nothing, and its getter then supplies
        ' an empty list.
        LiveReadScripts = MyriadDatabase?.ReadLiveReadScripts()
    End Sub

    Private Sub OpenLiveReadScriptsFolderMenuItem_Click(sender As Object, e As RoutedEventArgs) Handles OpenLiveReadScriptsFolderMenuItem.Click
        If _MyriadDatabase IsNot Nothing Then
            ' Explorer receives the scripts folder path as its argument. The Using block disposes
            ' only the Process object; the Explorer window stays open.
            Using folder As Process = New Process()
                folder.StartInfo.FileName = "explorer.exe"
                folder.StartInfo.Arguments = _MyriadDatabase.FileLocations.Scripts
                folder.Start()
            End Using
        End If
    End Sub

    Public ReadOnly Property ShowLiveReadScriptCommand As Prism.Commands.DelegateCommand(Of MyriadDatabaseBase.LiveReadScriptInfo)
        Get
            Return _ShowLiveReadScriptCommand
        End Get
    End Property

    ''' <summary>
    ''' A Nothing argument does nothing.
    ''' </summary>
    Private Sub ExecuteShowLiveReadScript(arg As MyriadDatabaseBase.LiveReadScriptInfo)
        If arg IsNot Nothing Then
            ' Check for active live script window
            Try
                ' Searches every window in the application for the first SimpleHtmlWindow,
                ' whatever its owner. The result is typed Object, so the member calls below are
                ' late-bound and resolved at run time.
                Dim window = (From win In Application.Current.Windows.Cast(Of Object)
                              Where TypeOf win Is SimpleHtmlWindow).FirstOrDefault()
                If window IsNot Nothing Then
                    If window.WindowState = WindowState.Minimized Then
                        window.WindowState = WindowState.Normal
                    End If
                    window.SetText(MyriadDatabase.ReadLiveReadScript(arg.Reference))
                    window.FileTitle = IO.Path.GetFileNameWithoutExtension(arg.Reference)
                Else
                    ' The throw deliberately sends control to the Catch block, which builds a new
                    ' window. Any other exception raised while updating an existing window also
                    ' ends there, so a fresh window is opened.
                    Throw New Exception
                End If
            Catch
                ' If no windows create new
                Dim htmlDisplayWindow = New SimpleHtmlWindow()
                ' A positive width means a previous position was recorded, so those bounds are
                ' restored. Otherwise the window is centred over the main window.
                If My.Application.LiveScriptWindowLastPosition.Width > 0 Then
                    htmlDisplayWindow.Left = My.Application.LiveScriptWindowLastPosition.Left
                    htmlDisplayWindow.Top = My.Application.LiveScriptWindowLastPosition.Top
                    htmlDisplayWindow.Width = My.Application.LiveScriptWindowLastPosition.Width
                    htmlDisplayWindow.Height = My.Application.LiveScriptWindowLastPosition.Height
                    HelperWpf.EnsureWindowIsOnScreen(htmlDisplayWindow)
                Else
                    HelperWpf.CenterOverElement(htmlDisplayWindow, Me)
                End If
                htmlDisplayWindow.Owner = Me

                If CurrentUser?.Preferences?.Layout?.ShowLargeFonts = True Then
                    ' Way to make sure it only turns on if it's already largefonts (=true)
                    ' But don't want it there unless we remove the large font tag from playoutstrings
                    htmlDisplayWindow.ShowLargeFonts = True
                End If

                ' The title is the resource prefix followed directly by the script's header.
                htmlDisplayWindow.Title = String.Concat(My.Resources.PlayoutStringResources.LiveReadScriptHyphenText, arg.Header)
                htmlDisplayWindow.Show()
                AddHandler htmlDisplayWindow.Unloaded,
                                    Sub()
                                    End Sub

                ' Text and file title are set the same way as in the reuse path, after the window
                ' has been shown.
                htmlDisplayWindow.SetText(MyriadDatabase.ReadLiveReadScript(arg.Reference))
                htmlDisplayWindow.FileTitle = IO.Path.GetFileNameWithoutExtension(arg.Reference)
            End Try
        End If
    End Sub

    Public ReadOnly Property AddNewSongCommand As Prism.Commands.DelegateCommand(Of ActiveStationInfo)
        Get
            Return _AddNewSongCommand
        End Get
    End Property

    ''' <summary>
    ''' A Nothing station makes the add-item commands that use this check unavailable; any other
    ''' station allows them.
    ''' </summary>
    Private Function CanAddNewItem(station As ActiveStationInfo) As Boolean
        If station Is Nothing Then Return False
        Return True
    End Function

    Public ReadOnly Property AddNewLinkCommand As Prism.Commands.DelegateCommand(Of ActiveStationInfo)
        Get
            Return _AddNewLinkCommand
        End Get
    End Property

    Public ReadOnly Property AddNewAdvertCommand As Prism.Commands.DelegateCommand(Of ActiveStationInfo)
        Get
            Return _AddNewAdvertCommand
        End Get
    End Property

    Public ReadOnly Property ShowSongCategoryDecksCommand As Prism.Commands.DelegateCommand(Of ActiveStationInfo)
        Get
            Return _ShowSongCategoryDecksCommand
        End Get
    End Property

    Private Function CanShowCategoryDecks(station As ActiveStationInfo) As Boolean
        ' Availability is decided entirely by StationManagement for the given station.
        Return StationManagement.CanShowCategoryDecks(station)
    End Function

    Private Sub ShowSongCategoryDecks(station As ActiveStationInfo)
        ' The current stack trace is examined to find which kind of caller invoked the command,
        ' and that type is sent with the tracking event.
        Dim callerType = GetDelegateCommandCallerType(New StackTrace)
        Dim eventData As New Dictionary(Of String, String) From {
            {"callerType", callerType.ToString()}
        }
        _WindowWatcher.TrackEvent("ShowSongCategoryDecks", eventData)
        ' A Nothing station is replaced by FirstActiveStation only after tracking, so the event is
        ' recorded either way.
        If station Is Nothing Then
            station = FirstActiveStation
        End If
        ' SongFilterMask limits the deck browser to song types; ShowLinkCategoryDecks is identical
        ' apart from its mask and event name.
        StationManagement.ShowCategoryDeckBrowser(Me, station, MediaItemTypes.SongFilterMask)
    End Sub

    Public ReadOnly Property ShowLinkCategoryDecksCommand As Prism.Commands.DelegateCommand(Of ActiveStationInfo)
        Get
            Return _ShowLinkCategoryDecksCommand
        End Get
    End Property

    Private Sub ShowLinkCategoryDecks(station As ActiveStationInfo)
        Dim callerType = GetDelegateCommandCallerType(New StackTrace)
        Dim eventData As New Dictionary(Of String, String) From {
            {"callerType", callerType.ToString()}
        }
        _WindowWatcher.TrackEvent("ShowLinkCategoryDecks", eventData)
        If station Is Nothing Then
            station = FirstActiveStation
        End If
        ' LinkTypeFilterMask limits the browser to link types, otherwise following the same steps
        ' as the song version.
        StationManagement.ShowCategoryDeckBrowser(Me, station, MediaItemTypes.LinkTypeFilterMask)
    End Sub

    Public Property ResearchEngine As ResearchEngine
        Get
            Return _ResearchEngine
        End Get
        Set(Value As ResearchEngine)
            ' IsResearchPaneAvailable depends on ResearchEngine, so it is notified too, and the
            ' column layout is recomputed. When the current value is Nothing, every assignment
            ' notifies, including assigning Nothing again.
            If _ResearchEngine Is Nothing OrElse Not _ResearchEngine.Equals(Value) Then
                _ResearchEngine = Value
                NotifyPropertyChanged(NameOf(ResearchEngine))
                NotifyPropertyChanged(NameOf(IsResearchPaneAvailable))
                UpdateResearchPaneActualVisibility()
            End If
        End Set
    End Property

    Private WithEvents _ResearchEngine As ResearchEngine

    Public Property IsResearchPaneVisible As Boolean
        Get
            ' Without schedule-edit preferences, the pane reports hidden. The setter then ignores
            ' values and raises no notification.
            If CurrentUser?.Preferences?.ScheduleEdit Is Nothing Then
                Return False
            Else
                Return CurrentUser.Preferences.ScheduleEdit.IsResearchPaneVisible
            End If
        End Get
        Set(Value As Boolean)
            If CurrentUser?.Preferences?.ScheduleEdit IsNot Nothing Then
                CurrentUser.Preferences.ScheduleEdit.IsResearchPaneVisible = Value
                NotifyPropertyChanged(NameOf(IsResearchPaneVisible))
                UpdateResearchPaneActualVisibility()
            End If
        End Set
    End Property

    Private Sub UpdateResearchPaneActualVisibility()
        ' There are three layouts. Expanded uses the saved width, a minimum of 260 and no maximum;
        ' collapsed pins the column at 36 through MinWidth and MaxWidth without setting Width;
        ' hidden saves the width, then sets it to 0. For example, a saved width of 400 when
        ' expanded gives a 400-wide column.
        If IsResearchPaneAvailable Then
            If CurrentUser?.Preferences?.ScheduleEdit?.IsResearchPaneVisible = True Then
                If CurrentUser?.Preferences?.ScheduleEdit?.IsResearchPaneExpanded = True Then
                    ResearchPaneColumn.Width = New GridLength(CurrentUser.Preferences.ScheduleEdit.ResearchPaneWidth)
                    ResearchPaneColumn.MinWidth = 260
                    ResearchPaneColumn.MaxWidth = Double.PositiveInfinity
                Else
                    ResearchPaneColumn.MinWidth = 36
                    ResearchPaneColumn.MaxWidth = 36
                End If
            Else
                ' The width is saved before zeroing the column; otherwise ActualWidth would
                ' already be 0 and the user's width would be lost.
                SaveResearchPaneWidth()
                ResearchPaneColumn.MinWidth = 0
                ResearchPaneColumn.Width = New GridLength(0)
                ' Reduce width of column
            End If
        Else
            ' When the pane is unavailable, only the width is saved and the column sizes are left
            ' as they are.
            SaveResearchPaneWidth()
        End If

        ' Both notifications are raised on every call, because availability also depends on the
        ' active station and the user, not just the engine.
        NotifyPropertyChanged(NameOf(IsResearchPaneAvailable))
        NotifyPropertyChanged(NameOf(IsResearchPaneActuallyVisible))
    End Sub

    ''' <summary>
    ''' Saves the column width unless the column is 0 wide or the pane is collapsed to its strip.
    ''' </summary>
    Private Sub SaveResearchPaneWidth()
        ' Saving only while expanded stops a 36-wide collapsed strip or a hidden column from
        ' overwriting the user's chosen width.
        If ResearchPaneColumn.ActualWidth > 0 AndAlso CurrentUser?.Preferences?.ScheduleEdit?.IsResearchPaneExpanded = True Then
            CurrentUser.Preferences.ScheduleEdit.ResearchPaneWidth = ResearchPaneColumn.ActualWidth
        End If
    End Sub


    Public ReadOnly Property IsResearchPaneAvailable As Boolean
        Get
            ' Each condition must hold in order: an engine, enabler code info for the active
            ' station with SchedulePlus set, and schedule-edit preferences.
            If ResearchEngine Is Nothing Then
                Return False
            ElseIf ActiveStation?.StationInfoViewModel?.EnablerCodeInfo Is Nothing Then
                Return False
            ElseIf Not ActiveStation.StationInfoViewModel.EnablerCodeInfo.SchedulePlus Then
                Return False
            ElseIf CurrentUser?.Preferences?.ScheduleEdit Is Nothing Then
                Return False
            Else
                Return True
            End If
        End Get
    End Property

    Public ReadOnly Property IsResearchPaneActuallyVisible As Boolean
        Get
            ' Visibility requires availability first, so a pane the user chose to show stays
            ' hidden while it is unavailable.
            If Not IsResearchPaneAvailable Then
                Return False
            Else
                Return IsResearchPaneVisible
            End If
        End Get
    End Property


    Private Sub SupportWarningButtonDropDownOpening(sender As Object, e As RoutedEventArgs)
        Dim dropDown = TryCast(sender, RadDropDownButton)
        Dim popupContent = TryCast(dropDown.DropDownContent, FrameworkElement)
        ' The popup content is bound to this window so that its bindings resolve against the
        ' window's properties.
        If popupContent IsNot Nothing Then
            ' If the menu was loaded after DataContext has already been set, there is no need to update the DataContext.
            popupContent.DataContext = Me
        End If
    End Sub

    ''' <summary>
    ''' Closes the support-warning dropdown when an item is released, leaving the click unhandled so
    ''' the item's own action still runs.
    ''' </summary>
    Private Sub SupportWarningMenuItem_OnPreviewMouseLeftButtonUp(sender As Object, e As MouseButtonEventArgs)
        ' make sure that click event is handled (for opening the browser)
        e.Handled = False
        ' hide popup
        SupportWarningDropDownButton.IsOpen = False
    End Sub

    Private Sub ExpandCollapseResearchPaneButton_Click(sender As Object, e As RoutedEventArgs) Handles ExpandResearchPaneButton.Click, CollapseResearchPaneButton.Click
        ' Toggles the pane. Collapsing stores the current width, then pins the column at 30;
        ' expanding removes the maximum, sets a minimum of 220 and restores the width. For
        ' example, collapsing at 400 stores 400, and expanding again returns the column to 400.
        If CurrentUser?.Preferences?.ScheduleEdit IsNot Nothing Then
            If CurrentUser.Preferences.ScheduleEdit.IsResearchPaneExpanded = True Then
                CurrentUser.Preferences.ScheduleEdit.ResearchPaneWidth = ResearchPaneColumn.ActualWidth
                CurrentUser.Preferences.ScheduleEdit.IsResearchPaneExpanded = False
                ResearchPaneColumn.MinWidth = 30
                ResearchPaneColumn.MaxWidth = 30
            Else
                CurrentUser.Preferences.ScheduleEdit.IsResearchPaneExpanded = True
                ResearchPaneColumn.MaxWidth = Double.PositiveInfinity
                ResearchPaneColumn.MinWidth = 220
                ResearchPaneColumn.Width = New GridLength(CurrentUser.Preferences.ScheduleEdit.ResearchPaneWidth)
            End If
        End If
    End Sub
#End Region

#Region " Updates Wizard "

    Private Sub OpenUpdateWizardButton_Click(sender As Object, e As RoutedEventArgs) Handles OpenUpdateWizardButton.Click
        ' The button forwards to the shared metadata wizard command, so it runs the same handler
        ' as the command's other entry points.
        OpenUpdateMediaMetadataWizardCommand.Execute()
    End Sub

#End Region


End Class
