Imports System.IO
Imports FluentFTP
Imports GaldeLio.MyriadNewsDatabaseCore6.Processing
Imports Story = GaldeLio.MyriadDatabaseCore6.News.Stories.Story

Namespace MyriadNewsDatabaseCore6.Sources

''' <summary>
''' The source's rules applied to a captured story (category codes, priority codes, title and
''' author modifiers, font and length limits), where its items are found, and the media ID range
''' its audio is imported into.
''' </summary>
Partial Public Class NewsSource

#Region "Story routing"

    ''' <summary>
    ''' The first category code whose text matches one of the fields it checks sets the story's
    ''' category: the category texts the story came with, its title, body or cut. Codes with
    ''' blank text are skipped; with no match the category is left as it is.
    ''' </summary>
    Friend Sub DoCategoryRouting(s As Story, categories As List(Of String))
        If s Is Nothing OrElse Configuration Is Nothing Then Exit Sub
        For Each code In Configuration.CategoryCodes.Where(Function(c) c IsNot Nothing AndAlso Not String.IsNullOrWhiteSpace(c.TextToMatch))
            Dim fields As New List(Of String)
            If (code.FieldsToCheck And CategoryCode.CategoryCodeFieldEnum.Category) <> 0 AndAlso categories IsNot Nothing Then fields.AddRange(categories)
            If (code.FieldsToCheck And CategoryCode.CategoryCodeFieldEnum.Title) <> 0 Then fields.Add(s.Title)
            If (code.FieldsToCheck And CategoryCode.CategoryCodeFieldEnum.Body) <> 0 Then fields.Add(s.Body)
            If (code.FieldsToCheck And CategoryCode.CategoryCodeFieldEnum.Cut) <> 0 Then fields.Add(s.Cut)
            If fields.Any(Function(f) TextMatches(f, code.TextToMatch, code.MatchType)) Then
                s.Category = If(code.Category?.Reference, code.CategoryNumber)
                Exit Sub
            End If
        Next
    End Sub

    ''' <summary>
    ''' A priority text that starts with one of the source's priority codes gives the story that
    ''' code's priority; other text leaves it as it is.
    ''' </summary>
    Friend Sub DoPriorityRouting(s As Story, priorityText As String)
        If s Is Nothing OrElse Configuration Is Nothing OrElse String.IsNullOrWhiteSpace(priorityText) Then Exit Sub
        SetPriorityFromCode(s, priorityText.Trim, False)
    End Sub

    ''' <summary>
    ''' The overrides that follow the fields: the priority codes looked for in the title and cut as
    ''' the source's search order says, then the title and author modifiers.
    ''' </summary>
    Friend Sub DoTextOverrides(s As Story)
        If s Is Nothing OrElse Configuration Is Nothing Then Exit Sub
        Select Case Configuration.PriorityFieldSearchOrder
            Case TextFieldSearchOrderEnum.CheckTitleStart
                SetPriorityFromCode(s, s.Title, False)
            Case TextFieldSearchOrderEnum.CheckTitleStartCut
                If Not SetPriorityFromCode(s, s.Title, False) Then SetPriorityFromCode(s, s.Cut, True)
            Case TextFieldSearchOrderEnum.CheckTitle
                SetPriorityFromCode(s, s.Title, True)
            Case TextFieldSearchOrderEnum.CheckTitleCut
                If Not SetPriorityFromCode(s, s.Title, True) Then SetPriorityFromCode(s, s.Cut, True)
            Case TextFieldSearchOrderEnum.CheckCut
                SetPriorityFromCode(s, s.Cut, True)
        End Select
        s.Title = ApplyModifier(Configuration.ModStoryTitle, s.Title)
        s.Author = ApplyModifier(Configuration.ModAuthor, s.Author)
    End Sub

    ''' <summary>
    ''' Cuts the web title and subtitle to the database's limits and, when the source forces the
    ''' normal font, sets the body in the database's story font.
    ''' </summary>
    Friend Sub CropAndNormaliseFonts(s As Story)
        Dim settings = NewsDatabase?.DatabaseSettings
        If s Is Nothing OrElse settings Is Nothing Then Exit Sub
        If settings.WebTitleLimitChars > 0 AndAlso If(s.WebTitle, "").Length > settings.WebTitleLimitChars Then s.WebTitle = s.WebTitle.Substring(0, settings.WebTitleLimitChars)
        If settings.WebSubTitleLimitChars > 0 AndAlso If(s.WebSubTitle, "").Length > settings.WebSubTitleLimitChars Then s.WebSubTitle = s.WebSubTitle.Substring(0, settings.WebSubTitleLimitChars)
        If Configuration.ForceNormalFont AndAlso settings.StoryBodyFont IsNot Nothing AndAlso Not String.IsNullOrWhiteSpace(s.Body) Then
            Dim font = settings.StoryBodyFont
            s.Body = If(_HtmlHelper.NormaliseFont(s.Body, font.Name, font.IsBold, font.Size, font.IsItalic, Drawing.Color.White, Drawing.Color.FromArgb(font.Color.A, font.Color.R, font.Color.G, font.Color.B), True, CheckForNewStoriesCts.Token), s.Body)
        End If
    End Sub

    ''' <summary>
    ''' Sets the story's priority from the first priority code found in text (at its start, or
    ''' anywhere in it); False when no code is found.
    ''' </summary>
    Private Function SetPriorityFromCode(s As Story, text As String, anywhereInText As Boolean) As Boolean
        If String.IsNullOrWhiteSpace(text) Then Return False
        Dim idx = Configuration.FindPriorityCode(text, anywhereInText)
        If idx >= Configuration.PriorityCodes.Count Then Return False
        Dim code = Configuration.PriorityCodes(idx)
        If String.IsNullOrWhiteSpace(code.TextToMatch) OrElse Not TextMatches(text, code.TextToMatch, If(anywhereInText, TextMatchTypeEnum.Anywhere, TextMatchTypeEnum.Start)) Then Return False
        s.Priority = code.PriorityReference
        Return True
    End Function

    Private Shared Function TextMatches(field As String, textToMatch As String, matchType As TextMatchTypeEnum) As Boolean
        If String.IsNullOrEmpty(field) Then Return False
        Select Case matchType
            Case TextMatchTypeEnum.Start
                Return field.Trim.StartsWith(textToMatch, StringComparison.InvariantCultureIgnoreCase)
            Case TextMatchTypeEnum.Anywhere
                Return field.IndexOf(textToMatch, StringComparison.InvariantCultureIgnoreCase) >= 0
            Case Else
                Return field.Trim.Equals(textToMatch.Trim, StringComparison.InvariantCultureIgnoreCase)
        End Select
    End Function

    ''' <summary>
    ''' Wraps value in the modifier's prefix and suffix unless it already carries them; a blank
    ''' value or a modifier without either is left alone.
    ''' </summary>
    Private Shared Function ApplyModifier(modifier As TextFieldModifier, value As String) As String
        If modifier Is Nothing OrElse String.IsNullOrWhiteSpace(value) OrElse (modifier.Prefix & modifier.Suffix) = "" Then Return value
        Return If(modifier.MatchesField(value), value, modifier.ProcessField(value))
    End Function

