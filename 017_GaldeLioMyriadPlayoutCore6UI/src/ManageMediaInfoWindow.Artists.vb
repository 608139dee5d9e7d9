' Handles artist maintenance in the media info window: refreshing the artist media item results,
' renaming, adding and deleting artists. Each operation prompts or confirms with the user and
' checks names against the in-memory _AllArtists list. It then calls the MyriadDatabase.Media
' async API and brings _AllArtists, the visible list and SelectedArtist into line with the
' outcome. A database result's failure message is checked and shown first, and only otherwise is
' its Result acted on.
Imports System.Windows
Imports GaldeLio.Common6
Imports GaldeLio.Common6.UI
Imports GaldeLio.Multimedia6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadMediaEngineCore6.UI
Imports GaldeLio.MyriadPlayoutCore6.UI.My.Resources
Imports Telerik.Windows.Controls

Partial Public Class ManageMediaInfoWindow
    Inherits Window

#Region "Artist media item operations"
    Private Async Sub RefreshArtistsMediaItemButton_Click(sender As Object, e As RoutedEventArgs)

        ' The WaitCursor stays in place until the awaited update finishes, and the Using block
        ' disposes it even if the update throws.
        Using New WaitCursor
            Await UpdateArtistMediaItemsResultsAsync()
        End Using

    End Sub

#End Region

