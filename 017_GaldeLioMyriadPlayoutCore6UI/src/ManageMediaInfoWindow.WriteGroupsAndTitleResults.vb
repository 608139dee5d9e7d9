' Handles two jobs for the media-info window: writing imported artist groups to the Myriad
' database, and refreshing the item-title lists the window shows. Artist-group import first reads
' every known artist so each imported artist name can be matched to an id, and only inserts names
' that are still unknown. Item-title refresh narrows the cached full list to what the database
' returns for the current view type, then publishes it. A media-item read for the selected title
' replaces any earlier read, so a slow earlier result cannot overwrite a newer selection.
Imports System.Collections.ObjectModel
Imports System.Threading
Imports System.Windows
Imports GaldeLio.Common6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.MyriadMedia
Imports GaldeLio.MyriadMediaEngineCore6

Partial Public Class ManageMediaInfoWindow
	Inherits Window

#Region " Private Methods "

    Private Async Function WriteValidatedArtistGroupsAsync(validatedResults As List(Of ArtistGroupInfoToImportInfo)) As Task(Of StringResult)

           Try

               ' The full artist list acts as a local name-to-id cache for the whole import, so
               ' repeated names across groups need only one database lookup.
               Dim localExistingArtists As List(Of ArtistInfo) = (Await Me._MyriadDatabase.Media.ReadAllArtistsAsync(MediaFieldInUseEnum.AllField))?.Result

               If localExistingArtists Is Nothing Then

                   Return New StringResult With {.FailMessage = My.Resources.PlayoutStringResources.ListExistingArtistsCouldNotBeReadFromDatabaseText}

               End If

               Dim localNewArtistGroupsWritten As Integer = 0

               Dim localExistingArtistGroupsUpdated As Integer = 0

               For Each localArtistGroupToImport In validatedResults

                   If localArtistGroupToImport?.ArtistGroup Is Nothing Then

                       Continue For

                   End If

                   If localArtistGroupToImport.ArtistGroup.Artists IsNot Nothing Then

                       For Each localImportArtist In localArtistGroupToImport.ArtistGroup.Artists

                           Dim localExistingArtistId = localExistingArtists.Where(Function(localArtist) localArtist.ArtistName = localImportArtist.ArtistName)?.Select(Function(localArtist) localArtist.ArtistId).FirstOrDefault

                           ' FirstOrDefault gives 0 when no name matches, and VB treats 0 as
                           ' False; a match with id 12 reuses 12, while no match falls through to
                           ' insert.
                           If localExistingArtistId Then

                               localImportArtist.ArtistId = localExistingArtistId

                           Else

                               Dim localArtistIdResult = Await Me._MyriadDatabase.Media.ReadOrInsertArtistNameAsync(localImportArtist.ArtistName)

                               ' A Nothing result makes the comparison Nothing, which the If
                               ' treats as False, so the artist keeps its old id.
                               If localArtistIdResult?.Result > 0 Then

                                   localImportArtist.ArtistId = localArtistIdResult.Result

                                   ' Adding the newly resolved artist to the cache lets later
                                   ' groups with the same name take the branch above instead of
                                   ' calling the database again.
                                   localExistingArtists.Add(localImportArtist)

                               End If

                           End If

                       Next

                   End If

                   ' Artist ids are resolved before this write so the group references stored
                   ' artists.
                   Dim localWriteResult = Await Me._MyriadDatabase.Media.WriteArtistGroupAsync(localArtistGroupToImport.ArtistGroup, WriteArtistGroupFlags.Restore)

                   ' Nothing compares equal to "" in VB, so only a non-empty message stops the
                   ' loop; groups written earlier in the loop are not undone here.
                   If localWriteResult?.FailOrExceptionMessage > "" Then Return New StringResult(localWriteResult)

                   ' IsNew only decides which counter grows.
                   If localArtistGroupToImport.IsNew Then

                       localNewArtistGroupsWritten += 1

                   Else

                       localExistingArtistGroupsUpdated += 1

                   End If

               Next

               Dim localFinalValidationMessage = String.Format(My.Resources.PlayoutStringResources.ValueNewArtistGroupsCreated1ArtistGroupsUpdatedRestoredText, localNewArtistGroupsWritten, localExistingArtistGroupsUpdated)

               Return New StringResult(localFinalValidationMessage)

           Catch localException As Exception

               Dim localFailMessage = ___BRDebug.ReportError(My.Resources.PlayoutStringResources.ReadingArtistGroupsFromFileText, localException, False)

               Return New StringResult(Nothing, localException) With {.FailMessage = localFailMessage}

           End Try

       End Function

