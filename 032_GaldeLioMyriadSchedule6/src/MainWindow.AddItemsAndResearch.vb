' Adds media-pack import, quick creation of songs, web links and adverts, and media-item research
' to the main window. An import runs from a zip chosen by the user through a docked progress bar
' with two tracked actions, then a background database import, metrics, a bulk-import notification
' to other listeners, and finally removal of its temporary unpack folder. The add methods record a
' usage event and hand off to station management for one fixed item type.
' InitialiseResearchEngineAsync must have created the research engine before
' ResearchMediaItemAsync does any work; until then it returns False.
Imports GaldeLio.Common6
Imports GaldeLio.Common6.UI

Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadSchedule6.My.Resources
Imports GaldeLio.MyriadDatabaseCore6.Research
Imports GaldeLio.MyriadDatabaseCore6.UI
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.SmoothStream6
Imports GaldeLio.SmoothStream6.Noggin


Imports System.IO
Imports System.Timers
Imports System.Windows.Controls.Primitives

Imports Microsoft.Web.WebView2.Core
Imports Microsoft.Win32


Partial Friend Class MainWindow
    Inherits Window

    Private Async Sub ImportMediaPackMenuItem_Click(sender As Object, e As RoutedEventArgs) Handles ImportMediaPackMenuItem.Click

        Dim openDialog As New OpenFileDialog
        With openDialog
            .Filter = "Media Pack Files|*.zip"
            .FilterIndex = 0
            .Title = PlayoutStringResources.SelectMediaPackToImportColonText
            .CheckFileExists = True
            .Multiselect = False
            .DefaultExt = "zip"
            .FileName = ""
        End With

        ' Cancelling the dialog, or getting no file list back, leaves the handler before any
        ' progress bar is shown, so nothing needs releasing.
        If Not openDialog.ShowDialog() OrElse openDialog.FileNames Is Nothing Then Exit Sub

        ' Blank entries are dropped. With Multiselect off, at most one name remains, so the
        ' caption below uses FirstOrDefault.
        Dim fileNames As String() = (From f As String In openDialog.FileNames Where String.IsNullOrWhiteSpace(f) = False).ToArray

        If fileNames.Length > 0 Then

            Dim progressBar = My.Application.RequestDockedProgressBar(Me, IAppCallback.RequestProgressBarStyleEnum.Standard)
            progressBar.MultiLineCaption = String.Format(PlayoutStringResources.InstallingMediaPackValueText, Path.GetFileNameWithoutExtension(fileNames.FirstOrDefault))

            My.Application.DisplayDockedProgressBar(Me, progressBar)

            ' Each import unpacks into its own subfolder of the system temp folder under
            ' MyriadMediaPack, named from the UTC time to the second, for example "2024-01-31
            ' 09-05-07".
            Dim tempFolder As String = Path.Combine(System.IO.Path.GetTempPath(), "MyriadMediaPack", DateTime.UtcNow.ToString("yyyy-MM-dd HH-mm-ss"))

            Dim checkAction = New ProgressItem(DatabaseResources.CheckUnpackMediaPackText)

            progressBar.AddAction(checkAction)

            Dim importAction = New ProgressItem(DatabaseResources.ImportMediaPackText)

            progressBar.AddAction(importAction)

            Dim importDt As ObjectResult(Of List(Of MyriadMedia.ImportFileDetailsClass))

            Dim sw = Stopwatch.StartNew

            ' The import runs on a thread-pool task so the window stays responsive. The two
            ' progress items are passed in so the import can report its check/unpack and import
            ' stages to the docked bar.
            importDt = Await Task.Run(Function() _MyriadDatabase.Media.ImportMediaPackAsync(fileNames, tempFolder, checkAction, importAction))

            sw.Stop()

            ' The duration is recorded whether the import succeeded or failed.
            My.Application.AppMetrics.TrackMetric("ImportMediaPackDuration", sw.ElapsedMilliseconds, Nothing)

            If importDt IsNot Nothing Then

                ' A Nothing message compares as an empty string in Visual Basic, so only a
                ' non-empty message is treated as failure.
                If importDt?.FailOrExceptionMessage > "" Then

                    MessageBox.Show($"{importDt.FailOrExceptionMessage}", GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Exclamation)

                Else

                    ' Only items flagged as successful are counted. For example, five results with
                    ' three successes give successCount 3.
                    Dim successCount = importDt.Result.Where(Function(f) f.Success = True).Count

                    Dim metricsProperties As New Dictionary(Of String, Double) From {
                                            {"successCount", successCount}
                    }

                    My.Application.AppMetrics.TrackEvent("ImportMediaPack", Nothing, metricsProperties)

                    ' send updated item back to a place everyone can see it!
                    Dim eventNotificationItem As New EventNotificationStructure(EventNotificationStructure.SourceEnum.MediaPackImportedProgram, New BulkItemsImportedNotificationMessage(importDt.Result))

                    ' The notification carries the full result list, including failed items, so
                    ' listeners see every file the import reported.
                    My.Application.EventNotifier.SendNotification(eventNotificationItem)

                End If

            End If

            ' tidy up & delete temporary folder from system temp folder
            If Directory.Exists(tempFolder) Then

                ' Tries a recursive delete first.
                Try
                    My.Computer.FileSystem.DeleteDirectory(tempFolder, FileIO.DeleteDirectoryOption.DeleteAllContents)

                Catch ex As Exception

                    Try
                        ' Falls back to a plain Directory.Delete, which only succeeds on an empty
                        ' folder. Any error here is swallowed, so cleanup can't raise out of the
                        ' click handler.
                        Directory.Delete(tempFolder)

                    Catch ex2 As Exception

                    End Try

                End Try

            End If

            ' Releases the progress bar only after cleanup, so it stays docked while the temp
            ' folder is deleted.
            My.Application.ReleaseDockedProgressBar(Me, progressBar)

        End If

    End Sub


    Private Async Sub AddNewSong(station As ActiveStationInfo)
        ' The caller type is worked out from the current stack trace and logged with the event.
        ' The same pattern is repeated in AddNewLink and AddNewAdvert.
        Dim callerType = DbCoreUIShared.GetDelegateCommandCallerType(New Diagnostics.StackTrace)

        Dim metricsProperties As New Dictionary(Of String, String) From {
            {NameOf(callerType), callerType.ToString}
        }

        _WindowWatcher.TrackEvent(NameOf(AddNewSong), metricsProperties, Nothing)

        ' A Nothing station falls back to the first active station before the new item is created.
        If station Is Nothing Then station = FirstActiveStation

        Await StationManagement.AddNewMediaItemAsync(Me, station, MediaItemTypes.Song)

    End Sub

    Private Async Sub AddNewLink(station As ActiveStationInfo)
        Dim callerType = DbCoreUIShared.GetDelegateCommandCallerType(New Diagnostics.StackTrace)

        Dim metricsProperties As New Dictionary(Of String, String) From {
            {NameOf(callerType), callerType.ToString}
        }

        _WindowWatcher.TrackEvent(NameOf(AddNewLink), metricsProperties, Nothing)

        If station Is Nothing Then station = FirstActiveStation

        ' Same flow as AddNewSong, but creates a web link item.
        Await StationManagement.AddNewMediaItemAsync(Me, station, MediaItemTypes.WebLink)

    End Sub


    Private Async Sub AddNewAdvert(station As ActiveStationInfo)
        Dim callerType = DbCoreUIShared.GetDelegateCommandCallerType(New Diagnostics.StackTrace)

        Dim metricsProperties As New Dictionary(Of String, String) From {
            {NameOf(callerType), callerType.ToString}
        }

        _WindowWatcher.TrackEvent(NameOf(AddNewAdvert), metricsProperties, Nothing)

        If station Is Nothing Then station = FirstActiveStation

        ' Same flow as AddNewSong, but creates an advert item.
        Await StationManagement.AddNewMediaItemAsync(Me, station, MediaItemTypes.Advert)

    End Sub

    ''' <summary>
    ''' used to start creating a new research engine object
    ''' </summary>
    Private Async Function InitialiseResearchEngineAsync() As Task

        ' The engine is created and loaded only once; later calls do nothing. StationInfo is
        ' Nothing when there is no active station.
        If ResearchEngine Is Nothing Then

            ResearchEngine = New ResearchEngine() With {
                .MyriadDatabase = _MyriadDatabase,
                .SmartInfoEngine = My.Application.SmartInfoEngines.GetEngine(-1001, 0, True),
                .StationInfo = ActiveStation?.StationInfoViewModel
            }

            Await ResearchEngine.LoadInformationAsync()

        End If

    End Function


    ''' <summary>
    ''' Returns False without researching when the engine hasn't been initialised, the item is
    ''' Nothing, or the user has no schedule-edit preferences. True only means the research call
    ''' completed.
    ''' </summary>
    Public Async Function ResearchMediaItemAsync(item As MediaItem) As Task(Of Boolean)

        If ResearchEngine Is Nothing Then Return False
        If item Is Nothing Then Return False
        If CurrentUser.Preferences.ScheduleEdit Is Nothing Then Return False

        ' read required info for item
        Dim param As New ResearchItemParams() With {
                .ReadVotes = CurrentUser.Preferences.ScheduleEdit.IsResearchVotesVisible,
                .ReadNumberPlays = CurrentUser.Preferences.ScheduleEdit.IsResearchNumberPlaysVisible,
                .ReadSmartInfo = CurrentUser.Preferences.ScheduleEdit.IsResearchSmartInfoVisible
            }

        ' The user's visibility preferences decide whether votes, play counts and smart info are
        ' read for the item.
        Await ResearchEngine.ResearchMediaItemAsync(item, param, True, True)

        Return True

    End Function

End Class