#Region "Artist operations"
    Private Async Sub RenameArtistAsync()

        ' newName is read again after the prompt, so the input box supplies the edited text
        ' through it, starting from the current name.
        Dim newName = SelectedArtist.ArtistName
        If GoodInputbox.Show(Me, PlayoutStringResources.WhatNewNameForThisArtistQuestionText, newName, newName, PlayoutStringResources.RenameArtistText, Nothing) Then
            newName = newName.Trim()
            ' Blank input, or a name equal to the current one after trimming, returns without a
            ' database call; e.g. " Abba " against "Abba". The invariant comparison is
            ' case-sensitive, so "abba" goes on to the duplicate check.
            If String.IsNullOrWhiteSpace(newName) OrElse String.Equals(newName.Trim(), SelectedArtist.ArtistName.Trim(), StringComparison.InvariantCulture) Then
                Return
            End If

            ' The duplicate check covers every loaded artist, not only the visible ones.
            If _AllArtists.Any(Function(artist) artist.ArtistName = newName) Then
                MessageBox.Show(String.Format(PlayoutStringResources.YouAlreadyHaveAnArtistWithName0Text, newName), GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Exclamation)
                Return
            End If

            ' The rename is sent as a copy, so the bound SelectedArtist only takes the new name
            ' once the database reports success.
            Dim editArtistName = New ArtistInfo(SelectedArtist)
            editArtistName.ArtistName = newName
            Dim result = Await MyriadDatabase.Media.RenameArtistAsync(editArtistName)

            If result IsNot Nothing Then
                ' "> """ is true only for a non-empty message; if result is Nothing, nothing
                ' happens.
                If result.FailOrExceptionMessage > "" Then
                    MessageBox.Show(String.Format("{0}", result.ToString), GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Exclamation)
                ElseIf result.Result Then
                    SelectedArtist.ArtistName = newName
                End If

            End If

        End If

    End Sub

    Private Async Sub AddArtist()

        MetricsWatcher.TrackEvent("AddArtist")

        Dim addArtistName = ""
        ' The prompt starts empty and accepts any characters.
        If GoodInputbox.Show(Me, PlayoutStringResources.WhatNameForNewArtistQuestionText, addArtistName, "", PlayoutStringResources.AddNewArtistText, New GoodInputBoxParams(GoodInputBoxParams.ValidCharsEnum.Any)) Then
            addArtistName = addArtistName.Trim()
            If String.IsNullOrWhiteSpace(addArtistName) Then
                MessageBox.Show(PlayoutStringResources.YouMustEnterNameForNewArtistText, GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Exclamation)
                Return
            End If

            If _AllArtists.Any(Function(artist) artist.ArtistName = addArtistName) Then
                MessageBox.Show(String.Format(PlayoutStringResources.YouAlreadyHaveAnArtistCalled0Text, addArtistName), GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Exclamation)
                Return
            End If

            Dim artistId = Await MyriadDatabase.Media.ReadOrInsertArtistNameAsync(addArtistName)
            ' A failure message is shown and nothing is added; otherwise an id above zero means
            ' the name is stored and can be added locally.
            If artistId?.FailOrExceptionMessage > "" Then
                MessageBox.Show(String.Format("{0}", artistId.ToString), GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Exclamation)

            ElseIf artistId.Result > 0 Then
                Dim addArtist = New ArtistInfo(artistId.Result, addArtistName)
                ' allArtistsView is the same list object, so Add changes _AllArtists before it is
                ' replaced by a name-sorted copy; e.g. adding "Beta" to [Alpha, Gamma] gives
                ' [Alpha, Beta, Gamma].
                Dim allArtistsView = _AllArtists
                allArtistsView.Add(addArtist)
                _AllArtists = allArtistsView.OrderBy(Function(artist) artist.ArtistName).ToList

                VisibleArtists?.Add(addArtist)
                ' Only the InUse and InUseInGroup views are switched to All; any other view type
                ' is kept.
                Select Case ArtistViewType
                    Case ArtistViewTypeEnum.InUse, ArtistViewTypeEnum.InUseInGroup
                        ArtistViewType = ArtistViewTypeEnum.All
                End Select

                ' Blocks until _VisibleArtistsAvailable is signalled, then selects the first
                ' visible artist whose name equals the new one.
                Me._VisibleArtistsAvailable.Wait()
                If VisibleArtists IsNot Nothing Then
                    SelectedArtist = VisibleArtists.Where(Function(artist) artist.ArtistName = addArtistName).FirstOrDefault
                End If


            End If

        End If

    End Sub


    Private Async Sub DeleteArtists()

        ' A snapshot of the selection is deleted, so selection changes during the awaits do not
        ' alter the loop.
        Dim newSelectedArtists = _SelectedArtists.ToList

        Dim progressBarWindow As ProgressBarWindow = Nothing
        Dim progress As ProgressClass = Nothing

        MetricsWatcher.TrackEvent("DeleteArtists", Metrics.GetPropertiesFromPairsArray({"SelectedCount", CStr(newSelectedArtists.Count)}), Nothing)

        Try
            IsBusy = True

            ' No is the default button; answering No returns early, and Finally still clears
            ' IsBusy.
            If MessageBox.Show(String.Format(PlayoutStringResources.AreYouSureYouWantToDeleteSelectedArtistSQuestionText, newSelectedArtists.Count), GetApplicationTitle, MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.No) = MessageBoxResult.No Then
                Return
            End If

            ' A progress window with Cancel appears only for more than 10 artists; smaller
            ' deletions show no progress and cannot be cancelled.
            If newSelectedArtists.Count > 10 Then
                progress = New ProgressClass(PlayoutStringResources.DeletingArtistsText)
                progress.ShowCancel = True

                progressBarWindow = New ProgressBarWindow(progress)
                progressBarWindow.Owner = Me
                progressBarWindow.MaxWidth = 400
                HelperWpf.CenterOverElement(progressBarWindow, Me)
                progressBarWindow.Show()
            End If

            Using busyCursor As New WaitCursor

                If progress IsNot Nothing Then
                    progress.SetStarted()
                End If

                Dim artistsDeleted = False
                For i = 0 To newSelectedArtists.Count - 1
                    Dim artistRow = newSelectedArtists(i)
                    If progress IsNot Nothing Then
                        If progress.Cancel Then
                            Exit For
                        End If
                        ' Percentage done before deleting item i; e.g. with 20 artists, i = 5
                        ' gives 25.
                        progress.CurrentActionProgress = CDbl(100 * i) / CDbl(newSelectedArtists.Count)
                        progress.CurrentActionCaption = String.Format(PlayoutStringResources.Deleting0Text, artistRow.ArtistName)

                    End If

                    Dim result = Await MyriadDatabase.Media.DeleteArtistAsync(artistRow.ArtistId, artistRow.ArtistName)

                    ' The first failure ends the loop; artists already deleted stay removed and
                    ' the list is still refreshed below.
                    If result?.FailOrExceptionMessage > "" Then
                        busyCursor.DisableCursorOverride = True
                        MessageBox.Show(String.Format(PlayoutStringResources.ValueColon1Text, artistRow.ArtistName, result.FailOrExceptionMessage), GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Exclamation)
                        Exit For
                    End If

                    ' Only artists the database reports as deleted are removed from _AllArtists,
                    ' matched by id.
                    If result?.Result Then
                        _AllArtists.RemoveAll(Function(artist) artist.ArtistId = artistRow.ArtistId)
                        artistsDeleted = True
                    End If
                Next

                ' The visible list is rebuilt and its first artist selected only when at least one
                ' deletion succeeded.
                If artistsDeleted Then
                    Await UpdateVisibleArtistsAsync()
                    SelectedArtist = _VisibleArtists?.FirstOrDefault
                End If

            End Using

        Catch ex As Exception
            MessageBox.Show(ex.Message, GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Exclamation)

        Finally
            ' Runs on every exit path, including the early return and exceptions, clearing IsBusy
            ' and closing any progress window.
            IsBusy = False
            If progressBarWindow IsNot Nothing Then
                progressBarWindow?.Close()
                progressBarWindow = Nothing
            End If
            progress = Nothing
        End Try

    End Sub

#End Region

End Class
