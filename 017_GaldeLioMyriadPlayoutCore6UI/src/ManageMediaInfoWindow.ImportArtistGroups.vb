' Imports artist groups from a file into the media database, deciding for each incoming group
' whether to create it, restore it or add missing artists to it. The validation step reads every
' existing group and artist, then matches incoming groups first by id and then by name. It only
' lists groups that actually need a change. The import step asks the user to confirm the counts,
' hands the list to WriteValidatedArtistGroupsAsync and then refreshes the window's ArtistGroups.
' Afterwards it restores the previous selection where it can.
#Region "Imports"

Imports System.Collections.Generic
Imports System.Threading.Tasks
Imports System.Windows
Imports System.Windows.Controls
Imports GaldeLio.Common6
Imports GaldeLio.Common6.Enums
Imports GaldeLio.HardCoreClient6
Imports GaldeLio.MyriadPlayoutCore6.UI.My.Resources
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.Multimedia6
Imports Telerik.Windows.Data

Imports Telerik.Windows.Controls
#End Region


Partial Public Class ManageMediaInfoWindow
    Inherits Window

#Region "Artist Group Import Functions"

    ''' <summary>
    ''' Validates the Artist Groups to determine whether they are to be created or updated
    ''' </summary>
    ''' <returns>The Artist Groups to create and the Artist Groups to update</returns>
    Private Async Function ValidateArtistGroupsToImportAsync(ByVal newArtistGroups As List(Of ArtistGroupInfo)) As Task(Of ObjectResult(Of List(Of ArtistGroupInfoToImportInfo)))
        Try
            ' A Nothing list fails at once with the "nothing to import" message, before any
            ' database read.
            If newArtistGroups Is Nothing Then Return New ObjectResult(Of List(Of ArtistGroupInfoToImportInfo)) With {.FailMessage = PlayoutStringResources.NoArtistGroupsWereFoundToImportText}

            Dim readGroupsResult = Await _MyriadDatabase.Media.ReadAllArtistGroupsAsync(True, True)
            ' VB treats a Nothing string as empty in comparisons, so only a non-empty failure or
            ' exception message stops validation here.
            If readGroupsResult?.FailOrExceptionMessage > "" Then Return New ObjectResult(Of List(Of ArtistGroupInfoToImportInfo))(readGroupsResult)

            Dim readArtistsResult = Await _MyriadDatabase.Media.ReadAllArtistsAsync(MyriadMedia.MediaFieldInUseEnum.All)
            If readArtistsResult?.FailOrExceptionMessage > "" Then Return New ObjectResult(Of List(Of ArtistGroupInfoToImportInfo))(readArtistsResult)

            Dim existingArtistGroups As List(Of ArtistGroupInfo) = readGroupsResult.Result
            Dim groupsToImport As New List(Of ArtistGroupInfoToImportInfo)

            For Each newArtistGroup In newArtistGroups
                ' The incoming id is cleared so an imported id is never carried into the database.
                newArtistGroup.ArtistGroupId = 0

                ' A DateTime compared with Nothing tests for the default value, so an unset
                ' timestamp is replaced with the current UTC time.
                If newArtistGroup.LastModifiedDateTimeUtc = Nothing Then newArtistGroup.LastModifiedDateTimeUtc = DateTime.UtcNow

                ' The id was set to zero just above, so this lookup only finds an existing group
                ' whose id is zero; otherwise the name match below decides.
                Dim existingArtistGroup = existingArtistGroups.Where(Function(current) current.ArtistGroupId = newArtistGroup.ArtistGroupId).FirstOrDefault

                If existingArtistGroup Is Nothing Then
                    'match by name
                    existingArtistGroup = existingArtistGroups.Where(Function(current) current.Name = newArtistGroup.Name).FirstOrDefault
                End If

                'create the new Artist Group, or update the existing Artist Group
                Dim finalGroupToImportInfo As ArtistGroupInfoToImportInfo = Nothing
                ' An unmatched group is listed as new and keeps all of its own artists.
                If existingArtistGroup Is Nothing Then
                    'new group
                    finalGroupToImportInfo = New ArtistGroupInfoToImportInfo With {.ArtistGroup = newArtistGroup, .IsNew = True}
                Else
                    'update group
                    If existingArtistGroup.IsDeleted Then
                        ' A deleted match is restored and listed even if it gains no artists.
                        existingArtistGroup.UnDelete()
                        finalGroupToImportInfo = New ArtistGroupInfoToImportInfo With {.ArtistGroup = existingArtistGroup}
                    End If

                    If newArtistGroup?.Artists IsNot Nothing Then
                        For Each newArtist In newArtistGroup.Artists
                            ' Each incoming artist's id is cleared, like the group id, before it
                            ' may be added.
                            newArtist.ArtistId = 0

                            ' An artist is added only when no artist in the existing group has the
                            ' same name. Importing the same group twice therefore adds nothing the
                            ' second time.
                            If Not existingArtistGroup.Artists.Any(Function(a) a.ArtistName = newArtist.ArtistName) Then
                                existingArtistGroup.Artists.Add(newArtist)

                                ' The same info object is reused, so a restored group also
                                ' collects its new artists here.
                                If finalGroupToImportInfo Is Nothing Then finalGroupToImportInfo = New ArtistGroupInfoToImportInfo With {.ArtistGroup = existingArtistGroup}
                                finalGroupToImportInfo.ArtistsToAdd.Add(newArtist)
                            End If
                        Next newArtist
                    End If
                End If

                ' A matched group is only listed when it was restored or at least one artist was
                ' added. An empty result therefore means every imported group already exists with
                ' all its artists.
                If finalGroupToImportInfo IsNot Nothing Then groupsToImport.Add(finalGroupToImportInfo)
            Next newArtistGroup

            ' Success carries the list, which may be empty.
            Return New ObjectResult(Of List(Of ArtistGroupInfoToImportInfo))(groupsToImport)
        Catch ex As Exception
            ' Any exception during reading or matching becomes a failed result holding the message
            ' and the exception.
            Dim message = ReportError("reading the Artist Groups from the file", ex, True)
            Return New ObjectResult(Of List(Of ArtistGroupInfoToImportInfo))(message, ex)
        End Try
    End Function

    ''' <summary>
    ''' Runs the validation, shows any failure, asks for confirmation, writes the changes and
    ''' refreshes the list, reporting each outcome in a message box.
    ''' </summary>
    Private Async Function ImportArtistGroupsAsync(ByVal artistGroups As List(Of ArtistGroupInfo)) As Task
        'determine processing f
        Dim validateResult = Await ValidateArtistGroupsToImportAsync(artistGroups)

        If validateResult IsNot Nothing Then
            If validateResult.FailOrExceptionMessage > "" Then
                MessageBox.Show($"{validateResult.FailOrExceptionMessage}", GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Warning)
            ElseIf validateResult.Result IsNot Nothing Then
                'process the Import item
                If validateResult.Result.Count > 0 Then
                    ' For example, three entries with two marked IsNew give "create 2" and
                    ' "update/restore 1" in the question below.
                    Dim numberOfNewArtistGroups = validateResult.Result.Where(Function(groupInfo) groupInfo.IsNew).Count
                    Dim numberOfGroupsToUpdate = validateResult.Result.Where(Function(groupInfo) Not groupInfo.IsNew).Count

                    ' Yes is the default button; answering No leaves the database untouched.
                    If MessageBox.Show(String.Format(PlayoutStringResources.DoYouWantToCreate0NewArtistGroupsUpdateRestore1ArtistGroupsQuestionText, numberOfNewArtistGroups, numberOfGroupsToUpdate), GetApplicationTitle, MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.Yes) = MessageBoxResult.No Then Return

                    Dim writeResult = Await WriteValidatedArtistGroupsAsync(validateResult.Result)

                    If writeResult IsNot Nothing Then
                        If writeResult.FailOrExceptionMessage > "" Then
                            MessageBox.Show($"{writeResult.FailOrExceptionMessage}", GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Warning)
                        Else
                            'success
                            Dim selectedArtistGroupId As Integer = If(SelectedArtistGroup?.ArtistGroupId, 0)
                            ' If the refresh reports failure, no selection change or success
                            ' message follows.
                            If Await UpdateAllArtistGroupsAsync() Then
                                If selectedArtistGroupId > 0 Then
                                    ' The group is looked up again by id in the refreshed
                                    ' ArtistGroups.
                                    SelectedArtistGroup = ArtistGroups.Where(Function(AG) AG.ArtistGroupId = selectedArtistGroupId).FirstOrDefault
                                Else
                                    SelectedArtistGroup = Nothing
                                End If

                                ' If the old group is gone or nothing was selected, the first
                                ' group is chosen, or Nothing when the list is empty.
                                If SelectedArtistGroup Is Nothing Then
                                    SelectedArtistGroup = ArtistGroups?.FirstOrDefault
                                End If

                                ' The write result's text is shown as the success summary.
                                MessageBox.Show($"{writeResult.Result}", GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Information)
                            End If
                        End If
                    End If
                Else
                    ' Validation found nothing to create, restore or extend.
                    MessageBox.Show(PlayoutStringResources.YourArtistGroupsAlreadyContainAllNewArtistGroupInformationText, GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Information)
                End If
            End If
        End If
    End Function

#End Region

End Class
