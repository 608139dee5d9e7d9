' Exposes a OneDrive folder as an import source: it lists the files there, downloads them to local
' paths, and cleans up after each import. StartupAsync has to run first, because it stores the
' importer group and creates and initialises the Helper that every other method calls.
' GetNewFilesAsync turns the folder tree into FileInformation items and passes them on through the
' GotNewFilesCompleted event. DownloadFileAsync fills in LocalPath for a file and its additional
' files. DoPostImportAsync records the file, can delete the remote copies, and removes the local
' ones.
Imports GaldeLio.Common6
Imports GaldeLio.MyriadDatabaseCore6.ImporterGroups
Imports GaldeLio.MyriadDatabaseCore6.ImporterGroups.ImporterGroup

Public Class ImportSourceOneDrive
    Implements IImportSource

    ''' <summary>
    ''' Raised exactly once per GetNewFilesAsync call, from its Finally block, so listeners still
    ''' get a list after an early exit or an exception; that list may be empty or partly filled.
    ''' </summary>
    Public Event GotNewFilesCompleted As IImportSource.GotNewFilesCompletedEventHandler Implements IImportSource.GotNewFilesCompleted

    Public Property ImporterGroup As ImporterGroups.ImporterGroup Implements IImportSource.ImporterGroup
    ''' <summary>
    ''' Stays Nothing until StartupAsync runs, and ShutdownAsync disposes it through a
    ''' null-conditional call.
    ''' </summary>
    Public Property Helper As AutoImporterOneDriveHelper

    ''' <summary>
    ''' Nothing needs preparing or releasing around a check, so this and EndSourceCheckAsync only
    ''' await a completed task.
    ''' </summary>
    Public Async Function BeginSourceCheckAsync() As Task Implements IImportSource.BeginSourceCheckAsync
        Await Task.CompletedTask
    End Function

    Public Async Function EndSourceCheckAsync() As Task Implements IImportSource.EndSourceCheckAsync
        Await Task.CompletedTask
    End Function

    Public Async Function GetNewFilesAsync() As Task Implements IImportSource.GetNewFilesAsync
        Dim files As List(Of FileInformation) = New List(Of FileInformation)
        Try
            ' When the token check fails, the method logs it and exits, and the Finally block then
            ' raises the event with an empty list.
            Dim checkToken = Await Helper.CheckTokenAsync
            If Not CommonMethods.IsSuccess(checkToken) Then
                ImporterGroup.AddToLog(String.Format(My.Resources.DatabaseResources.FailedToCheckOnedriveAuthenticationValueText, checkToken.FailOrExceptionMessage))
                Exit Function
            End If
            ' The root folder and the recursion flag come from the group settings, and the result
            ' is a set of folders, each holding its own files.
            Dim start = Await Helper.GetTreeAsync(ImporterGroup.Settings.OneDrivePath, ImporterGroup.Settings.IncludeSubDirectories)
            If start.FailOrExceptionMessage > "" Then
                ImporterGroup.AddToLog(String.Format(My.Resources.DatabaseResources.ErrorQueryingOnedriveValueText, start.FailOrExceptionMessage))
                Exit Function
            End If

            ' Flattens every folder's files into one list, keeping the remote path as
            ' AbsoluteOriginalPath for the later download and delete calls.
            For Each folder In start.Result
                For Each file In folder.Files
                    Dim f = New FileInformation
                    f.Name = file.Name
                    f.AbsoluteOriginalPath = file.Path
                    ' Account name "Studio" and path "/Music/a.mp3" give "(OneDrive: studio):
                    ' /Music/a.mp3".
                    f.SourceFileNotes = String.Format("(OneDrive: {0}): {1}", ImporterGroup.Settings.OneDriveAccountName.ToLower, file.Path)
                    ' A missing modified time makes .Value throw, and the catch below logs it;
                    ' files added before that point are still raised.
                    f.LastModified = file.DriveItem.FileSystemInfo.LastModifiedDateTime.Value.LocalDateTime
                    f.Size = file.DriveItem.Size
                    files.Add(f)
                Next
            Next
        Catch ex As Exception
            ImporterGroup.AddToLog(String.Format(My.Resources.DatabaseResources.ErrorQueryingOnedriveForFilesValueText, ex.Message))
            AppendException2(ex)
        Finally
            RaiseEvent GotNewFilesCompleted(Me, New ImporterNewFilesEventArgs(files))
        End Try
    End Function

    Public Async Function DownloadFileAsync(fileInfo As FileInformation, cancellationToken As Threading.CancellationToken) As Task Implements IImportSource.DownloadFileAsync

        ' When a local copy already exists, the whole method returns, so no additional files are
        ' downloaded either.
        If CheckFileExists(fileInfo.LocalPath) Then Exit Function

        Dim dl = Await Helper.DownloadFileAsync(fileInfo.AbsoluteOriginalPath, ImporterGroup.Progress, cancellationToken)
        If dl.Exception IsNot Nothing Then
            ImporterGroup.AddToLog(String.Format(My.Resources.DatabaseResources.ErrorDownloadingFileValueErrorText, fileInfo.Name, dl.Exception.Message))
        Else
            ' Recorded before the rename, so LocalPath still points at the downloaded file if the
            ' rename below fails.
            fileInfo.LocalPath = dl.Result
            ' (0 / 0) registry and information db files are sometimes capitalised in a ZIP, 
            ' and get capitalised in OneDrive. This causes all sorts of problems.
            Try
                ' Same directory, remote file name: a download "C:\dl\TRACK.DAT" for remote
                ' "/In/Track.dat" becomes "C:\dl\Track.dat".
                Dim newPath = IO.Path.Combine(IO.Path.GetDirectoryName(fileInfo.LocalPath), IO.Path.GetFileName(fileInfo.AbsoluteOriginalPath))
                Try
                    ' Clears the target name so the rename does not collide with a file left from
                    ' an earlier run.
                    If IO.File.Exists(newPath) Then DFSDelete(newPath)
                Catch ex2 As Exception
                    ' Error when file is locked - but if it's locked it will be replaced later in the process...ANyhoo.
                End Try
                My.Computer.FileSystem.RenameFile(fileInfo.LocalPath, IO.Path.GetFileName(fileInfo.AbsoluteOriginalPath))
                ' Reached only when the rename succeeds, so LocalPath always names a file that was
                ' actually written.
                fileInfo.LocalPath = newPath
            Catch ex As Exception
                ' DONT add to log - this may cause version Conflict
            End Try
        End If

        ' Do additional files if present
        If fileInfo.AdditionalFiles.IsValueCreated Then
            ' Each additional file gets the same download-and-rename treatment as the main file,
            ' but no existence check comes first.
            For Each file In fileInfo.AdditionalFiles.Value
                Dim dl2 = Await Helper.DownloadFileAsync(file.AbsoluteOriginalPath, ImporterGroup.Progress, cancellationToken)
                If dl2.Exception IsNot Nothing Then
                    ImporterGroup.AddToLog(String.Format(My.Resources.DatabaseResources.ErrorDownloadingFileValueErrorText, file.Name, dl2.Exception.Message))
                Else
                    file.LocalPath = dl2.Result
                End If
                Try
                    Dim newPath = IO.Path.Combine(IO.Path.GetDirectoryName(file.LocalPath), IO.Path.GetFileName(file.AbsoluteOriginalPath))
                    Try
                        If IO.File.Exists(newPath) Then DFSDelete(newPath)
                    Catch ex2 As Exception
                        ' Error when file is locked - but if it's locked it will be replaced later in the process...Anyhoo.
                    End Try
                    My.Computer.FileSystem.RenameFile(file.LocalPath, IO.Path.GetFileName(file.AbsoluteOriginalPath))
                    file.LocalPath = newPath
                Catch ex As Exception
                    ' DON'T add to log, it may cause version Conflict
                End Try
            Next
        End If
    End Function

    Public Async Function DoPostImportAsync(fileInfo As FileInformation) As Task(Of Boolean) Implements IImportSource.DoPostImportAsync

        ' Update DAL List before post import - or it gets blitzed.
        If ImporterGroup.Settings.DownloadConstraint = GroupSettings.DownloadConstraintEnum.NewOrChanged Then
            ' The key joins the group reference and the remote path with a hyphen, for example
            ' "G1-/Music/a.mp3", stored with the file's modified time.
            ImporterGroup.UpdateDALList(ImporterGroup.Reference & "-" & fileInfo.AbsoluteOriginalPath, fileInfo.LastModified)
        End If

        Select Case ImporterGroup.Settings.PostImportAction

            Case GroupSettings.PostImportActionEnum.DeleteFile
                ' PostImportDone is set only when the main file's deletion succeeds; the results
                ' of deleting the additional and cue files are not checked.
                Dim success = Await Helper.DeleteFileAsync(fileInfo.AbsoluteOriginalPath, False)
                If Not success.Result Then
                    ImporterGroup.AddToLog(String.Format(My.Resources.DatabaseResources.FailedToDeleteValueText, fileInfo.AbsoluteOriginalPath))
                Else
                    fileInfo.PostImportDone = True
                End If
                If fileInfo.AdditionalFiles.IsValueCreated Then
                    For Each file In fileInfo.AdditionalFiles.Value
                        Dim success2 = Await Helper.DeleteFileAsync(file.AbsoluteOriginalPath, False)
                    Next
                End If
                If Not String.IsNullOrWhiteSpace(fileInfo.CueFileAbsoluteOriginalPath) Then
                    Dim cue = Await Helper.DeleteFileAsync(fileInfo.CueFileAbsoluteOriginalPath, False)
                End If

            Case Else
                ' Nuffink else.
        End Select

        ' Local copies are removed whatever the post-import action was, errors are ignored, and
        ' the method returns True in every case.
        Try : IO.File.Delete(fileInfo.LocalPath) : Catch : End Try
        If fileInfo.AdditionalFiles.IsValueCreated Then
            For Each file In fileInfo.AdditionalFiles.Value
                Try : IO.File.Delete(file.LocalPath) : Catch : End Try
            Next
        End If
        Return True
    End Function

    Public Async Function StartupAsync(group As ImporterGroups.ImporterGroup, database As MyriadDatabase) As Task(Of BooleanResult) Implements IImportSource.StartupAsync
        ImporterGroup = group
        Helper = New AutoImporterOneDriveHelper
        ' Must complete before any other member uses Helper.
        Await Helper.InitialiseAsync(ImporterGroup, "Myriad Auto Importer", database)
        Return BooleanResult.TrueResult
    End Function

    Public Async Function ShutdownAsync() As Task Implements IImportSource.ShutdownAsync
        Await Task.CompletedTask
        ' Only the helper holds resources, so disposing it is the only shutdown work.
        Helper?.Dispose()
    End Function
End Class
