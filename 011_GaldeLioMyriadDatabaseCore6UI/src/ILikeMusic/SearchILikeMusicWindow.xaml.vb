' Runs a dialog that searches an online track service, shows the hits in a grid, previews the
' selected track in an embedded player and hands the chosen rows back to the caller.
' SearchCommand, started by the button or by Enter in the search box, runs SearchAsync, which
' fills SearchResults. Choosing a row sets SelectedTrack, which fetches the preview URL and
' artwork in the background when they are missing. Setting SelectedTrackPreviewUrl then loads that
' preview into the player, or clears the player. OK or a double-click copies the grid selection
' into SelectedItems and sets DialogResult, and closing the window shuts the player down.
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Input
Imports GaldeLio.Common6
Imports GaldeLio.Common6.Metrics
Imports GaldeLio.Common6.UI
Imports GaldeLio.IlmClient
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6.UI.HelperWpf
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadMediaEngineCore6.UI
Imports Prism.Commands
Imports Telerik.Windows.Controls
Imports Telerik.Windows.Controls.GridView

Namespace ILikeMusic
Public Class SearchILikeMusicWindow
    Implements INotifyPropertyChanged

    ''' <summary>
    ''' Receives the UserClickedOk and UserClickedCancel calls made by the OK and Cancel handlers.
    ''' </summary>
    Private ReadOnly _WindowWatcher As New WindowWatcher(Me)
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Callers pass literal property names, so each string must match its property name exactly or
    ''' bound views will not refresh.
    ''' </summary>
    Protected Friend Sub NotifyPropertyChanged(propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

    Private _MyriadDatabase As MyriadDatabase
    Private _SearchText As String

    Public Property SearchText As String
        Get
            Return _SearchText
        End Get
        Set(value As String)
            ' While the field is Nothing the value is always stored and a notification raised,
            ' even when the new value is also Nothing.
            If _SearchText Is Nothing OrElse Not _SearchText.Equals(value) Then
                _SearchText = value
                NotifyPropertyChanged("SearchText")
            End If
        End Set
    End Property

    Private _IsSearching As Boolean

    Public Property IsSearching As Boolean
        Get
            Return _IsSearching
        End Get
        Set(value As Boolean)
            ' Raising CanExecuteChanged here is what makes a bound Search button disable while a
            ' search runs and re-enable when it ends.
            If Not _IsSearching.Equals(value) Then
                _IsSearching = value
                NotifyPropertyChanged("IsSearching")
                SearchCommand.RaiseCanExecuteChanged()
            End If
        End Set
    End Property

    ''' <summary>
    ''' CanSearch reads IsSearching, so a second search cannot start until the current one resets
    ''' the flag.
    ''' </summary>
    Private ReadOnly _SearchCommand As DelegateCommand = New DelegateCommand(AddressOf SearchAsync, AddressOf CanSearch)
    Public ReadOnly Property SearchCommand As DelegateCommand
        Get
            Return _SearchCommand
        End Get
    End Property

    Private Function CanSearch() As Boolean
        Return Not IsSearching
    End Function

    Private _SearchResults As List(Of AssetsResultDto)

    Public Property SearchResults As List(Of AssetsResultDto)
        Get
            Return _SearchResults
        End Get
        Set(value As List(Of AssetsResultDto))
            ' List does not override Equals, so this compares references: any new list instance
            ' replaces the old one and notifies, even with identical contents.
            If _SearchResults Is Nothing OrElse Not _SearchResults.Equals(value) Then
                _SearchResults = value
                NotifyPropertyChanged("SearchResults")
            End If
        End Set
    End Property

    Private _SelectedTrack As AssetsResultDto

    Public Property SelectedTrack As AssetsResultDto
        Get
            Return _SelectedTrack
        End Get
        Set(value As AssetsResultDto)
            ' On each PreviewUrl, Nothing means the details have not been fetched yet, and ""
            ' means a fetch already failed and should not be retried. The background lambda
            ' captures value, not the field, so a late response is stored on the row it was
            ' requested for. The player is updated only if that row is still selected. Example:
            ' select A, then B before A's reply arrives; A gets its URL and artwork, but the
            ' player keeps B.
            If _SelectedTrack Is Nothing OrElse Not _SelectedTrack.Equals(value) Then
                _SelectedTrack = value
                If _SelectedTrack IsNot Nothing Then
                    If _SelectedTrack.PreviewUrl Is Nothing Then
                        'decode all track info
                        Dim trackId As IlmTrackIdentifier = New IlmTrackIdentifier(_SelectedTrack.IlmId)
                        Task.Run(Async Function() As Task
                                     Dim result = Await _MyriadDatabase.Media.RequestIlmTrackInfoAsync(trackId)
                                     ' In VB a Nothing string compares as empty, so a missing
                                     ' response, missing result or missing URL all take the
                                     ' failure branch.
                                     If result?.Result?.PreviewUrl > "" Then
                                         value.PreviewUrl = result.Result.PreviewUrl
                                         value.Artwork = result.Result.Artwork
                                         If value Is _SelectedTrack Then
                                             SelectedTrackPreviewUrl = value.PreviewUrl
                                             SelectedTrackArtworkUrl = value.Artwork
                                         End If
                                     Else
                                         ' we failed so don't try again
                                         value.PreviewUrl = ""
                                     End If
                                 End Function)
                    Else
                        ' This branch also covers a row whose earlier fetch failed. Its "" URL
                        ' makes the preview setter clear the player.
                        SelectedTrackPreviewUrl = _SelectedTrack.PreviewUrl
                        SelectedTrackArtworkUrl = _SelectedTrack.Artwork
                    End If
                Else
                    ' Clearing the preview URL also empties the player through the
                    ' SelectedTrackPreviewUrl setter.
                    SelectedTrackArtworkUrl = Nothing
                    SelectedTrackPreviewUrl = Nothing
                End If

                ' The selection notification is raised only after the derived URL properties have
                ' been updated.
                NotifyPropertyChanged("SelectedTrack")
            End If
        End Set
    End Property

    Private _SelectedTrackPreviewUrl As String

    Public Property SelectedTrackPreviewUrl As String
        Get
            Return _SelectedTrackPreviewUrl
        End Get
        Set(value As String)
            If _SelectedTrackPreviewUrl Is Nothing OrElse Not _SelectedTrackPreviewUrl.Equals(value) Then
                _SelectedTrackPreviewUrl = value
                ' A non-empty URL loads _SelectedTrack into the player without starting playback,
                ' because startPlaying defaults to False. The continuation runs only on fault and
                ' marks every exception handled, so a failed load is silently observed.
                If _SelectedTrackPreviewUrl > "" Then
                    Dim previewTask As Task = PreviewItemAsync(_SelectedTrack)
                    previewTask.ContinueWith(Sub(t) t.Exception.Handle(Function(ex) True), TaskContinuationOptions.OnlyOnFaulted)
                Else
                    ' An empty or Nothing URL unloads the player on a background task, and any
                    ' error from that call is ignored.
                    Task.Run(Async Function() As Task
                                 Try
                                     Await SimpleMediaPlayerView.SetMediaItemAsync(Nothing)
                                 Catch ex As Exception
                                 End Try
                             End Function)
                End If
                NotifyPropertyChanged("SelectedTrackPreviewUrl")
            End If
        End Set
    End Property

    Private _SelectedTrackArtworkUrl As String

    Public Property SelectedTrackArtworkUrl As String
        Get
            Return _SelectedTrackArtworkUrl
        End Get
        Set(value As String)
            If _SelectedTrackArtworkUrl Is Nothing OrElse Not _SelectedTrackArtworkUrl.Equals(value) Then
                _SelectedTrackArtworkUrl = value
                NotifyPropertyChanged("SelectedTrackArtworkUrl")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Holds the rows chosen when OK was accepted, for the caller to read after the dialog closes.
    ''' </summary>
    Private _SelectedItems As List(Of AssetsResultDto)
    Public Property SelectedItems As List(Of AssetsResultDto)
        Get
            Return _SelectedItems
        End Get
        Set(value As List(Of AssetsResultDto))
            If _SelectedItems Is Nothing OrElse Not _SelectedItems.Equals(value) Then
                _SelectedItems = value
                NotifyPropertyChanged("SelectedItems")
            End If
        End Set
    End Property


    Private ReadOnly _HandleSearchResultsDoubleClickCommand As DelegateCommand(Of Object) = New DelegateCommand(Of Object)(AddressOf HandleSearchResultsDoubleClick)

    Public ReadOnly Property HandleSearchResultsDoubleClickCommand As DelegateCommand(Of Object)
        Get
            Return _HandleSearchResultsDoubleClickCommand
        End Get
    End Property

    ''' <summary>
    ''' Clicks that start inside a RadButton are ignored, so a button within a row does not also
    ''' confirm the dialog. Only a double-click on a row bound to an AssetsResultDto triggers OK,
    ''' which then works from the grid's selection.
    ''' </summary>
    Private Sub HandleSearchResultsDoubleClick(obj As Object)
        Dim eventArgs = CType(obj, MouseButtonEventArgs)
        If FindParent(Of RadButton)(eventArgs.OriginalSource) IsNot Nothing Then Return
        Dim row = FindParent(Of GridViewRow)(eventArgs.OriginalSource)
        If row IsNot Nothing AndAlso TypeOf (CType(row, FrameworkElement).DataContext) Is AssetsResultDto Then
            OkButton_Click(Nothing, Nothing)
        End If
    End Sub

    Private _MediaEngine As MediaEngine

    Public Sub New(database As MyriadDatabase, mediaEngine As MediaEngine)
        InitializeComponent()
        _MyriadDatabase = database
        _MediaEngine = mediaEngine
    End Sub

    Protected Overrides Sub OnSourceInitialized(e As EventArgs)
        ' Hooks the window background only under the dark theme, once the window handle exists.
        If TelerikMethods.Current.IsDarkTheme Then BackgroundColourManager.HookWindowForBackground(Me)
    End Sub
    Private Sub Me_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        SetFrameworkElementCulture(Me)
        ' A failure to focus the search box is ignored and does not stop loading.
        Try
            SearchTextBox.Focus()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub CancelButton_Click(sender As Object, e As RoutedEventArgs) Handles CancelButton.Click
        _WindowWatcher.UserClickedCancel()
        Close()
    End Sub

    ''' <summary>
    ''' Gathers every selected grid item that is an AssetsResultDto. If nothing is selected and the
    ''' grid holds exactly one result, that result is taken. Otherwise the user is warned and the
    ''' dialog stays open. Setting DialogResult to True closes a window shown with ShowDialog.
    ''' </summary>
    Private Sub OkButton_Click(sender As Object, e As RoutedEventArgs) Handles OkButton.Click
        Dim list As New List(Of AssetsResultDto)
        For Each item In SearchResultsGrid.SelectedItems
            Dim res = TryCast(item, AssetsResultDto)
            If res IsNot Nothing Then
                list.Add(res)
            End If
        Next

        'for ease of use
        If list.Count = 0 Then
            If SearchResultsGrid.Items.Count = 1 Then
                list.Add(SearchResultsGrid.Items(0))
            Else
                MessageBox.Show(My.Resources.DatabaseResources.YouNeedToSelectItemsYouWantToDownloadImportText, GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Warning)
                Exit Sub
            End If
        End If

        SelectedItems = list
        _WindowWatcher.UserClickedOk()
        DialogResult = True
    End Sub

    Private Sub SearchTextBox_PreviewKeyDown(sender As Object, e As KeyEventArgs) Handles SearchTextBox.PreviewKeyDown
        ' In WPF, Key.Enter and Key.Return are the same value. Marking the key handled stops it
        ' from reaching the text box.
        If e.Key = Key.Enter Or e.Key = Key.Return Then
            e.Handled = True
            If SearchCommand.CanExecute() Then
                SearchCommand.Execute()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Every column falls into Case Else, so all cell edits are cancelled and the grid is
    ''' effectively read-only.
    ''' </summary>
    Private Sub SearchResultsGrid_PreparingCellForEdit(sender As Object, e As GridViewPreparingCellForEditEventArgs) Handles SearchResultsGrid.PreparingCellForEdit
        Select Case e.Column
            Case Else
                e.Cancel = True
        End Select
    End Sub

    ''' <summary>
    ''' Being Async Sub, this method catches its own errors and reports them. Clearing SelectedTrack
    ''' first also empties the player. Text matching the identifier pattern does a direct lookup
    ''' that yields zero or one result. Any other text runs a search limited to 45 tracks. A Nothing
    ''' response leaves the previous results in place. The Finally block always clears IsSearching,
    ''' which re-enables the command.
    ''' </summary>
    Private Async Sub SearchAsync()
        IsSearching = True
        Try
            SelectedTrack = Nothing
            Using cursor As New WaitCursor(Me)
                If DbCoreMethods.IsIlmPattern(SearchText) Then
                    Dim result = Await _MyriadDatabase.Media.RequestIlmTrackInfoAsync(New IlmTrackIdentifier(SearchText))
                    If result IsNot Nothing Then
                        If result.FailOrExceptionMessage() > "" Then
                            ' Switches off the wait-cursor override before the error message box
                            ' is shown.
                            cursor.DisableCursorOverride = True
                            MessageBox.Show(result.FailOrExceptionMessage(), GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Error)
                        Else
                            If result.Result IsNot Nothing Then
                                SearchResults = New List(Of AssetsResultDto) From {result.Result}
                            Else
                                SearchResults = New List(Of AssetsResultDto)
                            End If
                        End If
                    End If
                Else
                    Dim result = Await _MyriadDatabase.Media.RequestIlmTrackSearchAsync(SearchText, New SearchCommercialParameters With {.NoTracks = 45})
                    If result IsNot Nothing Then
                        If result.FailOrExceptionMessage() > "" Then
                            cursor.DisableCursorOverride = True
                            MessageBox.Show(result.FailOrExceptionMessage(), GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Error)
                        Else
                            SearchResults = result.Result
                        End If
                    End If
                End If
            End Using
        Catch ex As Exception
            ReportError(My.Resources.MediaSourceResources.SearchingILikeMusicServiceErrorText, ex, False, False)
        Finally
            IsSearching = False
        End Try
    End Sub

    ''' <summary>
    ''' Only a row with a non-empty PreviewUrl is loaded. The media engine is attached to the player
    ''' view on first use. Any playback that is not Closed is stopped before the new item replaces
    ''' it.
    ''' </summary>
    Private Async Function PreviewItemAsync(item As AssetsResultDto, Optional startPlaying As Boolean = False) As Task

        If SimpleMediaPlayerView.MediaEngine Is Nothing Then
            SimpleMediaPlayerView.MediaEngine = _MediaEngine
        End If
        If SimpleMediaPlayerView.Player IsNot Nothing AndAlso SimpleMediaPlayerView.Player.State.Status <> MediaPlayerState.StatusEnum.Closed Then
            SimpleMediaPlayerView.StopPlaybackCommand.Execute()
        End If

        Dim streamPath As String = item.PreviewUrl
        If streamPath > "" Then
            Dim mi As New MediaItem With {.ContentType = MediaContentTypesEnum.XiphVorbis, .MediaLocation = streamPath, .ItemTitle = item.SongTitle, .AlbumTitle = item.AlbumTitle}
            mi.AddArtist(0, item.ArtistName)
            mi.Copyright.ISRC = item.TrackISRC
            mi.FirstReleaseYear = item.ReleaseYear
            ' The length is fixed at 30 seconds whatever the stream holds, and the play range is
            ' set from 0 to 30 seconds.
            mi.TotalLength = TimeSpan.FromSeconds(30)
            mi.MediaLength.SetStartAndEnd(TimeSpan.Zero, mi.TotalLength)
            Await SimpleMediaPlayerView.SetMediaItemAsync(mi)

            If startPlaying Then
                ' PlayPauseCommand toggles playback, so it starts play only because the load above
                ' left the player paused.
                SimpleMediaPlayerView.PlayPauseCommand.Execute()
            End If
        End If

    End Function

    ''' <summary>
    ''' As an Async Sub, the handler returns at its first Await, so the window closes without
    ''' waiting for the player to shut down. Errors during shutdown are ignored.
    ''' </summary>
    Private Async Sub SearchILikeMusicWindow_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        Try
            Dim player = SimpleMediaPlayerView.Player
            If player IsNot Nothing Then
                If player.State.Status <> MediaPlayerState.StatusEnum.Closed Then
                    ' An open player is closed first, and TerminatePlayerAsync then runs whether
                    ' or not a close was needed.
                    Await player.CloseAsync()
                End If
                Await player.TerminatePlayerAsync()
                player = Nothing
            End If
        Catch ex As Exception
        End Try
    End Sub
End Class
End Namespace
