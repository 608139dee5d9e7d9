Imports GaldeLio.Common6
Imports GaldeLio.MyriadDatabaseCore6.ImporterGroups

''' <summary>
''' Import source that lists a folder on an FTP server, downloads each file under its original name
''' in the temp folder, and can delete the originals after import.
''' </summary>
Public Class ImportSourceFtp
    Implements IImportSource

    Public Event GotNewFilesCompleted(sender As Object, e As ImporterNewFilesEventArgs) Implements IImportSource.GotNewFilesCompleted
    Public Property ImporterGroup As ImporterGroup Implements IImportSource.ImporterGroup

    Private _Helper As FtpHelper
    Private _FolderPath As String

    Public Async Function StartupAsync(group As ImporterGroup, database As MyriadDatabase) As Task(Of BooleanResult) Implements IImportSource.StartupAsync
        Me.ImporterGroup = group
        Try
            With group.Settings
                Dim sourceUri As New Uri(.FtpSourcePath)
                _FolderPath = If(sourceUri.AbsolutePath > "", Uri.UnescapeDataString(sourceUri.AbsolutePath), "/")
                Dim host As String = $"{sourceUri.Scheme}://{sourceUri.Host}:{If(.FtpPort > 0, .FtpPort, 21)}"
                If .RequiresCredentials Then
                    _Helper = New FtpHelper(host, .FtpPassiveMode, .Username, .Password)
                Else
                    _Helper = New FtpHelper(host, .FtpPassiveMode)
                End If
            End With
        Catch ex As Exception
            Return New BooleanResult(ex)
        End Try
        Await Task.CompletedTask
        Return BooleanResult.TrueResult
    End Function

    Public Async Function ShutdownAsync() As Task Implements IImportSource.ShutdownAsync
        Await Task.CompletedTask
        _Helper?.Dispose()
        _Helper = Nothing
    End Function

    Public Async Function BeginSourceCheckAsync() As Task Implements IImportSource.BeginSourceCheckAsync
        Await Task.CompletedTask
    End Function

    Public Async Function EndSourceCheckAsync() As Task Implements IImportSource.EndSourceCheckAsync
        Await Task.CompletedTask
    End Function

    ''' <summary>
    ''' Lists the files (not folders) in the source folder. The event is always raised once, with
    ''' whatever was found before any error.
    ''' </summary>
    Public Async Function GetNewFilesAsync() As Task Implements IImportSource.GetNewFilesAsync
        Dim fileList As New List(Of ImporterGroup.FileInformation)
        Try
            Dim listing = Await _Helper.GetListingAsync(_FolderPath)
            If listing.Result Is Nothing Then
                Me.ImporterGroup.AddToLog($"Checking for files in '{Me.ImporterGroup.Settings.FtpSourcePath}' failed with the error '{listing.FailOrExceptionMessage}'")
            Else
                For Each entry In listing.Result
                    If entry.Type = FluentFTP.FtpObjectType.File Then
                        fileList.Add(New ImporterGroup.FileInformation With {
                            .Name = entry.Name,
                            .AbsoluteOriginalPath = entry.FullName,
                            .SourceFileNotes = $"(FTP: {Me.ImporterGroup.Settings.FtpSourcePath}): {entry.FullName}",
                            .LastModified = entry.Modified,
                            .Size = entry.Size})
                    End If
                Next
            End If
        Catch ex As Exception
            Me.ImporterGroup.AddToLog($"Checking for files in '{Me.ImporterGroup.Settings.FtpSourcePath}' failed with the error '{ex.Message}'")
            ___BRDebug.AppendException2(ex)
        Finally
            RaiseEvent GotNewFilesCompleted(Me, New ImporterNewFilesEventArgs(fileList))
        End Try
    End Function

    Public Async Function DownloadFileAsync(fileInfo As ImporterGroup.FileInformation, cancellationToken As Threading.CancellationToken) As Task Implements IImportSource.DownloadFileAsync
        fileInfo.LocalPath = IO.Path.Combine(IO.Path.GetTempPath(), Me.ImporterGroup.Reference.ToString & "###" & IO.Path.GetFileName(fileInfo.AbsoluteOriginalPath))
        Dim result = Await _Helper.DownloadFtpFileAsync(fileInfo.AbsoluteOriginalPath, fileInfo.LocalPath, Me.ImporterGroup.Progress)
        If Not result.Result Then Throw New IO.IOException(result.FailOrExceptionMessage)
        If fileInfo.AdditionalFiles.IsValueCreated Then
            For Each item In fileInfo.AdditionalFiles.Value
                item.LocalPath = IO.Path.Combine(IO.Path.GetTempPath(), Me.ImporterGroup.Reference.ToString & "###" & IO.Path.GetFileName(item.AbsoluteOriginalPath))
                Await _Helper.DownloadFtpFileAsync(item.AbsoluteOriginalPath, item.LocalPath, Me.ImporterGroup.Progress)
            Next
        End If
    End Function

    ''' <summary>
    ''' Records the download, deletes the original from the server when the group asks for it, and
    ''' removes the local copies.
    ''' </summary>
    Public Async Function DoPostImportAsync(fileInfo As ImporterGroup.FileInformation) As Task(Of Boolean) Implements IImportSource.DoPostImportAsync
        If Me.ImporterGroup.Settings.DownloadConstraint = GroupSettings.DownloadConstraintEnum.NewOrChanged Then
            Me.ImporterGroup.UpdateDALList(Me.ImporterGroup.Reference & "-" & fileInfo.AbsoluteOriginalPath, fileInfo.LastModified)
        End If

        If Me.ImporterGroup.Settings.PostImportAction = GroupSettings.PostImportActionEnum.DeleteFile Then
            Dim deleted = Await _Helper.DeleteFileAsync(fileInfo.AbsoluteOriginalPath)
            If deleted.Result Then
                fileInfo.PostImportDone = True
                Me.ImporterGroup.AddToLog(String.Format(My.Resources.DatabaseResources.SuccessfullyDeletedValueText, fileInfo.AbsoluteOriginalPath))
            Else
                Me.ImporterGroup.AddToLog(String.Format(My.Resources.DatabaseResources.FailedToDeleteValueText, fileInfo.AbsoluteOriginalPath))
            End If
            If fileInfo.AdditionalFiles.IsValueCreated Then
                For Each item In fileInfo.AdditionalFiles.Value
                    Await _Helper.DeleteFileAsync(item.AbsoluteOriginalPath)
                Next
            End If
        Else
            fileInfo.PostImportDone = True
        End If

        Try
            IO.File.Delete(fileInfo.LocalPath)
            If fileInfo.AdditionalFiles.IsValueCreated Then
                For Each item In fileInfo.AdditionalFiles.Value
                    IO.File.Delete(item.LocalPath)
                Next
            End If
        Catch ex As Exception
        End Try
        Return True
    End Function

End Class