#End Region

#Region " Tile Menu and Menu Commands "

       Public Async Function UpdateVisibleItemTitlesAsync() As Task

           ' For AllField the Select leaves this as the full cached list.
           Dim localRefreshedCollection As List(Of ItemTitleInfo) = Me._AllItemTitles

           Select Case Me.ItemTitleViewType

               Case MediaFieldInUseEnum.AllField

               Case MediaFieldInUseEnum.PrimaryField,
                    MediaFieldInUseEnum.FilterField,
                    MediaFieldInUseEnum.NotActivatedField

                   Try

                       Dim localItemTitlesResults = Await Me.MyriadDatabase.Media.ReadAllItemTitlesAsync(Me.ItemTitleViewType)

                       ' On a failed read the visible list is left unchanged.
                       If localItemTitlesResults?.FailOrExceptionMessage > "" Then

                           MessageBox.Show($"{localItemTitlesResults.ToString}", ___BRGeneral.GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Exclamation)

                           Exit Function

                       End If

                       ' Intersect keeps the cached entries, in cached order, that the comparer
                       ' matches in the database result, and drops duplicates.
                       localRefreshedCollection = Me._AllItemTitles.Intersect(localItemTitlesResults.Result, New ItemTitleInfoComparer).ToList

                   Catch localException As Exception

                       ___BRDebug.ReportError(My.Resources.PlayoutStringResources.ReadingListItemtitlesFromDatabaseText, localException, False)

                       Exit Function

                   End Try

           End Select

           ' The new collection is assigned through DispatchService, replacing the bound list
           ' rather than editing it.
           DispatchService.Invoke(Sub() Me.VisibleItemTitles = New ObservableCollection(Of ItemTitleInfo)(localRefreshedCollection))

           ' Whether deleting unused titles is allowed depends on the visible list, so the command
           ' is re-evaluated.
           Me.DeleteUnusedItemTitlesCommand.RaiseCanExecuteChanged()

       End Function

    Private Async Function UpdateItemTitleMediaItemsResultsAsync() As Task

           If Me._SelectedItemTitle IsNot Nothing Then

               ' Cancelling the previous source marks any read still in flight as stale.
               Me._ReadItemTitlesItemsCts?.Cancel()

               Me._ReadItemTitlesItemsCts = New CancellationTokenSource

               Dim localCancellationToken = Me._ReadItemTitlesItemsCts.Token

               Try

                   Dim localItemTitlesReadResults = Await Me.MyriadDatabase.Media.ReadItemsByItemTitleAsync(Me._SelectedItemTitle.ItemTitleId)

                   ' The token is not passed to the read itself; this check only discards a result
                   ' that arrived after a newer request started.
                   If localCancellationToken.IsCancellationRequested Then Exit Try

                   If localItemTitlesReadResults?.FailOrExceptionMessage > "" Then

                   End If

                   Me.SelectedItemTitleMediaItems = localItemTitlesReadResults?.Result

               Catch localException As Exception

               End Try

           Else

               Me.SelectedItemTitleMediaItems = Nothing

           End If

    End Function

    Private Async Sub RefreshItemTitlesMediaItemButton_Click(sender As Object, e As Windows.RoutedEventArgs)

        ' The wait cursor is disposed when the Using block ends, even if the refresh throws.
        Using localWaitCursor As New WaitCursor

            Await Me.UpdateItemTitleMediaItemsResultsAsync()

        End Using

    End Sub

#End Region

End Class
