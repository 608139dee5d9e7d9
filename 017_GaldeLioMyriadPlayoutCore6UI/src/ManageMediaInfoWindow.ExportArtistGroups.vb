' Exports the artist groups selected in the grid to a user-chosen .agl file as indented JSON.
' After checking the selection and getting a path, it rereads all artist groups from the database,
' matches each selected group by ArtistGroupId and zeroes the group and artist IDs. It then logs a
' metrics event and writes the file. Read errors and write errors are reported with different
' messages.
Imports System.ComponentModel
Imports System.Windows
Imports GaldeLio.Common6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadMediaEngineCore6
Imports Newtonsoft.Json

Partial Public Class ManageMediaInfoWindow
    Inherits Window
    Implements INotifyPropertyChanged, IViewTileEditable, IDisposable



#Region "Export"


    Private Async Sub ExportSelectedArtistGroups()
        Try

            If ArtistGroupsGridView.SelectedItems Is Nothing OrElse ArtistGroupsGridView.SelectedItems.Count = 0 Then
                MessageBox.Show(My.Resources.PlayoutStringResources.ThereAreNoSelectedArtistGroupsToExportText,
                                GetApplicationTitle(),
                                MessageBoxButton.OK,
                                MessageBoxImage.Exclamation)
                Exit Sub
            End If


            Dim sfd As New Microsoft.Win32.SaveFileDialog
            With sfd
                .Filter = "Artist Groups List|*.agl"
                .FilterIndex = 0
                .Title = "Select a file to export to:"
                .CheckPathExists = True
                .DefaultExt = ""
                .FileName = ""
                ' ShowDialog returns a nullable Boolean, so both Cancel (False) and closing the
                ' dialog (Nothing) end the export here.
                If Not .ShowDialog() = True Then
                    Exit Sub
                End If
            End With

            ' The export is built from the database read, not from the grid rows.
            Dim allArtistGroupsObjectResult = Await MyriadDatabase.Media.ReadAllArtistGroupsAsync(True, True)
            Dim allArtistGroups As List(Of ArtistGroupInfo) = allArtistGroupsObjectResult?.Result
            Dim artistGroupsExportCopy As New List(Of ArtistGroupInfo)

            'Need to reset all IDs.

            For Each item As ArtistGroupInfo In ArtistGroupsGridView.SelectedItems
                ' A selected group that the read no longer returns is skipped, so the file may
                ' hold fewer groups than were selected.
                Dim artistGroup = allArtistGroups.Where(Function(a) a.ArtistGroupId = item.ArtistGroupId).FirstOrDefault
                If artistGroup IsNot Nothing Then
                    ' IDs are zeroed so the file carries no database keys; for example, two
                    ' selected groups with three artists each give two groups and six artists, all
                    ' with ID 0.
                    artistGroup.ArtistGroupId = 0
                    If artistGroup.Artists IsNot Nothing Then
                        For Each artist As ArtistInfo In artistGroup.Artists
                            artist.ArtistId = 0
                        Next
                    End If
                    artistGroupsExportCopy.Add(artistGroup)
                End If

            Next

            Dim properties = Metrics.GetPropertiesFromPairsArray(
                       "SelectedCount", CStr(artistGroupsExportCopy.Count)
                       )

            MetricsWatcher.TrackEvent("ExportSelectedArtistGroups", properties, Nothing)

            Try

                ' IgnoreAndPopulate leaves out members that hold their type's default value, so
                ' numeric IDs set to 0 do not appear in the JSON.
                Dim jss = New JsonSerializerSettings() With {.Formatting = Formatting.Indented,
                                                            .DefaultValueHandling = DefaultValueHandling.IgnoreAndPopulate}

                IO.File.WriteAllText(sfd.FileName, JsonConvert.SerializeObject(artistGroupsExportCopy, jss))

                ' The prompt appears only when the preference is explicitly True; a missing user
                ' or preference skips it.
                If _CurrentUser?.Preferences?.MediaItems?.PromptShowInExplorerAfterExport = True Then
                    If MessageBox.Show(String.Format(My.Resources.PlayoutStringResources.YourItemHasBeenExportedTo0112QuestionText, sfd.FileName, vbCrLf, My.Resources.PlayoutStringResources.DoYouWantToSeeInExplorerQuestionText),
                                       GetApplicationTitle(),
                                       MessageBoxButton.YesNo,
                                       MessageBoxImage.Question,
                                       MessageBoxResult.No) = MessageBoxResult.Yes Then
                        Try
                            ' The /select switch opens Explorer with the file highlighted. A
                            ' failure to start Explorer is ignored because the file is already
                            ' written.
                            System.Diagnostics.Process.Start("explorer.exe" _
                                                             , "/select,""" & sfd.FileName & """")
                        Catch ex As Exception

                        End Try
                    End If
                End If
            Catch ex As Exception
                ReportError(My.Resources.PlayoutStringResources.ExportingListArtistGroupsToFileText, ex, False)
            End Try
        Catch ex As Exception
            ReportError(My.Resources.PlayoutStringResources.GettingListSelectedArtistGroupsText, ex, False)
        End Try
    End Sub

#End Region

End Class
