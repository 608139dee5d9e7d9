Imports System.Drawing
Imports System.IO
Imports GaldeLio.Common6
Imports GaldeLio.Common6.TextAbstraction
Imports GaldeLio.MyriadDatabaseCore6.News.Database
Imports GaldeLio.MyriadDatabaseCore6.News.Stories
Imports GaldeLio.MyriadNewsDatabaseCore6.Syndication
Imports FluentFTP
Imports Newtonsoft.Json
Imports Story = GaldeLio.MyriadDatabaseCore6.News.Stories.Story

Namespace MyriadNewsDatabaseCore6.Sources

Partial Public Class NewsSource

#Region "Attachments and Files"

    ''' <summary>
    ''' Check an internet location for any new audio entries
    ''' </summary>
    ''' <returns></returns>
    Private Async Function GetAllAudioFilesFromInternetAsync() As Task(Of List(Of RemoteAttachment))
        EnterMethod2(DebugMode.Verbose, "")

        Dim Attachments = New List(Of RemoteAttachment)

        'Make sure the FTP client is available...
        If Not Await EnsureFtpClientAsync() Then
            ExitMethod2(DebugMode.Verbose, "no FTP client")
            Return Attachments
        End If

        'Enumerate all the files and dirs in this folder...
        Dim Files = New List(Of FtpListItem)
        Await EnumFtpAudioFiles(Nothing, Files)

        Dim AudiocartProcessedCount = 0
        For Each FileItem In Files
            'Get an identifier for this audio cart...
            Dim CartReference As String = $"{FileItem.Size}:{FileItem.FullName}"

            ' The key is size plus full remote path, so a file re-uploaded with a different size
            ' is treated as new.
            If Not Configuration.AlreadyProcessedAudio(CartReference) Then
                'Prepare an attachment for it...
                Dim Attachment As New RemoteAttachment
                Attachment.RemoteLocation = Configuration.BasePath & FileItem.FullName
                Attachment.UniqueReference = CartReference
                Attachment.ExternalReference = FileItem.Name
                Attachment.MimeType = MimeTypeFromExtension(Path.GetExtension(FileItem.FullName))
                Attachments.Add(Attachment)
                Progress.MultiLineCaption = $"Downloading audio {Attachment.ExternalReference}"

                ' If cancellation was requested, the attachment is still returned but is neither
                ' downloaded nor processed.
                If Not CheckForNewStoriesCts.IsCancellationRequested Then
                    Await DownloadAudioFileAsync(Attachment)
                    Await ProcessAudioAsync(Attachment)
                End If
            End If
            ' Every listed file is counted, including ones already processed, so progress reaches
            ' 100 at the end of the list.
            AudiocartProcessedCount += 1
            ' VB "/" is floating-point division, so 1 of 3 files gives 33.33 rather than 0.
            ' Files.Count cannot be zero inside the loop.
            Progress.CurrentActionProgress = (AudiocartProcessedCount / Files.Count) * 100
        Next

        ExitMethod2(DebugMode.Verbose, "")
        Return Attachments
    End Function

    Private Async Function GetAllAudioFilesInFolderAsync() As Task(Of List(Of RemoteAttachment))

        Dim Attachments = New List(Of RemoteAttachment)
        Dim ScanDirectories = New List(Of String)

        'Ensure we have a valid path and any directories we must scan before we scan files in this dir...
        Dim SourceFolder As String = Configuration.FullAudioPath
        ScanDirectories = Directory.EnumerateDirectories(SourceFolder, "*").ToList
        ' Iterate backwards so RemoveAt does not shift the next unchecked entry into an index
        ' already passed.
        For counter As Integer = ScanDirectories.Count - 1 To 0 Step -1
            If Not Configuration.AudioConfiguration.CanScanFolder(New DirectoryInfo(ScanDirectories(counter)).Name) Then
                ScanDirectories.RemoveAt(counter)
            End If
        Next


        Dim AllFiles = New List(Of String)
        For Each Directory In ScanDirectories
            ' This throws out of the method to the caller, whereas the file loop below just stops
            ' and returns what it has.
            CheckForNewStoriesCts.Token.ThrowIfCancellationRequested()
            Try
                Progress.MultiLineCaption = $"Scanning {New DirectoryInfo(Directory).Name} for Audio..."
                ' Subfolders only yield files matching the prefix and suffix, one level deep; the
                ' extension check happens later.
                AllFiles.AddRange(System.IO.Directory.EnumerateFiles(Directory, Configuration.AudioConfiguration.ModAudioFilename.Prefix & "*" & Configuration.AudioConfiguration.ModAudioFilename.Suffix))
            Catch ex As Exception
                AddToLog($"Error scanning directory {Directory}: {ex.Message}")
            End Try
        Next

        Progress.MultiLineCaption = "Scanning for Audio..."
        'Add any files in this dir...
        AllFiles.AddRange(System.IO.Directory.EnumerateFiles(SourceFolder, "*"))

        Dim AudiocartProcessedCount = 0

        For Each FullFilename In AllFiles

            If CheckForNewStoriesCts.Token.IsCancellationRequested Then Exit For

            Dim MediaFile As New FileInfo(FullFilename)
            'Is this a supported audio file?
            If Configuration.AudioConfiguration.IsAllowedAudioExtension(MediaFile.Extension) Then

                'Get an identifier for this audio cart...
                Dim CartReference As String = $"{MediaFile.Length}:{MediaFile.Name}"

                ' The key uses the file name, not the folder, so equal names and sizes in
                ' different scanned folders share one key.
                If Not Configuration.AlreadyProcessedAudio(CartReference) Then
                    'Prepare an attachment for it...
                    Progress.MultiLineCaption = $"Checking {Path.GetFileName(FullFilename)}..."

                    Dim Attachment As New RemoteAttachment
                    Attachment.RemoteLocation = FullFilename
                    Attachment.LocalTempLocation = GetTempFilename(MediaFile.Extension) 'LOCAL temp file we use for logging the stream
                    Attachment.UniqueReference = CartReference
                    Attachment.ExternalReference = MediaFile.Name
                    Await DownloadAudioFileAsync(Attachment)
                    Await ProcessAudioAsync(Attachment)
                    Attachments.Add(Attachment)
                End If
            End If

            AudiocartProcessedCount += 1
            Progress.CurrentActionProgress = AudiocartProcessedCount / AllFiles.Count * 100
        Next

        Return Attachments

    End Function

    ''' <summary>
    ''' Check for any audio files to import and add.
    ''' </summary>
    ''' <returns></returns>
    Private Async Function GetNewAudioFilesAsync() As Task
        EnterMethod2(DebugMode.Verbose, "")

        If Configuration.AudioConfigurationType <> NewsSourceAudioBase.AudioSourceTypeEnum.AudioFiles OrElse Configuration.AudioConfiguration Is Nothing Then
            ExitMethod2(DebugMode.Verbose, "Audio Configuration is null or not set to AudioFiles")
            Exit Function
        End If
        If Not Configuration.AudioConfiguration.ImportAudioFilenameExtensions.Any Then
            ExitMethod2(DebugMode.Verbose, "No audio file extensions in Configuration")
            Exit Function
        End If

        'Get the list of audio files either from FTP or local folder...
        'NOTE: We get these whether or not we are importing text as the audio files are also used to mix into the playlist.
        Select Case Configuration.TextConfigurationType
            Case NewsSourceTextBase.TextSourceTypeEnum.AudioFtp
                Await GetAllAudioFilesFromInternetAsync()
            Case NewsSourceTextBase.TextSourceTypeEnum.AudioFolder
                Await GetAllAudioFilesInFolderAsync()
            Case NewsSourceTextBase.TextSourceTypeEnum.Folder
                Await GetAllAudioFilesInFolderAsync()
            Case NewsSourceTextBase.TextSourceTypeEnum.Ftp
                Await GetAllAudioFilesFromInternetAsync()
            Case Else
                'NO ATTACHMENTS
        End Select
    End Function

    Private Async Function AddImageToStoryAsync(imagefile As String, story As Story) As Task

        ' Disabled images, no story or a missing file all return silently without logging.
        If Not NewsDatabase.DatabaseSettings.AllowImages OrElse story Is Nothing OrElse Not File.Exists(imagefile) Then Exit Function

        Try
            Dim DbSettings As NewsDatabaseSettings = NewsDatabase.DatabaseSettings

            'Imagefile is a temp file that must be deleted after we use it...
            Dim FinalName As String = GetTempFilename(".png") 'Temp filename
            Dim ScaleFactor As Double = 1
            ' Both temp files are registered before use so they are cleaned up even if loading or
            ' scaling throws.
            _TempFiles.Add(imagefile)
            _TempFiles.Add(FinalName)

            Using Source As Image = Image.FromFile(imagefile)
                'Did we exceed the image limits?
                If DbSettings.RestrictImageSize AndAlso ((Source.Width > DbSettings.MaxImageWidth) = True Or (Source.Height > DbSettings.MaxImageHeight) = True) Then
                    'Figure our scale factor...
                    ScaleFactor = Math.Min(DbSettings.MaxImageWidth / Source.Width, DbSettings.MaxImageHeight / Source.Height)
                End If

                ' ScaleFactor is below 1 only when a limit is exceeded; the smaller ratio keeps
                ' the aspect. E.g. 2000x1000 with limits 800x600 gives min(0.4, 0.6) = 0.4, so
                ' 800x400.
                If ScaleFactor <> 1 Then
                    Using Scaled As Image = NewsDbCoreShared.ScaleImage(Source, ScaleFactor)
                        Scaled?.Save(FinalName, Imaging.ImageFormat.Png)
                    End Using
                Else
                    ' Unscaled images are still re-saved, so the attachment is always PNG.
                    Source.Save(FinalName, Imaging.ImageFormat.Png)
                End If
            End Using

            Await NewsDatabase.AddStoryImageAttachmentAsync(story.Reference, FinalName, File.ReadAllBytes(FinalName))
        Catch ex As Exception
            ' The story is known to be non-null here, and its title is cut to 100 characters for
            ' the log.
            AddToLog($"Failed to add attachment '{New FileInfo(imagefile).Name}' to News Story '{StringLeft(story.Title, 100)}...': {ex.Message}")
        End Try

    End Function

#End Region

End Class
End Namespace
