''' <summary>
''' ImportSourceFiles: A source which checks the given folder(s) for files.
''' </summary>
Public Class ImportSourceFiles
    Implements IImportSource

    ''' <summary>
    ''' Event which is fired when checking for new files is completed.
    ''' </summary>
    Public Event GotNewFilesCompleted As IImportSource.GotNewFilesCompletedEventHandler Implements IImportSource.GotNewFilesCompleted

    ''' <summary>
    ''' Set only by StartupAsync; GetNewFilesAsync and DoPostImportAsync read settings, status and
    ''' the log through it, so StartupAsync has to run before either of them.
    ''' </summary>
    Property ImporterGroup As ImporterGroups.ImporterGroup Implements IImportSource.ImporterGroup

    ''' <summary>
    ''' This hook, ShutdownAsync and BeginSourceCheckAsync have empty bodies with no Await, so each
    ''' returned task is already complete.
    ''' </summary>
    Public Async Function EndSourceCheckAsync() As Task Implements IImportSource.EndSourceCheckAsync

    End Function

    Public Async Function GetNewFilesAsync() As Task Implements IImportSource.GetNewFilesAsync
        Dim fileInfo As ImporterGroups.ImporterGroup.FileInformation
        Dim newFileInfos As List(Of ImporterGroups.ImporterGroup.FileInformation)

        ' The list is created before the Try so the Finally block can always raise the event with
        ' it, even when it is still empty.
        newFileInfos = New List(Of ImporterGroups.ImporterGroup.FileInformation)
        Try
            Dim settings As ImporterGroups.GroupSettings = Me.ImporterGroup.Settings
            Dim folderPath As String = settings.FileSourcePath
            Call ___BRDebug.Append(String.Format("Check Folder exists {0}", folderPath))
            ' On either failure result the status is set and the method exits early, but the
            ' Finally block still raises GotNewFilesCompleted with an empty list. Only the
            ' missing-folder case writes to the group log.
            Select Case ___BRGeneral.CheckDirectoryIsValid(folderPath, True)
                Case ___BRGeneral.CheckDirectoryResultsEnum.InvalidPath
                    Me.ImporterGroup.Status = ImporterGroups.ImporterGroup.StatusEnum.SourceIsInvalid
                    Call ___BRDebug.ExitMethod2(DebugMode.Verbose, "folder doesn't exist")
                    Exit Function
                Case ___BRGeneral.CheckDirectoryResultsEnum.ValidButMissing
                    Me.ImporterGroup.Status = ImporterGroups.ImporterGroup.StatusEnum.SourceIsUnavailable
                    Call Me.ImporterGroup.AddToLog(
              String.Format(My.Resources.DatabaseResources.CouldntFindPathValueToCheckForNewFilesText, folderPath))
                    Call ___BRDebug.ExitMethod2(DebugMode.Verbose, "folder is valid but missing")
                    Exit Function
            End Select
            Dim fileSearchPattern As String
            ' A specific filename is used as the search pattern exactly as given. Any other
            ' selection type appends ".*", so a pattern of "news*" searches for "news*.*".
            Select Case settings.SourceFileSelectionType
                Case ImporterGroups.GroupSettings.SourceFileSelectionTypeEnum.SpecificFileOnly
                    fileSearchPattern = settings.SpecificSourceFilename
                Case Else
                    fileSearchPattern = settings.GetSourceFilenamePattern & ".*"
            End Select
            Try
                Dim pathInfos As List(Of String)
                ' GetFiles returns paths built from folderPath, and these become
                ' AbsoluteOriginalPath. IncludeSubDirectories widens the search to the whole
                ' folder tree.
                pathInfos = IO.Directory.GetFiles(folderPath, fileSearchPattern, If(settings.IncludeSubDirectories, IO.SearchOption.AllDirectories, IO.SearchOption.TopDirectoryOnly)).ToList

                ' Only the NewOrChanged branch records LastModified, converting the UTC write time
                ' to local time. The other branch leaves LastModified unset, and both branches
                ' record the size and use the full path as the notes.
                If settings.DownloadConstraint = ImporterGroups.GroupSettings.DownloadConstraintEnum.NewOrChanged Then
                    For Each filepath In pathInfos
                        Dim fi As New System.IO.FileInfo(filepath)
                        Dim lastModified As DateTime = fi.LastWriteTimeUtc
                        fileInfo = New ImporterGroups.ImporterGroup.FileInformation() With {
                 .AbsoluteOriginalPath = filepath,
                                  .Name = System.IO.Path.GetFileName(filepath),
                                  .LastModified = lastModified.ToLocalTime
                      }
                        '' addnote filepath
                        fileInfo.SourceFileNotes = filepath
                        ' FileInfo.Length throws if the file disappeared after it was listed. The
                        ' inner Catch then ends the loop, and the files gathered so far are still
                        ' reported.
                        fileInfo.Size = fi.Length
                        newFileInfos.Add(fileInfo)
                    Next
                Else
                    For Each filepath In pathInfos
                        Dim fi As New System.IO.FileInfo(filepath)

                        fileInfo = New ImporterGroups.ImporterGroup.FileInformation() With {
                 .AbsoluteOriginalPath = filepath,
                                  .Name = System.IO.Path.GetFileName(filepath)
                      }
                        '' addnote filepath
                        fileInfo.SourceFileNotes = filepath
                        fileInfo.Size = fi.Length
                        newFileInfos.Add(fileInfo)
                    Next
                End If
            Catch ex As Exception
                Call ___BRDebug.AppendException2(ex)
                ' The text returned by AddToLog is also passed on as the debug exit message, so
                ' one string goes to both places.
                Call ___BRDebug.ExitMethod2(DebugMode.Verbose, Me.ImporterGroup.AddToLog($"Checking for files in '{folderPath}' failed with the error '{ex.Message}'"))
            End Try
        Catch ex As Exception
            ' error checking for new files - but dont raise event - that will stop future checks and errors can ocurr ( log to board? )
        Finally
            ' Raised in Finally, so listeners always get a result after a check: an empty list on
            ' early exit, or a partial list after an error swallowed by either Catch.
            RaiseEvent GotNewFilesCompleted(Me, New ImporterNewFilesEventArgs(newFileInfos))
        End Try
    End Function

    ''' <summary>
    ''' No copy is made. Setting LocalPath to the original path means the file is imported in place,
    ''' and the cancellation token is not used.
    ''' </summary>
    Public Async Function DownloadFileAsync(fileInfo As ImporterGroups.ImporterGroup.FileInformation, cancellationToken As Threading.CancellationToken) As System.Threading.Tasks.Task Implements IImportSource.DownloadFileAsync
        '' nothing to do here - just assign the local path to original
        fileInfo.LocalPath = fileInfo.AbsoluteOriginalPath
    End Function

    ''' <summary>
    ''' Returns True whenever the Select finishes, even when the delete or attribute change failed.
    ''' Callers see such a failure only through PostImportDone staying False and the log entry. Any
    ''' other PostImportAction value does nothing. Exceptions thrown outside the inner Try blocks,
    ''' such as from the GetFiles call at the sibling cleanup, reach the caller because the outer
    ''' Try has no Catch.
    ''' </summary>
    Public Async Function DoPostImportAsync(fileInfo As ImporterGroups.ImporterGroup.FileInformation) As Task(Of Boolean) Implements IImportSource.DoPostImportAsync
        Try
            Select Case Me.ImporterGroup.Settings.PostImportAction
                Case ImporterGroups.GroupSettings.PostImportActionEnum.DeleteFile
                    ' Declared here so that the Catch below can reuse ex as its exception
                    ' variable.
                    Dim ex As Exception, sErrorMessage As String
                    Try
                        Call GeneralEx.DFSDelete(fileInfo.AbsoluteOriginalPath)
                        ' Set only after the delete returned without throwing, and it gates the
                        ' sibling cleanup below.
                        fileInfo.PostImportDone = True
                        Call Me.ImporterGroup.AddToLog(String.Format(My.Resources.DatabaseResources.SuccessfullyDeletedValueText, fileInfo.AbsoluteOriginalPath))
                    Catch ex
                        sErrorMessage = ___BRDebug.ReportError(String.Format(My.Resources.DatabaseResources.DeletingSourceFileValueText, fileInfo.AbsoluteOriginalPath), ex)
                        Call Me.ImporterGroup.AddToLog(sErrorMessage)
                    End Try
                    ' Every other file in the same folder sharing the base name is deleted, e.g.
                    ' show.mp3 also removes show.txt. This runs only when the main delete succeeded,
                    ' files the group imports too are kept, and each failure is ignored.
                    If fileInfo.PostImportDone Then
                        For Each sFile As String In IO.Directory.GetFiles(
                          IO.Path.GetDirectoryName(fileInfo.AbsoluteOriginalPath),
                          IO.Path.GetFileNameWithoutExtension(fileInfo.AbsoluteOriginalPath) &
                            ".*")
                            ' A throwaway FileInformation holding only the path is enough for the
                            ' group's filter. A sibling the group would import itself is left for
                            ' its own import.
                            If Me.ImporterGroup.CheckImportAllowed(New ImporterGroups.ImporterGroup.FileInformation With {.AbsoluteOriginalPath = sFile}) Then Continue For
                            Try
                                Call GeneralEx.DFSDelete(sFile)
                            Catch ex1 As Exception
                                ' ignore for now?
                            End Try

                        Next
                    End If
                    Dim cueSourceFilePath As String
                    ' For D:\in\show.mp3 this gives D:\in\show.cue. The check sits outside the
                    ' PostImportDone test, so the cue file is removed even when the main delete
                    ' failed, and even when the sibling loop kept it as importable.
                    cueSourceFilePath = System.IO.Path.ChangeExtension(fileInfo.AbsoluteOriginalPath, "cue")
                    If ___BRGeneral.CheckFileExists(cueSourceFilePath) = True Then
                        Try
                            Call GeneralEx.DFSDelete(cueSourceFilePath)
                        Catch ex1 As Exception
                            ' ignore for now?
                        End Try
                    End If
                Case ImporterGroups.GroupSettings.PostImportActionEnum.ClearArchiveFlag
                    Try
                        Dim attributes As IO.FileAttributes
                        attributes = IO.File.GetAttributes(fileInfo.AbsoluteOriginalPath)
                        ' Only the Archive bit is cleared and the other attributes are kept.
                        ' ReadOnly|Archive (1|32 = 33) becomes ReadOnly (1).
                        attributes = attributes And Not IO.FileAttributes.Archive
                        IO.File.SetAttributes(fileInfo.AbsoluteOriginalPath, attributes)
                        Call Me.ImporterGroup.AddToLog(
                 String.Format(My.Resources.DatabaseResources.ClearedArchiveFlagFromFileValueText,
                               fileInfo.AbsoluteOriginalPath))
                        ' Reached only if SetAttributes and the log call both succeeded, so a
                        ' failure leaves PostImportDone False.
                        fileInfo.PostImportDone = True
                    Catch ex As Exception
                        Dim sErrorMessage As String = ___BRDebug.ReportError(
                         String.Format(My.Resources.DatabaseResources.ClearingArchiveFlagFromSourceFileValueText, fileInfo.AbsoluteOriginalPath), ex)
                        Call Me.ImporterGroup.AddToLog(sErrorMessage)
                    End Try
            End Select
            Return True
        Finally

        End Try
    End Function

    Public Async Function StartupAsync(group As MyriadDatabaseCore6.ImporterGroups.ImporterGroup, database As MyriadDatabase) As Task(Of Common6.BooleanResult) Implements IImportSource.StartupAsync

        ' The database argument is not used. Startup always reports success once the group is
        ' stored.
        Me.ImporterGroup = group

        Return Common6.BooleanResult.TrueResult

    End Function

    Public Async Function ShutdownAsync() As System.Threading.Tasks.Task Implements IImportSource.ShutdownAsync

    End Function

    Public Async Function BeginSourceCheckAsync() As Task Implements IImportSource.BeginSourceCheckAsync
        '' does nothing
    End Function

End Class
