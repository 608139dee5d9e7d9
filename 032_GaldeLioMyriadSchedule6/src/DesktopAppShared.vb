' Shared helpers for the desktop windows: a pool of smooth edit windows that are recycled rather
' than destroyed, opening or reactivating per-station SmartInfo and media information windows, and
' keyboard-binding state. Closing a pooled smooth editor only marks its cache entry Available and
' hides it, while TerminateSmoothEditors really closes and drops every entry when the app shuts
' down. Each info-window method scans My.Application.Windows for a window on the same station,
' restores and focuses it, and otherwise creates one owned by the sender's window and centred over
' the sender. Key-binding methods toggle shared flags and add or clear window input bindings, and
' InitialiseApplicationWideKeyHandler hooks WPF's PreProcessInput so global shortcuts are seen
' before controls handle input.
Imports Telerik.Windows.Controls
Imports Telerik.Windows.Controls.Navigation
Imports GaldeLio.Common6
Imports GaldeLio.Common6.Enumerations
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadCore6.Qae
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.StreamingData
Imports GaldeLio.MyriadDatabaseCore6.SmartInfo
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadMediaEditorCore6.UI
Imports GaldeLio.MyriadPlayoutCore6
Imports GaldeLio.MyriadPlayoutCore6.UI
Imports System.Text.Json
Imports GaldeLio.Localisation
Imports Telerik.Windows.Controls.FileDialogs
Imports GaldeLio.MyriadDatabaseCore6.UI
Imports Telerik.Windows
Imports System.Windows
Imports System.Windows.Input
Imports System.Windows.Interop
Imports System.Data.Entity

