Imports System.IO
Imports System.Threading
Imports FluentFTP

Namespace MyriadNewsDatabaseCore6.Sources

''' <summary>
''' Stories kept as files: in a local or network folder (Folder) or at an FTP location (Ftp). Each
''' story file is one story; the folder's subfolders are scanned too when CanScanFolder lets them.
''' </summary>
Public Class TextSourceFiles
    Inherits NewsSourceTextBase

    ''' <summary>
    ''' A story is known by its size and file name, so a file written again with other text is a
    ''' new story. Files larger than MaximumStorySize are left alone.
    ''' </summary>
    Friend Overrides Async Function GetNewStoriesAsync(source As NewsSource, cancellationToken As CancellationToken) As Task(Of List(Of NewStoryInfo))
        Me.Source = source
        _cancellationToken = cancellationToken
        If source.Configuration.RequiresFtp Then
            Return Await GetNewStoriesFromFtpAsync(source, cancellationToken)
        End If

        Dim stories As New List(Of NewStoryInfo)
        Dim sourceFolder As String = source.Configuration.FullTextPath
        If String.IsNullOrWhiteSpace(sourceFolder) OrElse Not Directory.Exists(sourceFolder) Then
            source.AddToLog($"The story folder '{sourceFolder}' was not found")
            Return stories
        End If

        Dim pattern As String = ModStoryFileFilename.Prefix & "*" & ModStoryFileFilename.Suffix
        Dim allFiles As New List(Of String)
        For Each folder In Directory.EnumerateDirectories(sourceFolder, "*")
            cancellationToken.ThrowIfCancellationRequested()
            If Not CanScanFolder(New DirectoryInfo(folder).Name) Then Continue For
            Try
                allFiles.AddRange(Directory.EnumerateFiles(folder, pattern))
            Catch ex As Exception
                source.AddToLog($"Error scanning directory {folder}: {ex.Message}")
            End Try
        Next
        allFiles.AddRange(Directory.EnumerateFiles(sourceFolder, pattern))

        For Each fullFilename In allFiles
            If cancellationToken.IsCancellationRequested Then Exit For
            Dim storyFile As New FileInfo(fullFilename)
            If MaximumStorySize > 0 AndAlso storyFile.Length > MaximumStorySize Then Continue For

            Dim info As New NewStoryInfo With {
                .Type = NewStoryInfo.NewStoryTypeEnum.StoryText,
                .SourceItem = fullFilename,
                .ExternalReference = storyFile.Name,
                .UniqueReference = $"{storyFile.Length}:{storyFile.Name}"}
            If Not source.Configuration.AlreadyProcessedStory(info.UniqueReference) Then
                Try
                    info.StoryText = Await Task.Run(Function() File.ReadAllText(fullFilename), cancellationToken)
                Catch ex As Exception
                    info.ExceptionObject = ex
                End Try
            End If
            stories.Add(info)
        Next

        Return stories
    End Function

    ''' <summary>
    ''' The story files at the FTP location are handed on as links (the full address of each
    ''' file); the source downloads the ones it hasn't imported yet.
    ''' </summary>
    Private Async Function GetNewStoriesFromFtpAsync(source As NewsSource, cancellationToken As CancellationToken) As Task(Of List(Of NewStoryInfo))
        Dim stories As New List(Of NewStoryInfo)
        Dim client = source.FtpClient
        Dim remoteFolder As String = If(New Uri(source.Configuration.FullTextPath).AbsolutePath, "/")

        For Each item In Await client.GetListing(remoteFolder, FtpListOption.Recursive, cancellationToken)
            If cancellationToken.IsCancellationRequested Then Exit For
            If item.Type <> FtpObjectType.File Then Continue For
            If MaximumStorySize > 0 AndAlso item.Size > MaximumStorySize Then Continue For
            If Not ModStoryFileFilename.MatchesField(item.Name) Then Continue For
            ' Files in subfolders are taken only from the folders CanScanFolder lets through.
            Dim parent As String = Path.GetDirectoryName(item.FullName).Replace("\"c, "/"c).TrimEnd("/"c)
            If Not parent.Equals(remoteFolder.TrimEnd("/"c), StringComparison.InvariantCultureIgnoreCase) AndAlso Not CanScanFolder(Path.GetFileName(parent)) Then Continue For

            stories.Add(New NewStoryInfo With {
                .Type = NewStoryInfo.NewStoryTypeEnum.StoryLink,
                .SourceItem = client.Host & item.FullName,
                .ExternalReference = item.Name,
                .UniqueReference = $"{item.Size}:{item.FullName}"})
        Next

        Return stories
    End Function

    ''' <summary>
    ''' Deletes a story file once imported, when the source's settings ask for it.
    ''' </summary>
    Friend Overrides Async Function DeleteSourceItemAsync(path As String) As Task
        Try
            If Source IsNot Nothing AndAlso Source.Configuration.RequiresFtp Then
                Await Source.FtpClient.DeleteFile(path.Replace(Source.FtpClient.Host, ""), _cancellationToken)
            ElseIf File.Exists(path) Then
                File.Delete(path)
            End If
        Catch ex As Exception
            Source?.AddToLog($"Failed to delete '{path}' after import: {ex.Message}")
        End Try
    End Function

End Class

End Namespace
