' Publishes a media item to Mixcloud from a tile's publish request. The handler loads the
' station's Mixcloud settings, which are stored as JSON, and builds a MixcloudUpload from the
' item's title, file, artists, first image, gain, trim points and now-playing entries. It then
' shows a modal upload window, checks authorisation and publishes while a docked progress bar is
' shown. The steps run in a fixed order: dialog, then authorisation, then publish, then cleanup.
' Edited publisher settings are written back to the station settings only after a publish attempt.
Imports System.Data.Common
Imports System.Net.Http
Imports System.Net.Http.Headers
Imports System.Text.Json
Imports System.Text.Json.Nodes
Imports System.Windows.Controls.Primitives
Imports System.Windows.Documents
Imports GaldeLio.MyriadDatabaseCore6.ContactViewModel
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadMediaEditorCore6
Imports GaldeLio.MyriadMediaEditorCore6.UI
Imports GaldeLio.MyriadPlayoutCore6.UI
Imports GaldeLio.Multimedia6
Imports Microsoft.Web.WebView2.Core
Imports System.Windows
Imports GaldeLio.Common6
Imports GaldeLio.Directory6
Imports GaldeLio.Localisation
Imports GaldeLio.MyriadSchedule6.My.Resources
Imports GaldeLio.MyriadMediaEngineCore6.UI
Imports GaldeLio.MyriadPlayoutCore6
Imports Newtonsoft.Json
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.Publishing6
Imports GaldeLio.Publishing6.Mixcloud
Imports GaldeLio.Publishing6.UI.Mixcloud
Imports System.Windows.Media.Animation
Imports GaldeLio.Common6.UI
Imports GaldeLio.MyriadDatabaseCore6.UI
Imports GaldeLio.HardCoreClient6
Imports GaldeLio.Multimedia6.AvScan
Imports GaldeLio.MyriadMediaEngineCore6.UI.NowPlayingItem

Partial Friend Class DesktopAppShared

#Region "Shared handlers between Playlists, Playout and the Library forms"