#End Region

#Region "Items and audio"

    ''' <summary>
    ''' Where an item that a story names is found: a full URI or rooted path as it is (on the base
    ''' path's server for a URI base), otherwise under the base path and the sub path, with the
    ''' separator the base path uses.
    ''' </summary>
    Public Shared Function GetFullItemPath(basePath As String, subPath As String, item As String) As String
        item = If(item, "").Trim
        If item.Contains("://") OrElse String.IsNullOrEmpty(basePath) Then Return item
        If item.StartsWith("/") AndAlso basePath.Contains("://") Then Return New Uri(New Uri(basePath), item).ToString
        If Path.IsPathRooted(item) AndAlso Not basePath.Contains("://") Then Return item
        Dim separator As Char = If(basePath.Contains("://"), "/"c, "\"c)
        Dim other As Char = If(separator = "/"c, "\"c, "/"c)
        Dim parts As New List(Of String) From {basePath.Replace(other, separator).TrimEnd(separator)}
        parts.AddRange({If(subPath, ""), item}.Select(Function(p) p.Replace(other, separator).Trim(separator)).Where(Function(p) p <> ""))
        Return String.Join(separator, parts)
    End Function

    ''' <summary>
    ''' Imports an audio file that a story links to; its media ID is 0 when the import fails.
    ''' </summary>
    Private Async Function ImportAudioAsync(audioFile As RemoteAttachment, story As Story) As Task
        audioFile.MediaId = Await ProcessAudioAsync(audioFile)
    End Function

    ''' <summary>
    ''' Lists the audio files at the source's FTP audio path: the files there with an allowed
    ''' extension, and in the sub folders the source may scan (one level down) those whose names
    ''' also carry the audio filename prefix and suffix.
    ''' </summary>
    Private Async Function EnumFtpAudioFiles(folder As String, files As List(Of FtpListItem)) As Task
        Dim isRoot = folder Is Nothing
        If isRoot Then folder = If(Configuration.FullAudioPath.Contains("://"), Uri.UnescapeDataString(New Uri(Configuration.FullAudioPath).AbsolutePath), "/")
        For Each item In Await _FtpClient.GetListing(folder, CheckForNewStoriesCts.Token)
            CheckForNewStoriesCts.Token.ThrowIfCancellationRequested()
            Select Case item.Type
                Case FtpObjectType.Directory
                    If isRoot AndAlso Configuration.AudioConfiguration.CanScanFolder(item.Name) Then Await EnumFtpAudioFiles(item.FullName, files)
                Case FtpObjectType.File
                    If Configuration.AudioConfiguration.IsAllowedAudioExtension(Path.GetExtension(item.Name)) AndAlso
                        (isRoot OrElse Configuration.AudioConfiguration.ModAudioFilename.MatchesField(item.Name)) Then files.Add(item)
            End Select
        Next
    End Function

    ''' <summary>
    ''' The media ID the next audio goes into: the one after the last captured, going round to the
    ''' start of the source's range after its end.
    ''' </summary>
    Private Function GetNextRecordMediaIdAsync() As Task(Of Integer)
        Return Task.FromResult(NextMediaIdInRange(Configuration.LastCapturedMediaId))
    End Function

    Friend Function NextMediaIdInRange(lastId As Integer) As Integer
        If lastId < MediaRangeStartId OrElse lastId >= MediaRangeEndId Then Return MediaRangeStartId
        Return lastId + 1
    End Function

    ''' <summary>
    ''' Empties count media items of the source's range from firstId on (going round the range), so
    ''' that old captured audio makes room for new.
    ''' </summary>
    Private Async Function AutoEraseMediaAsync(firstId As Integer, count As Integer) As Task
        Dim mediaId = firstId
        For i = 1 To count
            If mediaId > MediaRangeEndId OrElse mediaId < MediaRangeStartId Then mediaId = MediaRangeStartId
            Try
                Await NewsDatabase.MyriadDatabase.Media.DeleteItemAsync(mediaId, Nothing, True)
            Catch ex As Exception
                AddToLog($"Could not erase Media Item {mediaId}: {ex.Message}")
            End Try
            mediaId += 1
        Next
    End Function

    ''' <summary>
    ''' Keeps the media ID audio was last imported into, in the source's settings file and the news
    ''' database.
    ''' </summary>
    Private Async Function UpdateLastRecordedMediaIdAsync(mediaId As Integer) As Task
        Configuration.LastCapturedMediaId = mediaId
        LastSuccessfulImportMediaId = mediaId
        If Not String.IsNullOrWhiteSpace(ConfigurationFile) Then
            Dim saved = Configuration.Save(ConfigurationFile)
            If Not saved.Result Then AddToLog($"Could not save the source settings '{ConfigurationFile}': {saved.FailOrExceptionMessage}")
        End If
        Await NewsDatabase.SetLastCapturedAudioAsync(mediaId, Date.UtcNow)
    End Function

    ''' <summary>
    ''' Run on the program's thread once an audio import ends: the progress shown for it is cleared.
    ''' </summary>
    Private Sub NewsDatabase_AudioImportProcess()
        Progress.CurrentActionProgress = 0
        Progress.MultiLineCaption = Nothing
    End Sub

#End Region

End Class

End Namespace
