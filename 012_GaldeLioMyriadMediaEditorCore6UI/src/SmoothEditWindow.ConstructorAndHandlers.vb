' Builds the edit window from the database, directory, media engine, pad player, settings and app
' callback it is given, and handles the window's controls. Most handlers work through ViewModel
' and its selected station or media item, and set IsEdited when they change something. The title
' and artist autocomplete boxes fill their suggestions from the media database using the typed
' text, and Space in the editor tabs runs the play-by-space command. Changes to the loop list
' rebuild the item's loop markers, except while _IsLoading is set.
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports GaldeLio.Common6
Imports GaldeLio.Common6.Metrics
Imports GaldeLio.Common6.UI
Imports GaldeLio.Directory6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadMediaEngineCore6.UI
Imports GaldeLio.MyriadPlayoutCore6
Imports GaldeLio.MyriadPlayoutCore6.UI
Imports GaldeLio.MyriadMediaEditorCore6.UI.My.Resources
Imports GaldeLio.Smx6
Imports Prism.Commands
Imports System.Net

Partial Public Class SmoothEditWindow
    Inherits System.Windows.Window

    Private _MetricsWatcher As New ViewWatcher(Me)



    Private _StationId As Integer = 0
    Private _AttributesStationId As Integer = 0

    Public Sub New(database As MyriadDatabase, directoryDatabase As DirectoryDatabase, mediaEngine As MediaEngine, padListPlayer As MediaListPlayer, playoutSettings As PlayoutSettingsCore, sharedSettings As SharedSettings, appCallback As IAppCallback)
        InitializeComponent()
        HelperWpf.SetFrameworkElementCulture(Me)
        _DirectoryDatabase = directoryDatabase
        MyriadDatabase = database
        _PlayoutSettings = playoutSettings
        _SharedSettings = sharedSettings
        _MediaEngine = mediaEngine
        ' The player is created only after the database, settings and engine fields are set, and
        ' commands are initialised after the player exists.
        _Player = CreateEditPlayer()
        InitialiseCommands()
        ' With the window as its own DataContext, the XAML bindings resolve against the window's
        ' properties.
        DataContext = Me
        _PadMediaListPlayer = padListPlayer
        _AppCallback = appCallback
    End Sub

    Private Sub EnableAdvertScheduling_Click(sender As Object, e As RoutedEventArgs)
        ' Nothing happens when no station is selected or the station has no media item scheduling.
        If ViewModel?.SelectedStation?.MediaItemScheduling Is Nothing Then Exit Sub

        With ViewModel.SelectedStation
            ' Adverts can be enabled for the item only if the station's scheduler schedules
            ' adverts. Otherwise a warning is shown and nothing changes.
            If Not .StationSettings.Scheduling.ScheduleAdverts Then
                MessageBox.Show(PlayoutStringResources.BeforeYouCanEnableAdvertsToBeScheduledNeedToEnableAdvertSchedulerForThisStationText, ___BRGeneral.GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Exclamation)
                Exit Sub
            End If

            ' An item with no advert lines gets one line for the selected station's id, so there
            ' is a line to edit. Existing lines are left as they are.
            If .AdvertLines.Count = 0 Then
                .AdvertLines.Add(New GaldeLio.MyriadDatabaseCore6.Adverts.AdvertLine With {.StationId = ViewModel.SelectedStation.StationInfoViewModel.Model.StationId})
            End If

        End With
        ' The item-type choice is re-evaluated because advert lines may have just been added.
        ViewModel.SetCanChangeItemType()
        IsEdited = True
    End Sub

    Private Sub AutoDetectPlayGainButton_Click(sender As Object, e As RoutedEventArgs) Handles AutoDetectPlayGainButton.Click
        ' The detection is started without being awaited, so the click returns at once.
        AutoDetectPlayGainAsync()
    End Sub

    Private Sub CustomGainDisplayLink_Click(sender As Object, e As RoutedEventArgs) Handles CustomGainDisplayLink.Click
        ' With custom gain off, the user is asked whether to scan the audio. Either answer
        ' switches to the Other tab, and Yes also starts detection. With custom gain on, the tab
        ' is only switched.
        If ViewModel.UseCustomPlayGain = False Then
            If MessageBox.Show(PlayoutStringResources.DoYouWantAudioToBeScannedToDetermineBestCustomGainQuestionText, ___BRGeneral.GetApplicationTitle, MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.Yes) = MessageBoxResult.Yes Then
                OtherTabItem.IsSelected = True
                AutoDetectPlayGainAsync()
            Else
                OtherTabItem.IsSelected = True
            End If
        Else
            OtherTabItem.IsSelected = True
        End If

    End Sub

    Private Sub SmoothEditWindow_IsVisibleChanged(sender As Object, e As System.Windows.DependencyPropertyChangedEventArgs) Handles Me.IsVisibleChanged
        ' IsMonacoEditorVisible is raised on every visibility change so that its bindings read it
        ' again.
        NotifyPropertyChanged(NameOf(IsMonacoEditorVisible))
    End Sub

    Private Sub EditorTabControl_KeyDown(sender As Object, e As KeyEventArgs) Handles EditorTabControl.KeyDown

    End Sub

    Private Sub OpenMusizBrainzButton_Click(sender As Object, e As RoutedEventArgs) Handles OpenMusizBrainzButton.Click
        Try

            Dim uri = ""

            ' Without a MusicBrainz id, a recording search opens for the artist names and title,
            ' joined by a space and URL-encoded. With an id, that recording's page opens. Any
            ' failure to start the browser is ignored.
            If String.IsNullOrWhiteSpace(ViewModel?.MediaItem?.MusicBrainzId) Then

                uri = $"https://musicbrainz.org/search?query={WebUtility.UrlEncode($"{ViewModel?.MediaItem?.ArtistNames} {ViewModel?.MediaItem?.ItemTitle}")}&type=recording"

            Else

                uri = $"https://musicbrainz.org/recording/{ViewModel?.MediaItem?.MusicBrainzId}"

            End If
            System.Diagnostics.Process.Start(uri)

        Catch ex As Exception
        End Try
    End Sub


    Private Sub ArtistTextBox_TextChanged(sender As Object, e As EventArgs)
        ' The preview's sub title is refreshed as the artist text changes.
        ViewModel?.MediaItemPreviewViewModel?.NotifyPropertyChanged(NameOf(MediaItemPreviewViewModel.ItemSubTitle))
    End Sub

    ''' <summary>
    ''' The title and artist boxes ask for suggestions once enough is typed: the names in the
    ''' library that contain the text.
    ''' </summary>
    Private Async Sub ItemTitleTextBox_RequestPopulateItems(sender As Object, e As EventArgs) Handles ItemTitleTextBox.RequestPopulateItems
        If _MyriadDatabase Is Nothing Then Return
        ' The search text is read when the request arrives, and the results replace the
        ' suggestions once the read completes.
        ItemTitleTextBox.ItemsSource = Await _MyriadDatabase.Media.ReadAllItemTitleStringsAsync(ItemTitleTextBox.SearchText)
    End Sub

    Private Async Sub ArtistTextBox_RequestPopulateItems(sender As Object, e As EventArgs) Handles ArtistTextBox.RequestPopulateItems
        If _MyriadDatabase Is Nothing Then Return
        ArtistTextBox.ItemsSource = Await _MyriadDatabase.Media.ReadAllArtistNamesAsync(ArtistTextBox.SearchText)
    End Sub

    ''' <summary>
    ''' The artist boxes made from the edit tab's template ask the same way; the box is the sender.
    ''' </summary>
    Private Async Sub ArtistBox_RequestPopulateItems(sender As Object, e As EventArgs)
        Dim box = TryCast(sender, MyriadAutoCompleteBox)
        If box Is Nothing OrElse _MyriadDatabase Is Nothing Then Return
        box.ItemsSource = Await _MyriadDatabase.Media.ReadAllArtistNamesAsync(box.SearchText)
    End Sub

    ''' <summary>
    ''' Applies the play gain shown to the item's levels.
    ''' </summary>
    Private Sub ApplyPlayGainButton_Click(sender As Object, e As RoutedEventArgs) Handles ApplyPlayGainButton.Click
        ViewModel?.UpdateLevelsFromPlayGain()
    End Sub

    ''' <summary>
    ''' Space in the editor tabs plays or stops, before the focused control takes the key, unless
    ''' the keyboard focus is in a text entry, which takes the space.
    ''' </summary>
    Private Sub EditorTabControl_PreviewKeyDown(sender As Object, e As KeyEventArgs) Handles EditorTabControl.PreviewKeyDown
        ' When the command cannot execute, the key is left unhandled and goes on to the focused
        ' control.
        If e.Key = Key.Space AndAlso Not TypeOf Keyboard.FocusedElement Is Primitives.TextBoxBase AndAlso PlayBySpaceBarCommand IsNot Nothing AndAlso PlayBySpaceBarCommand.CanExecute() Then
            PlayBySpaceBarCommand.Execute()
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' A loop added, removed or retimed in the list moves its markers and marks the item edited;
    ''' filling the list while an item loads does not.
    ''' </summary>
    Private Sub _Loops_CollectionChanged(sender As Object, e As System.Collections.Specialized.NotifyCollectionChangedEventArgs) Handles _Loops.CollectionChanged
        ' Nothing is updated when there is no media item.
        If _IsLoading OrElse _MediaItem Is Nothing Then Return
        _MediaItem.UpdateLoopMarkers()
        IsEdited = True
    End Sub
End Class