#Region "Publish handlers"

    Public Shared Async Sub PublishItemEventHandlerAsync(sender As IViewTileEditable, e As IViewTileEditable.PublishItemEventArgs)
        Debug.EnterMethod("")

        'Handle Mixcloud publishing

        If TypeOf e.Item IsNot MediaItemViewModel Then
            Debug.ExitMethod("no media item")
            Exit Sub
        End If

        Dim item = TryCast(e.Item, MediaItemViewModel)
        If item?.MediaItem Is Nothing Then
            Debug.ExitMethod("empty media item")
            Exit Sub
        End If

        'Get the station and its settings
        Dim stationId = 0
        ' A negative StationId means the tile has no station, so the first active station is used
        ' instead; if there are no active stations, stationId stays 0.
        If sender.StationId >= 0 Then
            stationId = sender.StationId
        ElseIf My.Application.ActiveStations.Values.FirstOrDefault IsNot Nothing Then
            stationId = My.Application.ActiveStations.Values.FirstOrDefault.StationInfo.StationId
        End If

        Dim stationSettings = sender.MyriadDatabase.GetStationSettings(stationId, False)
        If stationSettings Is Nothing Then
            Debug.ExitMethod("No station settings found")
            Exit Sub
        End If

        'Get the Mixcloud settings from the Settings Database
        Dim publishSettings As New MixcloudSettings()
        ' A missing setting returns the empty default, which skips deserialisation and keeps a
        ' fresh MixcloudSettings.
        Dim publishSettingsJson = stationSettings.StringSetting("Publish.MixcloudSettings.1", "")
        If publishSettingsJson > "" Then
            ' If the JSON is malformed, the exception is swallowed and the default settings object
            ' built above is kept. IsEdited is cleared so that loading alone never triggers a save
            ' in the Finally block.
            Try
                publishSettings = JsonConvert.DeserializeObject(Of MixcloudSettings)(publishSettingsJson)
                If publishSettings Is Nothing Then publishSettings = New MixcloudSettings
                publishSettings.IsEdited = False
            Catch ex As Exception
            End Try
        End If

        Dim publisher As MixcloudPublisher
        publisher = New MixcloudPublisher(publishSettings)

        'Create new Mixcloud upload object and set defaults
        Dim mixcloudUpload As New MixcloudUpload
        With mixcloudUpload
            .Name = item.ItemTitle
            .AudioFile = item.MediaItem.MediaLocation

            'Portrait version
            .ShowAudioFilenameEditor = False

            'Look up up to 2 hosts with a Mixcloud account
            Dim authorUsernames = item.MediaItem.Artists.
                Where(Function(a) a.ArtistName > "").Take(2).ToList
            ' At most the first two artists with non-empty names are looked up. For example, if
            ' artist A has no Mixcloud account and artist B has one, B's account goes into
            ' HostUsername1 and HostUsername2 stays unset.
            If HasItems(authorUsernames) Then
                Dim hostCount As Integer = 0
                For Each uploader In authorUsernames
                    Try
                        ' Each lookup failure is caught per artist, so one bad directory read does
                        ' not stop the other host from being checked.
                        Dim contacts = Await My.Application.DirectoryDatabase.ReadContactsByNameAsync(uploader.ArtistName)
                        Dim hostContact = contacts?.Result?.FirstOrDefault

                        If hostContact IsNot Nothing Then
                            ' Only the first matching contact is used. Finding any host account
                            ' marks the upload as a pro account.
                            If hostContact?.MixcloudAccount > "" Then
                                hostCount += 1
                                If hostCount = 1 Then
                                    mixcloudUpload.HostUsername1 = hostContact.MixcloudAccount
                                Else
                                    mixcloudUpload.HostUsername2 = hostContact.MixcloudAccount
                                End If

                                'Set this upload as a pro account
                                mixcloudUpload.IsProAccount = True
                            End If
                        End If

                    Catch ex As Exception
                    End Try
                Next
            End If

            ' The MediaId is used to read the item's images from the tile's database; only the
            ' first image becomes the upload picture.
            Dim images = sender.MyriadDatabase.Media.ReadItemImages(item.MediaId, True)
            If images IsNot Nothing AndAlso images.Count > 0 Then
                'Use the 1st image
                .PictureFilename = images(0).Location
            End If

            'Try to add text info
            If item.ItemSubTitle > "" Then .Description = $"By {item.ItemSubTitle}{vbCrLf}"
            ' The description is the "By" subtitle line followed by the item description; either
            ' part may be absent.
            If item.ItemDescription > "" Then .Description &= item.ItemDescription

            If item?.MediaItem?.Levels?.CustomGaindB IsNot Nothing Then .CustomAudioGain = MultimediaApi.ConvertDecibelsToPercentage(CType(item.MediaItem.Levels.CustomGaindB, Double), 2) * 0.01

            'Add start and end times and sections
            If item.MediaItem.MediaLength.Start > TimeSpan.Zero Then
                .MediaStart = item.MediaItem.MediaLength.Start
            End If
            If item.MediaItem.MediaLength.End > TimeSpan.Zero Then
                .MediaEnd = item.MediaItem.MediaLength.End
            End If

            ' The decibel gain is converted to a percentage and divided by 100 to give a fraction,
            ' such as 100 becoming 1.0.
            If item.MediaItem?.Levels?.CustomGaindB IsNot Nothing Then
                .CustomAudioGain = MultimediaApi.ConvertDecibelsToPercentageSng(CType(item.MediaItem.Levels.CustomGaindB, Single)) / 100
            End If

            'Add sections manually for now
            If HasItems(item.MediaItem.NowPlayingItems) Then
                For Each npItem In item.MediaItem.NowPlayingItems
                    ' Entries with blank titles are skipped, so no untitled sections are created.
                    If Not String.IsNullOrWhiteSpace(npItem?.ItemTitle) Then
                        'Add a section for this song
                        Dim section = New MixcloudUploadSection() With
                            {
                                .TrackTitle = npItem.ItemTitle,
                                .ArtistName = Join(npItem.Artists.ToArray, "; "),
                                .StartTime = npItem.Start - item.MediaItem.MediaLength.Start,
                                .IsChapter = False
                            }

                        .Sections.Add(section)
                    End If
                Next
            End If

        End With

        'Set settings, show window and get upload details
        With publisher
            ' Settings editing follows the user's database-settings permission only when the
            ' permission chain is present; otherwise the publisher's default applies.
            If sender?.CurrentUser?.MyriadPermissions?.General IsNot Nothing Then
                .CanEditSettings = sender.CurrentUser.MyriadPermissions.General.CanEditDatabaseSettings
            End If
            .SilentMode = False
        End With

        Dim mixCloudViewModel As New MixcloudUploadViewModel(mixcloudUpload)
        Dim uploadWindow = New MixcloudUploadWindow(publisher, mixCloudViewModel)

        'Find the owner
        Dim parent = HelperWpf.FindParent(Of Window)(sender)
        HelperWpf.CenterOverElement(uploadWindow, parent)

        ' A cancelled dialog or an exception while showing it ends the handler before any network
        ' call. In the exception path the upload is closed here, because the Finally block below
        ' has not been reached.
        Try
            If uploadWindow.ShowDialog = False Then
                Debug.ExitMethod("edit dialog returned false")
                Exit Sub
            End If

        Catch ex As Exception
            mixcloudUpload.Close()
            Debug.ExitMethod("failed to edit item to publish")
            Exit Sub

        End Try

        ' Authorisation is checked only after the user confirms the upload. On failure the upload
        ' is closed directly, and any settings edits are not saved.
        Dim isAuthorised = Await publisher.CheckIsAuthorisedAsync()
        If isAuthorised.Result = False Then
            ReportError(String.Format(PlayoutStringResources.PublishingTheMediaItemValueErrorText,
                                      item.MediaItem.Summary),
                        GeneralResources.NotAuthorisedText, False)
            mixcloudUpload.Close()
            Debug.ExitMethod(PlayoutStringResources.MixcloudNotAuthorisedText)
            Exit Sub
        End If

        'Display the progress bar
        Dim progressBar = My.Application.RequestDockedProgressBar(sender, IAppCallback.RequestProgressBarStyleEnum.ShowCancelButton)
        progressBar.MultiLineCaption = String.Format(PlayoutStringResources.PublishingValueToMixcloudText, mixcloudUpload.Name)
        With publisher
            .Progress = progressBar
        End With
        My.Application.DisplayDockedProgressBar(sender, progressBar)

        Try
            Dim result = Await publisher.PublishItemAsync(mixcloudUpload)

            ' The directory event records Completed or Error according to the publish result.
            My.Application.AddEventToDirectoryAsync(New EventItem(ProductEnum.MyriadPlayout, EventsEnum.PublishMixcloud,
                                                         DatabaseResources.PublishToMixcloudText,
                                                         If(result.Result, DirectoryEventStatusEnum.Completed, DirectoryEventStatusEnum.Error)))

            If result.Result Then
                MessageBox.Show(String.Format(PlayoutStringResources.MediaItemValueHasBeenPublishedText,
                                              mixcloudUpload.Name), GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Information)
            Else
                ReportError(String.Format(PlayoutStringResources.PublishingTheMediaItemValueErrorText,
                                          item.MediaItem.Summary), result.FailOrExceptionMessage, False)
            End If

        Catch ex As Exception
            My.Application.AddEventToDirectoryAsync(New EventItem(ProductEnum.MyriadPlayout, EventsEnum.PublishMixcloud,
                                                         DatabaseResources.PublishToMixcloudText,
                                                         DirectoryEventStatusEnum.Error))
            ReportError(String.Format(PlayoutStringResources.PublishingTheMediaItemValueErrorText,
                                      item.MediaItem.Summary), ex, False)
            Debug.ExitMethod("failed to publish")
            Exit Sub

        Finally
            ' Settings changed during the dialog or the publish are serialised back under the same
            ' key, so the next publish reloads them.
            If publishSettings.IsEdited Then
                stationSettings.StringSetting("Publish.MixcloudSettings.1", "") = JsonConvert.SerializeObject(publishSettings)
                publishSettings.IsEdited = False
            End If

            ' Cleanup runs on success, failure and exception alike: the upload is closed, the
            ' publisher is detached from the progress bar and the bar is released.
            mixcloudUpload.Close()
            publisher.Progress = Nothing
            My.Application.ReleaseDockedProgressBar(sender, progressBar)
        End Try

        publisher = Nothing

        Debug.ExitMethod()
    End Sub

#End Region

#End Region

End Class
