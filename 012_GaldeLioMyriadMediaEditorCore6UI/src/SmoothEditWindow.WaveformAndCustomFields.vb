' Shows and cues the item being edited, removes item images, and builds the custom-field rows for
' this edit window. DisplayWaveformAsync picks an editor mode from the content type. In audio mode
' it cues the item through CueMediaItemIntoPlayerAsync and loads peak data into
' WaveformDisplayView. It then refreshes the zoom buttons and markers. Cueing is serialised by
' _CueingSemaphore. RemoveImage deletes in the database and then re-reads the image list, and
' PopulateCustomFields converts stored values into a new collection for CustomFieldsDisplay.
Imports System
Imports System.IO
Imports System.Windows
Imports GaldeLio.Common6
Imports GaldeLio.Common6.UI
Imports GaldeLio.MyriadAXWrappers
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.UI
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadMediaEngineCore6.UI
Imports GaldeLio.MyriadPlayoutCore6.UI
Imports GaldeLio.Multimedia6

Partial Public Class SmoothEditWindow
    Inherits Window

    ''' <summary>
    ''' Video content keeps the requested mode, audio content always forces Audio, and any other
    ''' type (including a missing MediaItem) only sets OpenEditorMode and returns. A video item with
    ''' no requested mode falls back to Audio.
    ''' </summary>
    Private Async Function DisplayWaveformAsync(displayMode As EditMediaTypeEnum?) As Task
        Select Case MediaItem?.ContentType
            Case MediaContentTypesEnum.Video
            Case MediaContentTypesEnum.Audio
                displayMode = EditMediaTypeEnum.Audio
            Case Else
                OpenEditorMode = EditMediaTypeEnum.Audio
                Exit Function
        End Select
        If Not displayMode.HasValue Then displayMode = EditMediaTypeEnum.Audio
        ' An UnknownError existence state is checked again, so the Found test in the audio branch
        ' sees a current result.
        If _MediaItem.ContentExists = ContentExistsEnum.UnknownError Then
            _MediaItem.CheckContentExists()
        End If
        Select Case displayMode
            Case EditMediaTypeEnum.Video
                Append("Calling OpenFullEditor", DebugMode.Verbose, DebugIndent.None)
                ' If the full editor cannot open, the user is warned, the details are cleared with
                ' the New flag and nothing further runs.
                If Not Await OpenFullEditorAsync(DetailsFlagsEnum.None) Then
                    MessageBox.Show(My.Resources.PlayoutStringResources.AudioFileCouldNotBeOpenedCorruptOrUnsupportedText, GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Warning)
                    Await ClearDetailsAsync(DetailsFlagsEnum.New)
                    ExitMethod("File is corrupt")
                    Exit Function
                End If
            Case EditMediaTypeEnum.Audio
                Append("Checking for length for preview open", DebugMode.Verbose, DebugIndent.None)
                If _MediaItem.ContentExists = ContentExistsEnum.Found Then
                    Dim miTemp As MediaItem = _MediaItem.DeepCopy
                    miTemp.MediaLength.Start = TimeSpan.Zero
                    miTemp.MediaLength.End = miTemp.TotalLength
                    ' The loading check is bypassed so the cue still happens while the window is
                    ' loading, and playback is not resumed.
                    Await CueMediaItemIntoPlayerAsync(False, True)
                    ' Audio content reads the peak file stored for its media id, while other
                    ' content reads peaks from the media file itself. A failed read sets PeakFile
                    ' to Nothing and the view is not given the data.
                    If _MyriadDatabase.DatabaseSettings.Media.PeakFilesEnabled Then
                        PeakFile = New PeakFile
                        If _MediaItem.ContentType = MediaContentTypesEnum.Audio Then
                            Dim peakFilename As String = _MyriadDatabase.Media.GetPeakFilename(_MediaItem.MediaId)
                            If _PeakFile.ReadPeakFile(peakFilename) = PeakFile.PeakFileErrorEnum.FileNoError Then WaveformDisplayView.PeakFile = _PeakFile Else PeakFile = Nothing
                        Else
                            If _PeakFile.ReadAudioPeakFile(_MediaItem.MediaLocation, False) = PeakFile.PeakFileErrorEnum.FileNoError Then WaveformDisplayView.PeakFile = _PeakFile Else PeakFile = Nothing
                        End If
                    End If
                    ' The seek to the start is made only when the cue left content in the player.
                    If _Player.State.HasContent Then SeekStartAsync()
                End If
                If _MediaItem IsNot Nothing Then
                    WaveformDisplayView.MediaItem = _MediaItem
                    WaveformDisplayView.UpdateDisplay(True)
                End If
                OpenEditorMode = EditMediaTypeEnum.Audio
                UpdateZoomButtons()
                Append("Updating Markers", DebugMode.Verbose, DebugIndent.None)
                UpdateMarkers()
            Case Else
                OpenEditorMode = EditMediaTypeEnum.Audio
        End Select
    End Function

    ''' <summary>
    ''' This returns without cueing when there is no player, when the window is in video mode, or
    ''' while loading unless the check is bypassed. The semaphore stops overlapping cues, and
    ''' Finally releases it even when an error is swallowed below.
    ''' </summary>
    Private Async Function CueMediaItemIntoPlayerAsync(autoResumeIfPlaying As Boolean, bypassLoadingCheck As Boolean) As Task
        If _Player Is Nothing Then Exit Function
        If OpenEditorMode = EditMediaTypeEnum.Video Then Exit Function
        If Not bypassLoadingCheck AndAlso IsLoading Then Exit Function
        Await _CueingSemaphore.WaitAsync
        Try
            Try
                _MediaItem.CheckTimings
                Dim miTemp As MediaItem = _MediaItem
                ' Play state and position are read before CloseAsync, so the state at the time of
                ' the call is the one restored.
                Dim playLater As Boolean = autoResumeIfPlaying AndAlso _Player.State.IsPlaying
                Dim resumuPosition As TimeSpan = _Player.State.PlayedTimeActual
                Await _Player.CloseAsync(MediaPlayerState.PlayerEventArgs.ActionSourceEnum.Internal)
                If Await _Player.CueItemAsync(miTemp, Nothing) Then
                    ' The saved position is bounded by the item's start and end before seeking,
                    ' because the timings may have changed since the last cue.
                    resumuPosition = ToRange(resumuPosition, _MediaItem.MediaLength.Start, _MediaItem.MediaLength.End)
                    Await _Player.SeekActualPositionAsync(resumuPosition, MediaPlayerState.PlayerEventArgs.ActionSourceEnum.User)
                    If playLater Then Await _Player.PlayAsync(MediaPlayerState.PlayerEventArgs.ActionSourceEnum.User)
                End If
            Catch ex As Exception
            End Try
        Finally
            _CueingSemaphore.Release()
        End Try
    End Function

    Private Async Sub RemoveImage(mediaImage As MediaImage)
        If _MyriadDatabase Is Nothing OrElse mediaImage Is Nothing Then Exit Sub
        If MessageBox.Show(My.Resources.PlayoutStringResources.RemoveThisImageImmediatelyPromptText, GetApplicationTitle(), MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.No) = MessageBoxResult.No Then Exit Sub
        ' IndexOf is zero-based, and the database call is given index + 1, so the first image is
        ' number 1. An image not in the list does nothing.
        Dim index As Integer = MediaItem.ImageLocations.IndexOf(mediaImage)
        If index >= 0 Then
            Dim opRes As New BooleanResult(Await MyriadDatabase.Media.RemoveItemImageAsync(MediaItem.MediaId, index + 1, True))
            If Not CommonMethods.IsSuccess(opRes) Then
                ReportError("removing the image", opRes.FailOrExceptionMessage, False)
            Else
                ' The list is reloaded from the database after a successful removal, so the local
                ' numbering matches the stored one.
                _MediaItem.SetImageLocations(_MyriadDatabase.Media.ReadItemImages(_MediaItem.MediaId, False))
            End If
        End If
    End Sub

    ''' <summary>
    ''' Each field type read from the database gets a row, even when the item has no stored value
    ''' for it. A Nothing result leaves CustomFieldsDisplay unchanged.
    ''' </summary>
    Private Async Sub PopulateCustomFields()
        If _MediaItem Is Nothing OrElse _MyriadDatabase Is Nothing Then Exit Sub
        Dim _CustomFields As List(Of MediaCustomFieldType) = Await _MyriadDatabase.ReadMediaCustomFieldTypesAsync
        Dim fields As TrulyObservableCollection(Of SmoothEditCustomFieldClass) = Nothing
        If _CustomFields IsNot Nothing Then
            fields = New TrulyObservableCollection(Of SmoothEditCustomFieldClass)
            For Each mct As MediaCustomFieldType In _CustomFields
                Dim fld As New SmoothEditCustomFieldClass(mct)
                If _MediaItem.CustomFields IsNot Nothing Then
                    With mct
                        If _MediaItem.CustomFields.ContainsKey(.FieldType) Then
                            Try
                                ' A value that fails to convert, such as "abc" for an Integer
                                ' field, is caught and leaves that field at its default.
                                Select Case fld.FieldType.FieldValueType
                                    Case MyriadCore6.Media.MediaFieldValueTypeEnum.Text
                                        fld.TextValue = _MediaItem.CustomFields.Item(.FieldType)
                                    Case MyriadCore6.Media.MediaFieldValueTypeEnum.Integer
                                        fld.IntegerValue = Convert.ToInt32(_MediaItem.CustomFields.Item(.FieldType))
                                    Case MyriadCore6.Media.MediaFieldValueTypeEnum.Number
                                        fld.NumberValue = Convert.ToDouble(_MediaItem.CustomFields.Item(.FieldType))
                                    Case MyriadCore6.Media.MediaFieldValueTypeEnum.Boolean
                                        Dim boolText As String = _MediaItem.CustomFields.Item(.FieldType)?.ToString?.Trim
                                        If boolText IsNot Nothing Then
                                            ' "-1", "1" or "true" in any case gives True, and any
                                            ' other text such as "0" or "yes" gives False. A
                                            ' Nothing value leaves the field untouched.
                                            If boolText = "-1" OrElse boolText = "1" OrElse boolText.ToLower = "true" Then fld.BooleanValue = True Else fld.BooleanValue = False
                                        End If
                                End Select
                            Catch ex As Exception
                            End Try
                        End If
                    End With
                End If
                fields.Add(fld)
            Next
            ' The finished collection is assigned in one step rather than filled while it is
            ' already displayed.
            CustomFieldsDisplay = fields
        End If
    End Sub

End Class
