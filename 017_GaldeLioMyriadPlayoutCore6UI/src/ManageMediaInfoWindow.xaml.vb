' Refreshes the visible artist list from a database filter and adds the selected artist to an
' existing or newly created artist group. UpdateVisibleArtistsAsync starts from the cached full
' artist list. For filtered view types it narrows that list to the database result and publishes
' it on the dispatcher. It signals _VisibleArtistsAvailable however it ends. The click handler
' resolves a group name picked or typed in a dialog and creates the group if the user agrees. It
' then writes the membership and copies it into the in-memory group and the selected artist's
' group list.
Imports System.Collections.ObjectModel
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports GaldeLio.Common6
Imports GaldeLio.Common6.UI
Imports GaldeLio.Localisation
Imports GaldeLio.MyriadPlayoutCore6.UI.My.Resources
Imports GaldeLio.Multimedia6.UI
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.UI
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadMediaEngineCore6.UI
Imports GongSolutions.Wpf.DragDrop
Imports Telerik.Windows.Controls

Partial Public Class ManageMediaInfoWindow
    Inherits Window

    ''' <summary>
    ''' Pairs an artist group with the artists to add to it; IsNew marks a group that does not exist
    ''' yet.
    ''' </summary>
    Private Class ArtistGroupInfoToImportInfo
        Public IsNew As Boolean
        Public ArtistGroup As ArtistGroupInfo
        Public ArtistsToAdd As New List(Of ArtistInfo)

        Public Function GetArtistsToAddString() As String
            ' Returns the none text only if the list has been set to Nothing; an empty list gives
            ' an empty string, and artists B and A give "A, B".
            If ArtistsToAdd Is Nothing Then Return GeneralResources.NoneText
            Return String.Join(", ", ArtistsToAdd.OrderBy(Function(a) a.ArtistName).Select(Function(a) a.ArtistName))
        End Function
    End Class

    Public Async Function UpdateVisibleArtistsAsync() As Task
        ' View types not listed in the Select below, such as All, keep this full cached list
        ' unchanged.
        Dim visibleArtistsList As List(Of ArtistInfo) = Me._AllArtists

        ' Waiters on this event block until the new list is published; the Finally block sets it
        ' again.
        _VisibleArtistsAvailable.Reset()

        Try
            Select Case Me.ArtistViewType
                Case ArtistViewTypeEnum.InUse, ArtistViewTypeEnum.NotInUse, ArtistViewTypeEnum.InGroup, ArtistViewTypeEnum.InUseInGroup
                    Try
                        Dim readAllArtistsResult = Await MyriadDatabase.Media.ReadAllArtistsAsync(Me.ArtistViewType)

                        ' Any non-empty failure message is shown and the method stops, leaving
                        ' VisibleArtists as it was.
                        If readAllArtistsResult?.FailOrExceptionMessage() > "" Then
                            MessageBox.Show(String.Format("{0}", readAllArtistsResult.ToString()), ___BRGeneral.GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
                            Return
                        End If

                        ' Keeps the cached instances in cached order, matched by
                        ' ArtistInfoComparer; cached A, B, C and database B, C, D give B, C.
                        visibleArtistsList = Me._AllArtists.Intersect(readAllArtistsResult.Result, New ArtistInfoComparer()).ToList()
                    Catch ex As Exception
                        ReportError(PlayoutStringResources.ReadingListArtistsFromDatabaseText, ex, False)
                        Return
                    End Try
            End Select

            ' The new collection is created and assigned through the dispatcher, so the property
            ' changes on the UI thread.
            DispatchService.Invoke(
                Sub()
                    Me.VisibleArtists = New ObservableCollection(Of ArtistInfo)(visibleArtistsList)
                End Sub)
        Catch ex As Exception
        Finally
            ' Runs in Finally, so waiters are released even after an early Return or an exception.
            _VisibleArtistsAvailable.Set()
        End Try

        ' The early Returns above skip this line, so the command is re-evaluated only after a
        ' successful publish.
        DeleteUnusedArtistsCommand.RaiseCanExecuteChanged()
    End Function

    Private Async Sub AddSelectedArtistToArtistGroupButton_Click(sender As Object, e As RoutedEventArgs)
        Dim selectedGroupName = SelectArtistGroupWindow.Show(Me, Me._ArtistGroups.ToList(), New SelectArtistGroupWindow.SelectArtistGroupParams With {
                    .DialogTitle = PlayoutStringResources.AddArtistToArtistGroupText,
                    .AllowFreeText = True})

        If String.IsNullOrWhiteSpace(selectedGroupName) Then Return

        ' A whitespace-only name was already rejected; trimming makes " Rock " match an existing
        ' group named "Rock".
        selectedGroupName = selectedGroupName.Trim()

        If selectedGroupName <= "" Then Return

        Dim selectedValue = Me._ArtistGroups.Where(Function(v) v.ArtistGroupName = selectedGroupName).FirstOrDefault()

        If selectedValue Is Nothing Then
            If (MessageBox.Show(String.Format(PlayoutStringResources.ArtistGroup0DoesNotCurrentlyExistDoYouWantToBeCreatedQuestionText, selectedGroupName),
                                ___BRGeneral.GetApplicationTitle(), MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.Yes) = MessageBoxResult.No) Then Return

            ' A new group is built with id 0 before it is written.
            selectedValue = New ArtistGroupInfo(0, selectedGroupName)

            Dim writeArtistGroupResult = Await MyriadDatabase.Media.WriteArtistGroupAsync(selectedValue, MyriadDatabaseCore6.MyriadMedia.WriteArtistGroupFlags.None)
            If writeArtistGroupResult?.FailOrExceptionMessage() > "" Then
                MessageBox.Show(String.Format("{0}", writeArtistGroupResult.ToString()), ___BRGeneral.GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
                Return
            End If

            ' A result of zero or less stops here, before the group is added to the local list.
            If writeArtistGroupResult.Result <= 0 Then Return

            Me.ArtistGroups.Add(selectedValue)

            Select Case Me.ArtistViewType
                Case ArtistViewTypeEnum.InUse, ArtistViewTypeEnum.InUseInGroup
                    Me.ArtistViewType = ArtistViewTypeEnum.All
            End Select
        End If

        If selectedValue Is Nothing Then Return

        ' The duplicate is caught from the in-memory members, without calling the database.
        If selectedValue.ContainsArtist(Me.SelectedArtist.ArtistId) Then
            MessageBox.Show(String.Format(PlayoutStringResources.ValueAlreadyInArtistGroup1Text, SelectedArtist.ArtistName, selectedValue.ArtistGroupName),
                            ___BRGeneral.GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
            Return
        End If

        Dim addArtistToArtistGroupResult = Await MyriadDatabase.Media.AddArtistToArtistGroupAsync(
            selectedValue.ArtistGroupId, SelectedArtist.ArtistId, MyriadDatabaseCore6.MyriadMedia.WriteArtistGroupFlags.None)

        If addArtistToArtistGroupResult IsNot Nothing Then
            If addArtistToArtistGroupResult.FailOrExceptionMessage() > "" Then
                MessageBox.Show(String.Format("{0}", addArtistToArtistGroupResult.ToString()), ___BRGeneral.GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
            ElseIf addArtistToArtistGroupResult.Result Then
                ' Copies the group's members, or starts empty if there are none, then adds the
                ' artist and re-sorts by name.
                Dim artistsList = If(selectedValue?.Artists?.ToList(), New List(Of ArtistInfo)())
                artistsList.Add(Me.SelectedArtist)
                artistsList = artistsList.OrderBy(Function(artist) artist.ArtistName).ToList()
                selectedValue.Artists = artistsList
                ' Updates the selected artist's groups locally, so the window shows the new
                ' membership without re-reading the database.
                Me.SelectedArtistArtistGroups.Add(selectedValue)
            End If
        End If
    End Sub

End Class