Partial Friend Class DesktopAppShared
    Public Const MAX_SMOOTHEDITWINDOW_COUNT As Integer = 5
    Private Const MAX_IMPORT_PROGRESSCOUNT As Short = 4


    ''' <summary>
    ''' Starts False and is changed only by EnableQaeKeyBindings and DisableQaeKeyBindings.
    ''' </summary>
    Private Shared _QaeKeyBindingsActive As Boolean = False

    ''' <summary>
    ''' Set True by AddKeyBindings and False by RemoveKeyBindings.
    ''' </summary>
    Private Shared _GeneralKeyBindingsActive As Boolean
    ''' <summary>
    ''' Entries are reused: an entry with State Available and MediaId 0 is free for another edit,
    ''' and it keeps its hidden Window until TerminateSmoothEditors runs.
    ''' </summary>
    Private Shared ReadOnly _SmoothEditorsCache As New List(Of SmoothEditorState)

    ''' <summary>
    ''' The entry is matched by reference to the closing window; a window not in the cache is left
    ''' alone and its HideWindow flag is not set.
    ''' </summary>
    Friend Shared Sub HandleSmoothEditClosing(sender As SmoothEditWindow, e As SmoothEditWindow.CloseDelegateArgs)
        ' Find the smooth editor and reset it/hide the window
        Dim smEditor = _SmoothEditorsCache.Where(Function(x) (x.Window Is sender)).FirstOrDefault()
        If smEditor IsNot Nothing Then
            smEditor.State = SmoothEditorState.StateEnum.Available
            smEditor.MediaId = 0
            e.HideWindow = True
            ' Focus errors are swallowed, and a Nothing owner is skipped by the null-conditional
            ' call.
            Try
                ' Put the focus back to the owner window
                CType(sender.Owner, System.Windows.UIElement)?.Focus()
            Catch ex As Exception
            End Try
        End If
    End Sub

    ' Called when closing the app to free up the references
    Public Shared Sub TerminateSmoothEditors()
        ' ToList takes a snapshot because the loop removes entries from the list it would
        ' otherwise be enumerating, which List(Of T) rejects.
        For Each smEditor In _SmoothEditorsCache.ToList
            With smEditor
                ' Need to reset the specific handler to prevent an infinite loop
                .Window.CloseDelegate = Nothing
                ' A failing Close is ignored so the remaining editors are still released and
                ' removed.
                Try
                    .Window.Close()
                Catch ex As Exception
                End Try
                .Window = Nothing
            End With
            _SmoothEditorsCache.Remove(smEditor)
        Next
    End Sub


    ''' <summary>
    ''' The loop has no Exit For, so if several SmartInfo windows share the station, each is
    ''' restored and focused and the last one wins.
    ''' </summary>
    Friend Shared Sub DisplaySmartInfoWindow(sender As Window, e As IViewTileSmartInfoSource.DisplaySmartInfoItemEventArgs)


        Dim infoWindow As SmartInfoWindow = Nothing

        For Each wind In My.Application.Windows
            If TypeOf wind Is SmartInfoWindow Then
                Dim infoWin = CType(wind, SmartInfoWindow)
                ' If SmartInfoControl is Nothing the comparison yields Nothing, which If treats as
                ' False, so that window is skipped.
                If infoWin.SmartInfoControl?.SmartInfoEngine.StationId = e.StationId Then
                    Try
                        If Not infoWin.IsVisible Then infoWin.Show()

                        If infoWin.WindowState = WindowState.Minimized Then
                            infoWin.WindowState = WindowState.Normal
                        End If

                        infoWin.Focus()
                        ' Recorded only after Show and Focus succeed; if either throws, the window
                        ' is not recorded and a new one is created below.
                        infoWindow = wind


                    Catch ex As Exception
                    End Try
                End If
            End If

        Next

        'With action possible to create a distinct smartInfoEngine and display it's values easily
        'Not able to keep a central SmartInfo instance due to multithreading usage, hence creating a new one every time (for appropiate window)
        Dim smartInfoEngine = My.Application.SmartInfoEngines.GetEngine(e.EngineIndex, e.StationId, False)
        ' Tracked whether an existing window was reused or a new one opened.
        My.Application.AppMetrics.TrackEvent("OpenSmartInformationWindow")
        If infoWindow Is Nothing Then
            ' Open the player window if not already open
            infoWindow = New SmartInfoWindow(e.EngineIndex, smartInfoEngine, My.Application) With {
                .Owner = Window.GetWindow(sender)
            }
            HelperWpf.CenterOverElement(infoWindow, sender)
            infoWindow.Show()
        End If

    End Sub

    ''' <summary>
    ''' Only windows with IsFollowingEventNotifier set are reused; other information windows for the
    ''' same station are ignored, and as above the last match is kept.
    ''' </summary>
    Friend Shared Sub DisplayMediaInfoWindow(sender As Window, e As IViewTileSmartInfoSource.DisplayInfoItemEventArgs)
        Dim infoWindow As MediaItemInformationWindow = Nothing


        For Each wind In My.Application.Windows
            If TypeOf wind Is MediaItemInformationWindow Then
                Dim infoWin = CType(wind, MediaItemInformationWindow)
                If infoWin.IsFollowingEventNotifier AndAlso infoWin.InfoViewControl?.StationId = e.StationId Then

                    Try
                        If Not infoWin.IsVisible Then infoWin.Show()

                        If infoWin.WindowState = WindowState.Minimized Then
                            infoWin.WindowState = WindowState.Normal
                        End If

                        infoWin.Focus()
                        infoWindow = CType(wind, MediaItemInformationWindow)

                    Catch ex As Exception
                    End Try

                End If
            End If

        Next
        ' Open the player window if not already open
        My.Application.AppMetrics.TrackEvent("OpenMediaInformationWindow")
        If infoWindow Is Nothing Then
            ' Built with the short constructor (database, station, application), unlike the
            ' item-display path, which also passes media engine, Qae, directory database and
            ' recent info.
            infoWindow = New MediaItemInformationWindow(My.Application.MyriadDatabase, e.StationId, My.Application) With {
                .Owner = Window.GetWindow(sender)
            }
            HelperWpf.CenterOverElement(infoWindow, sender)
            infoWindow.Show()
        End If
    End Sub


    ''' <summary>
    ''' Reuses any information window for the station, following or not, and stops at the first one
    ''' that shows and focuses without error.
    ''' </summary>
    Friend Shared Sub DisplayItemInfoEventHandler(sender As IViewTileSmartInfoSource, e As IViewTileSmartInfoSource.DisplayInfoItemEventArgs)
        Const methodDebugMode As DebugMode = DebugMode.D2Order5Error
        EnterMethod2(methodDebugMode, "")
        Dim infoWindow As MediaItemInformationWindow = Nothing

        For Each wind In My.Application.Windows
            If TypeOf wind Is MediaItemInformationWindow Then
                Dim infoWin = CType(wind, MediaItemInformationWindow)
                If infoWin.InfoViewControl.StationId = e.StationId Then
                    Try
                        If Not infoWin.IsVisible Then infoWin.Show()

                        If infoWin.WindowState = WindowState.Minimized Then
                            infoWin.WindowState = WindowState.Normal
                        End If

                        infoWin.Focus()
                        infoWindow = CType(wind, MediaItemInformationWindow)
                        Exit For
                    Catch ex As Exception
                    End Try
                End If
            End If

        Next
        ' Determine if the item is for a playdeck or log
        ' Open the player window if not already open
        Dim mi = TryCast(e.Item, MediaItem)
        ' MediaItem is tested before LogItem; any other item type shows nothing and only the exit
        ' is logged.
        If mi IsNot Nothing Then
            My.Application.AppMetrics.TrackEvent("OpenMediaItemInformationWindow", Metrics.GetPropertiesFromPairsArray("reason", "DisplayMediaItem"), Nothing)
            If infoWindow Is Nothing Then
                infoWindow = New MediaItemInformationWindow(My.Application.MyriadDatabase, e.StationId, My.Application.MediaEngine, e.Qae, My.Application.DirectoryDatabase, e.StationRecentInfo, My.Application)

                ' With no sender, the main window becomes the owner.
                If sender IsNot Nothing Then
                    infoWindow.Owner = Window.GetWindow(sender)
                Else
                    infoWindow.Owner = My.Application.MainWindow
                End If
                HelperWpf.CenterOverElement(infoWindow, sender)

            End If
            ' DisplayItemAsync is not awaited, so Show runs straight away while the item loads.
            infoWindow.DisplayItemAsync(mi)
            infoWindow.Show()
            ExitMethod2(methodDebugMode, "Displayed MediaItem")
            Return
        End If
        Dim li = TryCast(e.Item, LogItem)
        If li IsNot Nothing Then
            ' Check if the media is in cache and retrieve it if so
            If li.MediaId > 0 Then
                ' When the attached media's InformationLevel is not 65535, the log item is
                ' deep-copied before its media is swapped, so the caller's LogItem keeps its
                ' original MediaItem.
                If li.MediaItem IsNot Nothing AndAlso li.MediaItem.InformationLevel <> 65535 Then
                    li = li.DeepCopy()
                    Dim mediaInCache As MediaItem = My.Application.MyriadDatabase.Media.ReadItem(li.MediaId, e.StationId, 65535, True, False)
                    ' If the re-read returns Nothing, the copy keeps the media it already had.
                    If mediaInCache IsNot Nothing Then
                        li.MediaItem = mediaInCache
                    End If
                End If
            End If
            My.Application.AppMetrics.TrackEvent("OpenMediaItemInformationWindow", Metrics.GetPropertiesFromPairsArray("reason", "DisplayLogItem"), Nothing)
            If infoWindow Is Nothing Then
                infoWindow = New MediaItemInformationWindow(My.Application.MyriadDatabase, e.StationId, My.Application.MediaEngine, e.Qae, My.Application.DirectoryDatabase, e.StationRecentInfo, My.Application)
                infoWindow.Owner = Window.GetWindow(sender)
                HelperWpf.CenterOverElement(infoWindow, sender)
            End If
            infoWindow.DisplayLogItemAsync(li, CType(1, MediaItemInfoHistoryDateTypeEnum))
            infoWindow.Show()
            ExitMethod2(methodDebugMode, "Displayed LogItem")
            Return
        End If
        ExitMethod2(methodDebugMode, "")
    End Sub


    Friend Shared Sub AddKeyBindings(window As Window)
        Const methodDebugMode As DebugMode = DebugMode.D0Order5Warning
        EnterMethod2(methodDebugMode, $"Window: {TypeName(window)}")
        _GeneralKeyBindingsActive = True
        Select Case My.Application.ScheduleSettings.Keyboard.UseLegacyPlayerShortcuts
        End Select

        ' Alt+F12 runs the recorder-close command with recorder device 1 as its parameter; no
        ' binding is added when there is no media engine.
        If My.Application.MediaEngine IsNot Nothing Then
            Dim keyBinding As New KeyBinding() With {
                .Command = MediaRecorderViewModel.CloseRecorderByUserCommand,
                .CommandParameter = My.Application.MediaEngine.MediaRecorders.Devices(1),
                .Key = Key.F12,
                .Modifiers = ModifierKeys.Alt
            }
            window.InputBindings.Add(keyBinding)
        End If
        ExitMethod2(methodDebugMode, "")
    End Sub

    Friend Shared Sub RemoveKeyBindings(window As Window)
        Const methodDebugMode As DebugMode = DebugMode.D0Order5Warning
        EnterMethod2(methodDebugMode, "")
        _GeneralKeyBindingsActive = False
        ' Clear removes every input binding on the window, not just the Alt+F12 one added above; a
        ' Nothing window or binding collection is skipped.
        window?.InputBindings?.Clear()


        ExitMethod2(methodDebugMode, "")
    End Sub

    ''' <summary>
    ''' These only flip the flag; no window's bindings are touched.
    ''' </summary>
    Friend Shared Sub EnableQaeKeyBindings()
        _QaeKeyBindingsActive = True
    End Sub
    Friend Shared Sub DisableQaeKeyBindings()
        _QaeKeyBindingsActive = False
    End Sub

    ' The following was liven in order to handle high-level shortcuts globally
    ' Everything else must be handled at local UI control level
    Friend Shared Sub InitialiseApplicationWideKeyHandler()
        ' InputManager.Current belongs to the calling thread, so this must run on the UI thread,
        ' and each further call attaches the handler again.
        Dim curInputManager = Input.InputManager.Current
        AddHandler curInputManager.PreProcessInput, AddressOf CurInputManager_PreProcessInput

    End Sub

End Class
