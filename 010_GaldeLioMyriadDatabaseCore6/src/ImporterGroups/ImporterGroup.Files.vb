' How an importer group chooses its files (new ones, named as its settings say), reads the media
' id from a file's name, and deals with a file it can't import.
Imports System.IO
Imports GaldeLio.Common6
Imports GaldeLio.MyriadDatabaseCore6.Notifications

Namespace ImporterGroups

    Partial Public Class ImporterGroup

        ''' <summary>
        ''' The files not yet downloaded at their current modification time; every file when the
        ''' group downloads everything.
        ''' </summary>
        Private Function FilterNewFiles(fileList As IEnumerable(Of FileInformation)) As IEnumerable(Of FileInformation)
            If fileList Is Nothing Then Return New List(Of FileInformation)
            If Settings Is Nothing OrElse Settings.DownloadConstraint = GroupSettings.DownloadConstraintEnum.Everything Then Return fileList.ToList
            Return fileList.Where(Function(f) Not FileIsInDALAndUpToDate(f.AbsoluteOriginalPath, f.LastModified) AndAlso Not FileIsInDALAndUpToDate(Reference & "-" & f.AbsoluteOriginalPath, f.LastModified)).ToList
        End Function

        ''' <summary>
        ''' True when the file is one the group imports: the specific file it names, or a file with
        ''' one of its extensions, its prefix and its suffix.
        ''' </summary>
        Friend Function CheckImportAllowed(file As FileInformation) As Boolean
            If file Is Nothing OrElse Settings Is Nothing Then Return False
            Dim fileName As String = If(file.Name, Path.GetFileName(file.AbsoluteOriginalPath))
            If String.IsNullOrWhiteSpace(fileName) Then Return False
            With Settings
                If .SourceFileSelectionType = GroupSettings.SourceFileSelectionTypeEnum.SpecificFileOnly Then
                    Return String.Equals(fileName, .SpecificSourceFilename, StringComparison.OrdinalIgnoreCase)
                End If
                Dim extensions = If(.SourceFilenameExtensions, "").Split(","c).Select(Function(e) e.Trim.TrimStart("."c)).Where(Function(e) e > "").ToList
                Dim extension As String = Path.GetExtension(fileName).TrimStart("."c)
                If extensions.Count > 0 AndAlso Not extensions.Any(Function(e) e = "*" OrElse String.Equals(e, extension, StringComparison.OrdinalIgnoreCase)) Then Return False
                Dim title As String = Path.GetFileNameWithoutExtension(fileName)
                If .SourceFilenamePrefix > "" AndAlso Not title.StartsWith(.SourceFilenamePrefix, StringComparison.OrdinalIgnoreCase) Then Return False
                If .SourceFilenameSuffix > "" AndAlso Not title.EndsWith(.SourceFilenameSuffix, StringComparison.OrdinalIgnoreCase) Then Return False
            End With
            Return True
        End Function

        ''' <summary>
        ''' The media id a file's name carries, as the settings place it: after the skipped
        ''' characters (or the prefix) at the start, or before the suffix at the end; non-digits
        ''' dropped when asked, and the offset added. -1, logged, when the name holds no id.
        ''' </summary>
        Private Function ResolveMediaIdFromFilename(fileName As String) As Integer
            Dim title As String = Path.GetFileNameWithoutExtension(If(fileName, ""))
            With Settings
                Dim digits As String
                If .ParseMediaIdFromEnd Then
                    If .SourceFilenameSuffix > "" AndAlso title.EndsWith(.SourceFilenameSuffix, StringComparison.OrdinalIgnoreCase) Then title = title.Substring(0, title.Length - .SourceFilenameSuffix.Length)
                    If .UseSkipFilenameChars AndAlso .SkipFilenameChars > 0 Then
                        Dim pad As Integer = Math.Max(.SkipFilenameChars - If(.SourceFilenamePrefix, "").Length, 0)
                        title = title.Substring(0, Math.Max(title.Length - pad, 0))
                    End If
                    digits = New String(title.Reverse.TakeWhile(Function(c) Char.IsDigit(c) OrElse (.StripNonNumericChars AndAlso Not Char.IsWhiteSpace(c) AndAlso c <> "*"c)).Reverse.ToArray)
                Else
                    Dim skip As Integer = If(.UseSkipFilenameChars AndAlso .SkipFilenameChars > 0, .SkipFilenameChars, If(.SourceFilenamePrefix, "").Length)
                    title = If(skip < title.Length, title.Substring(skip), "")
                    digits = New String(title.TakeWhile(Function(c) Char.IsDigit(c) OrElse (.StripNonNumericChars AndAlso Not Char.IsWhiteSpace(c))).ToArray)
                End If
                If .StripNonNumericChars Then digits = New String(digits.Where(Function(c) Char.IsDigit(c)).ToArray)
                Dim mediaId As Integer
                If Not Integer.TryParse(digits, mediaId) OrElse mediaId <= 0 Then
                    AddToLog(String.Format(My.Resources.ImporterGroupResources.CouldntFindValidMediaIdAtStartFilename0Text, fileName))
                    Return -1
                End If
                If .UseOffsetMediaId Then mediaId += .OffsetMediaId
                Return mediaId
            End With
        End Function

        ''' <summary>
        ''' True when another program holds the file open.
        ''' </summary>
        Private Shared Function IsFileLocked(fileName As String) As Boolean
            If String.IsNullOrWhiteSpace(fileName) OrElse Not File.Exists(fileName) Then Return False
            Try
                Using stream As New FileStream(fileName, FileMode.Open, FileAccess.ReadWrite, FileShare.None)
                End Using
                Return False
            Catch ex As IOException
                Return True
            Catch ex As UnauthorizedAccessException
                Return True
            End Try
        End Function

        ''' <summary>
        ''' Moves a file that failed to import into the Failed folder beside it, replacing one of
        ''' the same name there.
        ''' </summary>
        Private Sub MoveFileToFailed(fileName As String)
            Try
                If String.IsNullOrWhiteSpace(fileName) OrElse Not File.Exists(fileName) Then Return
                Dim failedFolder As String = Path.Combine(Path.GetDirectoryName(fileName), "Failed")
                Directory.CreateDirectory(failedFolder)
                Dim destination As String = Path.Combine(failedFolder, Path.GetFileName(fileName))
                If File.Exists(destination) Then File.Delete(destination)
                File.Move(fileName, destination)
            Catch ex As Exception
                AddToLog(ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Notifies the group's subscribers of an import's outcome.
        ''' </summary>
        Private Sub SendNotification(notificationType As NotificationTypeEnum, fileName As String, mediaId As Integer, message As String)
            Dim manager = _MyriadDatabase?.NotificationManager
            If manager Is Nothing Then Return
            Dim params As NotificationParams = Manager.GetNotificationParams(notificationType, GroupName, Path.GetFileName(If(fileName, "")), mediaId.ToInvariantString, message)
            manager.TriggerNotificationAsync(notificationType, Reference.ToInvariantString, params)
        End Sub

        ''' <summary>
        ''' The group's description for the events it tracks.
        ''' </summary>
        Private Function GetMetricsProperties() As Dictionary(Of String, String)
            Return New Dictionary(Of String, String) From {
                {"group", Reference.ToInvariantString},
                {"sourceType", Settings?.SourceType.ToString},
                {"itemType", Settings?.DestinationMediaItemType.ToString}}
        End Function

        ''' <summary>
        ''' The user the importer acts as: the database's user.
        ''' </summary>
        Private ReadOnly Property ApplicationUser As MyriadUser
            Get
                Return _MyriadDatabase?.CurrentUser
            End Get
        End Property

        ' The steps of an import shown in an external progress: cleared before a new item, and a
        ' step added for it.
        Private Sub ClearActionList()
            Progress?.Actions?.Clear()
        End Sub

        Private Sub AddActionList()
            Progress?.AddAction(Progress.MultiLineCaption)
        End Sub

    End Class

End Namespace
