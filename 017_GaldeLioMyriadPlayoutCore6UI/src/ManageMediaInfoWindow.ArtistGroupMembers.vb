Imports System.Collections.ObjectModel
Imports System.IO
Imports System.Windows
Imports System.Windows.Media.Animation
Imports GaldeLio.Common6
Imports GaldeLio.Directory6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.UI
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadMediaEngineCore6.UI
Imports GaldeLio.Multimedia6
Imports GaldeLio.Multimedia6.UI
Imports Microsoft.Win32
Imports Newtonsoft.Json
Imports Telerik.Windows
Imports Telerik.Windows.Controls

Partial Public Class ManageMediaInfoWindow
    Inherits Window

    Private Async Sub AddArtistToGroupButton_Click(sender As Object, e As RoutedEventArgs)
        MetricsWatcher.TrackEvent("AddArtistToGroup")

        ' AllowFreeText lets staff type a name that is not in _AllArtists, which is why a missing
        ' artist can be added to the database below.
        Dim artistName As String = SelectArtistWindow.Show(Me, _AllArtists, New SelectArtistWindow.SelectArtistParams() With {.DialogTitle = My.Resources.PlayoutStringResources.AddArtistToArtistGroupText, .AllowFreeText = True})
        If Not String.IsNullOrWhiteSpace(artistName) Then
            artistName = artistName.Trim()
            If artistName > "" Then
                'find existing artist with that name
                Dim artist As ArtistInfo = _AllArtists.Where(Function(a) a.ArtistName = artistName).FirstOrDefault()
                If artist Is Nothing Then
                    'there is currently no artist with that name. Do you want to add it?
                    If MessageBox.Show(String.Format(My.Resources.PlayoutStringResources.Artist0NotCurrentlyInDatabaseDoYouWantThemToBeAddedNowQuestionText, artistName), GetApplicationTitle(), MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.Yes) = MessageBoxResult.No Then Return 'nope don't add them
                    'add to database
                    Dim readOrInsertArtistNameResult As IntegerResult = Await MyriadDatabase.Media.ReadOrInsertArtistNameAsync(artistName)
                    If readOrInsertArtistNameResult?.FailOrExceptionMessage() > "" Then
                        MessageBox.Show(String.Format("{0}", readOrInsertArtistNameResult.ToString()), GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
                        Return
                    Else
                        ' Only a positive ID is taken as a real artist. Otherwise artist stays
                        ' Nothing and the group step below is skipped.
                        If readOrInsertArtistNameResult.Result > 0 Then
                            Dim newArtistInfo As New ArtistInfo(readOrInsertArtistNameResult.Result, artistName)
                            _AllArtists.Add(newArtistInfo)
                            ' Re-sort after adding so _AllArtists stays in name order. This
                            ' assigns a new list rather than sorting in place.
                            _AllArtists = _AllArtists.OrderBy(Function(a) a.ArtistName).ToList()

                            VisibleArtists.Add(newArtistInfo)
                            ' The InUse and InUseInGroup views are switched to All so the newly
                            ' added artist can be shown in the list.
                            Select Case ArtistViewType
                                Case ArtistViewTypeEnum.InUse, ArtistViewTypeEnum.InUseInGroup
                                    ArtistViewType = ArtistViewTypeEnum.All
                            End Select

                            'needs to be made available to go into the group
                            _VisibleArtistsAvailable.Wait()

                            ' From here the new artist goes through the same duplicate check and
                            ' group add as an existing one.
                            artist = newArtistInfo
                        End If
                    End If
                End If
                If artist IsNot Nothing Then
                    'check existing in group
                    If SelectedArtistGroup?.Artists IsNot Nothing AndAlso SelectedArtistGroup.ContainsArtist(artist.ArtistId) Then
                        ' Artist {0} is already in this Artist Group
                        MessageBox.Show(String.Format(My.Resources.PlayoutStringResources.Artist0AlreadyInThisArtistGroupText, artist.ArtistName), GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
                        Return
                    End If
                    'add to the selected artist group
                    Dim addToArtistGroupResult As BooleanResult = Await MyriadDatabase.Media.AddArtistToArtistGroupAsync(SelectedArtistGroup.ArtistGroupId, artist.ArtistId, MyriadMedia.WriteArtistGroupFlags.None)
                    If addToArtistGroupResult IsNot Nothing Then
                        If addToArtistGroupResult.FailOrExceptionMessage() > "" Then
                            MessageBox.Show(String.Format("{0}", addToArtistGroupResult.ToString()), GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
                            Return
                        End If
                        If addToArtistGroupResult.Result = True Then
                            'add the artist to the artist list to put in the group - it will be sorted and put in the right order
                            Dim groupArtists As List(Of ArtistInfo) = If(SelectedArtistGroup?.Artists?.ToList(), New List(Of ArtistInfo))
                            groupArtists.Add(artist)
                            'OK now sort it
                            groupArtists = groupArtists.OrderBy(Function(a) a.ArtistName).ToList()
                            SelectedArtistGroup.Artists = groupArtists
                        End If
                    End If
                End If
            End If
        End If
    End Sub

    Private Async Sub RemoveArtistFromGroup(item As ArtistInfo)
        If item Is Nothing Then Return
        If SelectedArtistGroup Is Nothing Then Return
        MetricsWatcher.TrackEvent("RemoveArtistFromGroup")

        ' No is the default button here, unlike the add prompt, so pressing Enter keeps the artist
        ' in the group.
        If MessageBox.Show(String.Format(My.Resources.PlayoutStringResources.AreYouSureYouWantToRemove0FromArtistGroup1Text, item.ArtistName, SelectedArtistGroup.ArtistGroupName), GetApplicationTitle(), MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.No) = MessageBoxResult.No Then Return
        Dim removeFromArtistGroupResult As BooleanResult = Await MyriadDatabase.Media.RemoveArtistFromArtistGroupAsync(SelectedArtistGroup.ArtistGroupId, item.ArtistId, MyriadMedia.WriteArtistGroupFlags.None)
        If removeFromArtistGroupResult IsNot Nothing Then
            If removeFromArtistGroupResult.FailOrExceptionMessage() > "" Then
                MessageBox.Show(String.Format("{0}", removeFromArtistGroupResult.ToString()), GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
                Return
            End If
            If removeFromArtistGroupResult.Result = True Then
                Dim newArtists As List(Of ArtistInfo) = If(SelectedArtistGroup?.Artists?.ToList(), New List(Of ArtistInfo))
                ' Matching is by ArtistId, so every entry with that ID is removed, not only the
                ' first.
                newArtists.RemoveAll(Function(a) a.ArtistId = item.ArtistId)
                newArtists = newArtists.OrderBy(Function(a) a.ArtistName).ToList()
                SelectedArtistGroup.Artists = newArtists
                ' When the removed artist is also the selected artist, its own list of groups must
                ' drop this group too, or the two views disagree.
                If SelectedArtist IsNot Nothing Then
                    If SelectedArtist.ArtistId = item.ArtistId Then
                        'update its own list
                        Dim newList As List(Of ArtistGroupInfo) = SelectedArtistArtistGroups?.ToList()
                        If newList IsNot Nothing Then
                            newList.RemoveAll(Function(a) a.ArtistGroupId = SelectedArtistGroup.ArtistGroupId)
                            SelectedArtistArtistGroups = New ObservableCollection(Of ArtistGroupInfo)(newList)
                        End If
                    End If
                End If
            End If
        End If
    End Sub

    Private Async Sub ImportArtistGroups()
        MetricsWatcher.TrackEvent("ImportArtistGroups")

        'starts by getting a file from the desktop
        Dim fileOpenDialog As New OpenFileDialog()
        fileOpenDialog.Filter = "Artist Groups List|*.agl"
        fileOpenDialog.FilterIndex = 0
        fileOpenDialog.Title = "Select a file to import:"
        fileOpenDialog.CheckFileExists = True
        fileOpenDialog.Multiselect = False
        fileOpenDialog.DefaultExt = ""
        fileOpenDialog.FileName = ""
        If fileOpenDialog.ShowDialog() <> True Then Return

        Try
            'get the contents of the file
            Dim filecontents As String = File.ReadAllText(fileOpenDialog.FileName)

            ' Malformed JSON throws here and is reported by the Catch below.
            Dim allGroupsFromFile As List(Of ArtistGroupInfo) = JsonConvert.DeserializeObject(Of List(Of ArtistGroupInfo))(filecontents)

            'we need an updated list of the groups so we can avoid conflicting names
            'so here's the list that will go to the import query
            Dim updatedGroups As New List(Of SelectableArtistGroup)
            'work through the incoming groups to see if any of them need updating or adding
            For Each incomingGroup In allGroupsFromFile
                ' Incoming groups with no artist list are skipped entirely, neither added nor
                ' merged.
                If incomingGroup.Artists IsNot Nothing Then
                    'is there an existing group with the same name? (only check the name not the content)
                    Dim existingInStore As ArtistGroupInfo = ArtistGroups.FirstOrDefault(Function(a) a.ArtistGroupName = incomingGroup.ArtistGroupName)
                    If existingInStore Is Nothing Then
                        'we dont have a group with that name already
                        'make a copy of the incoming group and replace the artist list with the new pared down artist list
                        Dim newGroupToAdd As New ArtistGroupInfo(0, incomingGroup.ArtistGroupName) With {.Guid = incomingGroup.Guid}
                        newGroupToAdd.Artists = incomingGroup.Artists.Select(Function(a) New ArtistInfo(0, a.ArtistName)).ToList()
                        'add a select version to the import list
                        updatedGroups.Add(New SelectableArtistGroup(newGroupToAdd, True))
                    Else
                        'see if there are any new artists in this one compared to the existing group
                        Dim workingCopy As ArtistGroupInfo = existingInStore.GetCopy()
                        Dim haveAddedSomething As Boolean = False
                        'incoming may have new artists
                        For Each artist In incomingGroup.Artists
                            ' AddArtist returning True marks that at least one incoming name was
                            ' not already in the group.
                            If workingCopy.AddArtist(artist.ArtistName) Then haveAddedSomething = True
                        Next
                        ' An existing group is offered only when it gained an artist.
                        If haveAddedSomething Then updatedGroups.Add(New SelectableArtistGroup(workingCopy, True))
                    End If
                End If
            Next

            ' When nothing is new or extended, staff are told so and no selection window is shown.
            If updatedGroups.Count = 0 Then
                MessageBox.Show(My.Resources.PlayoutStringResources.ThereAreNoNewArtistGroupsThatYouDontAlreadyHaveInYourDatabaseText, GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Information)
                Return
            End If

            Dim win As New SelectArtistGroupsWindow() With {.Owner = Me}
            win.ArtistGroups = updatedGroups
            Dim result As Boolean? = win.ShowDialog()
            If result = False Then Return

            Await ImportArtistGroupsAsync(updatedGroups.Where(Function(group) group.IsSelected).Select(Function(group) group.ArtistGroup).ToList)

        Catch ex As Exception
            ' Any failure while reading, parsing or importing ends up here instead of escaping the
            ' Async Sub.
            ReportError(My.Resources.PlayoutStringResources.ReadingArtistGroupsFromFileText, ex, False)
        End Try
    End Sub

End Class
