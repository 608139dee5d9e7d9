' Implements an import source that reads files from a Dropbox folder for an importer group.
' StartupAsync must run first, because it stores the group and creates the DropboxHelper that
' every later Dropbox call goes through. GetNewFilesAsync lists the folder and reports the files
' through the GotNewFilesCompleted event. DownloadFileAsync copies each file and any additional
' files to local temp paths. DoPostImportAsync records the import, optionally deletes the sources
' from Dropbox, and removes the local copies; ShutdownAsync disposes the helper.
Imports GaldeLio.Common6
Imports GaldeLio.MyriadDatabaseCore6.My.Resources
Imports GaldeLio.MyriadDatabaseCore6.ImporterGroups

Public Class ImportSourceDropbox
    Implements IImportSource
    ''' <summary>
    ''' Raised from the Finally block of GetNewFilesAsync, so listeners get a list on every call,
    ''' even an empty or partial one after an error.
    ''' </summary>
    Public Event GotNewFilesCompleted(sender As Object, e As ImporterNewFilesEventArgs) Implements IImportSource.GotNewFilesCompleted
    Public Property ImporterGroup As ImporterGroup Implements IImportSource.ImporterGroup
    ''' <summary>
    ''' Stays Nothing until StartupAsync assigns it.
    ''' </summary>
    Public Property Helper As DropboxHelper
    ''' <summary>
    ''' Begin and End checks do no work here; awaiting a completed task only meets the async
    ''' interface.
    ''' </summary>
    Public Async Function BeginSourceCheckAsync() As Task Implements IImportSource.BeginSourceCheckAsync
        Await Task.CompletedTask
    End Function

    Public Async Function EndSourceCheckAsync() As Task Implements IImportSource.EndSourceCheckAsync
        Await Task.CompletedTask
    End Function
    Public Async Function GetNewFilesAsync() As Task Implements IImportSource.GetNewFilesAsync
        ' Declared outside the Try so the Finally block can still pass on whatever was collected
        ' before any exception.
        Dim fileList As New List(Of ImporterGroup.FileInformation)

        Try
            Dim entries As List(Of Dropbox.Api.Files.Metadata)

            If Me.ImporterGroup?.Progress IsNot Nothing Then Me.ImporterGroup.Progress.MultiLineCaption = DatabaseResources.ReadingDropboxEllipsisText
            ' Whether subfolders are read was fixed at initialisation, from IncludeSubDirectories
            ' in StartupAsync.
            entries = Await Me.Helper.ReadFolderContentsAsync()

            ' This count includes folder entries, because folders are filtered out only in the
            ' loop below.
            If Me.ImporterGroup?.Progress IsNot Nothing Then Me.ImporterGroup.Progress.MultiLineCaption = String.Format(GeneralResources.CheckingValueItemsEllipsisText, entries.Count)

            For Each entry In entries
                ' Folder entries are skipped; only file metadata becomes a FileInformation.
                If entry.IsFile Then
                    Dim file = entry.AsFile
                    Dim newfile As New ImporterGroup.FileInformation
                    newfile.Name = file.Name
                    ' The display path is later used as the download source, the deletion target
                    ' and part of the DAL list key.
                    newfile.AbsoluteOriginalPath = file.PathDisplay
                    newfile.SourceFileNotes = $"(Dropbox: {Me.ImporterGroup.Settings.AccountName}): {file.PathDisplay}"
                    ' The client-side modified time is what DoPostImportAsync stores for the
                    ' NewOrChanged check.
                    newfile.LastModified = file.ClientModified
                    newfile.Size = file.Size
                    DebugMode.Append($"File: '{newfile.AbsoluteOriginalPath}' ({newfile.LastModified})  (Cue: '{newfile.CueFileName}')")
                    fileList.Add(newfile)
                End If
            Next
        Catch ex As Exception
            Me.ImporterGroup.AddToLog(String.Format(DatabaseResources.ErrorQueryingDropboxForFilesValueText, ex.Message))
            DebugMode.AppendException(ex)
        Finally
            DebugMode.Append($"Raising GotNewFilesCompleted {fileList.Count} items")
            RaiseEvent GotNewFilesCompleted(Me, New ImporterNewFilesEventArgs(fileList))
        End Try
    End Function
    Public Async Function DownloadFileAsync(fileInfo As ImporterGroup.FileInformation, cancellationToken As Threading.CancellationToken) As Task Implements IImportSource.DownloadFileAsync
        ' The original extension is passed to GetTempFilename, which chooses the local download
        ' target.
        Dim tmp = System.IO.Path.GetExtension(fileInfo.AbsoluteOriginalPath)
        fileInfo.LocalPath = GetTempFilename(tmp)
        Await Me.Helper.DownloadFileAsync(fileInfo.AbsoluteOriginalPath, fileInfo.LocalPath, Me.ImporterGroup.Progress)

        'Files downloaded from Dropbox always come through without extension, so we have to add it in.
        Try
            Dim dir = System.IO.Path.GetDirectoryName(fileInfo.LocalPath)
            ' Joins the temp folder with the Dropbox file name; for example, "/In/song.mp3"
            ' downloaded into folder D gives D\song.mp3.
            Dim dest As String = System.IO.Path.Combine(dir, System.IO.Path.GetFileName(fileInfo.AbsoluteOriginalPath))
            Try
                ' Removes any earlier copy so the rename does not collide; a failed delete is
                ' ignored here.
                If IO.File.Exists(dest) Then DFSDelete(dest)
            Catch ex As Exception
            End Try
            My.Computer.FileSystem.RenameFile(fileInfo.LocalPath, System.IO.Path.GetFileName(fileInfo.AbsoluteOriginalPath))
            ' LocalPath changes only after the rename succeeds; if it fails, LocalPath keeps the
            ' temp name.
            fileInfo.LocalPath = dest
        Catch ex As Exception

        End Try

        ' Checking IsValueCreated avoids creating the lazy list just to iterate it, so only extras
        ' that were already added are downloaded.
        If fileInfo.AdditionalFiles.IsValueCreated Then
            For Each item In fileInfo.AdditionalFiles.Value
                Dim tmp2 = System.IO.Path.GetExtension(item.AbsoluteOriginalPath)
                item.LocalPath = GetTempFilename(tmp2)
                Await Me.Helper.DownloadFileAsync(item.AbsoluteOriginalPath, item.LocalPath, Me.ImporterGroup.Progress)

                'Files downloaded from Dropbox always come through without extension, so we have to add it in.
                Try
                    Dim dir = System.IO.Path.GetDirectoryName(item.LocalPath)
                    Dim dest As String = System.IO.Path.Combine(dir, System.IO.Path.GetFileName(item.AbsoluteOriginalPath))
                    Try
                        If IO.File.Exists(dest) Then DFSDelete(dest)
                    Catch ex As Exception
                    End Try
                    My.Computer.FileSystem.RenameFile(item.LocalPath, System.IO.Path.GetFileName(item.AbsoluteOriginalPath))
                    item.LocalPath = dest
                Catch ex As Exception

                End Try
            Next
        End If
    End Function

    Public Async Function DoPostImportAsync(fileInfo As ImporterGroup.FileInformation) As Task(Of Boolean) Implements IImportSource.DoPostImportAsync
        ' The key joins the group reference and the Dropbox path; for example, "G1" and
        ' "/In/a.wav" give "G1-/in/a.wav".
        If Me.ImporterGroup.Settings.DownloadConstraint = GroupSettings.DownloadConstraintEnum.NewOrChanged Then
            Me.ImporterGroup.UpdateDALList(Me.ImporterGroup.Reference & "-" & fileInfo.AbsoluteOriginalPath, fileInfo.LastModified)
        End If

        'Delete the file from Dropbox if required
        Select Case Me.ImporterGroup.Settings.PostImportAction
            Case GroupSettings.PostImportActionEnum.DeleteFile
                ' PostImportDone is set only when the main file is deleted; the results for the
                ' extras and the cue file are ignored.
                Dim bOK = Await Me.Helper.DeleteFileAsync(fileInfo.AbsoluteOriginalPath)
                If Not bOK Then
                    Me.ImporterGroup.AddToLog(String.Format(My.Resources.DatabaseResources.FailedToDeleteValueText, fileInfo.AbsoluteOriginalPath))
                Else
                    fileInfo.PostImportDone = True
                End If

                'Do the same for any extra files
                If fileInfo.AdditionalFiles.IsValueCreated Then
                    For Each item In fileInfo.AdditionalFiles.Value
                        Await Me.Helper.DeleteFileAsync(item.AbsoluteOriginalPath)
                    Next
                End If
                'Delete the .cue file from Dropbox if there is one
                If Not String.IsNullOrWhiteSpace(fileInfo.CueFileAbsoluteOriginalPath) Then
                    Await Me.Helper.DeleteFileAsync(fileInfo.CueFileAbsoluteOriginalPath)
                End If
            ' Any other action leaves the Dropbox files in place.
            Case Else
        End Select

        'Delete the local temp file
        Try
            ' Local cleanup runs whatever the post-import action is, and errors are ignored.
            IO.File.Delete(fileInfo.LocalPath)
        Catch ex As Exception

        End Try
        If fileInfo.AdditionalFiles.IsValueCreated Then
            For Each item In fileInfo.AdditionalFiles.Value
                Try
                    IO.File.Delete(item.LocalPath)
                Catch ex As Exception

                End Try
            Next
        End If

        ' Always returns True; a failed Dropbox deletion is reported only through the log.
        Return True
    End Function

    Public Async Function StartupAsync(group As ImporterGroup, database As MyriadDatabase) As Task(Of BooleanResult) Implements IImportSource.StartupAsync
        Me.ImporterGroup = group
        ' Each startup creates a new helper, initialised with the group settings and the subfolder
        ' choice.
        Me.Helper = New DropboxHelper
        Await Me.Helper.InitialiseAsync(Me.ImporterGroup.Settings, $"Myriad Auto Importer", True, "YOUR_DROPBOX_APP_KEY", "YOUR_DROPBOX_APP_SECRET", Me.ImporterGroup.Settings.IncludeSubDirectories)
        Return BooleanResult.TrueResult
    End Function

    Public Async Function ShutdownAsync() As Task Implements IImportSource.ShutdownAsync
        Await Task.CompletedTask
        ' The null-conditional call lets shutdown run even if StartupAsync never set Helper.
        Me.Helper?.Dispose()
    End Function

End Class
