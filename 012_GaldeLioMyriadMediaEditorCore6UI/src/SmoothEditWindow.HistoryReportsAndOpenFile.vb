' Handles two jobs for the editor window: opening history reports for the current media item or an
' artist, and loading the item's audio into the waveform editor. The user history reports open the
' directory history window and fill in its search. The item and artist reports first settle on a
' system station, then open a media item history window. Opening a file stops the player and
' decompresses Opus audio to a temporary WAV. It then opens the audio, or creates a blank waveform
' when there is no content, and clears the editor's markers. SetEditorDoingAction and
' ClearEditorDoingAction bracket the whole load, on both the success and failure paths.
#Region "Imports"
Option Explicit On
Option Strict On

Imports System.IO
Imports System.Threading.Tasks
Imports System.Windows
Imports System.Windows.Forms
Imports AxLanviVia
Imports GaldeLio.Common6
Imports GaldeLio.Common6.Wpf
Imports GaldeLio.Directory6
Imports GaldeLio.Directory6.UI
Imports GaldeLio.Directory6.UI.HistoryUi
Imports GaldeLio.Localisation
Imports GaldeLio.MyriadMediaEditorCore6.UI.My.Resources
Imports GaldeLio.Multimedia6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.UI
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadPlayoutCore6.UI
Imports Telerik.Windows.Controls

#End Region


Partial Public Class SmoothEditWindow
    Inherits System.Windows.Window

#Region "Private Methods - Command Handlers"

    ''' <summary>
    ''' Opens the directory history window and, when it returns a view model, fills in a search by
    ''' item reference for this media item's id from six months before today's date. It then runs
    ''' the search. Any exception while filling the search is swallowed, so the window stays open
    ''' with whatever was set before the failure.
    ''' </summary>
    Private Async Sub RunUserHistoryReport()
        MetricsWatcher.TrackEvent("RunUserHistoryReport")
        Using WaitCursor As New WaitCursor
            Dim Result = Await DirectoryUIMethods.ShowHistoryWindowAsync(_DirectoryDatabase, Me)
            Dim ResultControl = Result?.ViewModel
            If ResultControl IsNot Nothing Then
                With ResultControl
                    Try
                        ' FirstOrDefault gives Nothing when no application has the MyriadEdit key,
                        ' and the window's own application area is then left unchanged.
                        Dim appSelect = .Applications.Where(Function(a) a.Key = DirectoryMasterApplicationEnum.MyriadEdit).FirstOrDefault
                        If appSelect IsNot Nothing Then .ApplicationArea = appSelect

                        .SearchParams.ItemReference = Me.MediaItem.MediaId.ToInvariantString
                        .SearchParams.StartDate = Date.Now.Date.AddMonths(-6)
                        .SearchCommand.Execute()
                    Catch ex As Exception

                    End Try
                End With
            End If
        End Using
    End Sub


    ''' <summary>
    ''' Works like the user history report, but matches the media id as a whole word in the notes
    ''' field. It does not execute the search command, so the user starts the search.
    ''' </summary>
    Private Async Sub RunUserLegacyHistoryReport()
        MetricsWatcher.TrackEvent("RunUserLegacyHistoryReport")
        Using WaitCursor As New WaitCursor
            Dim Result = Await DirectoryUIMethods.ShowHistoryWindowAsync(_DirectoryDatabase, Me)
            Dim ResultControl = Result?.ViewModel
            If ResultControl IsNot Nothing Then
                With ResultControl
                    Try
                        Dim appSelect = .Applications.Where(Function(a) a.Key = DirectoryMasterApplicationEnum.MyriadEdit).FirstOrDefault
                        If appSelect IsNot Nothing Then .ApplicationArea = appSelect

                        .SearchParams.Notes = Me.MediaItem.MediaId.ToInvariantString
                        .SearchParams.NotesIsWholeWord = True
                        .SearchParams.StartDate = Date.Now.Date.AddMonths(-6)
                    Catch ex As Exception

                    End Try
                End With
            End If
        End Using
    End Sub


    ''' <summary>
    ''' If exactly one enabled system station exists, a non-negative StationId is kept and a
    ''' negative one is replaced by that station. With zero or several stations the user picks one.
    ''' A negative result means nothing was chosen.
    ''' </summary>
    Private Async Sub RunItemHistoryReport()

        ' Find Station Id (required to create item history window)
        Dim SystemId = StationId
        Dim Stations = _MyriadDatabase.GetEnabledStationsByType(StationInfo.StationTypeEnum.System, False)
        If Stations.Count = 1 Then
            If SystemId < 0 Then SystemId = Stations.FirstOrDefault.StationId
        Else
            SystemId = SelectStationWindow.Show(Me, _MyriadDatabase, StationInfo.StationTypeEnum.System, New SelectStationWindow.SelectStationParams With {.ShowChildStations = False, .ShowOnAirInformation = False})
        End If

        If SystemId >= 0 Then
            ' Only a non-negative station id opens the window, which is owned by this window and
            ' shows items.
            Dim Window As New MediaItemHistoryWindow(MyriadDatabase, SystemId, _AppCallback) With {.Owner = Me, .DisplayMode = MediaItemHistoryWindow.DisplayModeEnum.Items}
            ' Information is loaded before MediaId is set and the window shown, and the refresh
            ' command then runs the display for that item.
            Await Window.LoadInformationAsync(False)
            Window.MediaId = MediaItem.MediaId
            Window.Show()
            Window.RefreshDisplayCommand.Execute()
        End If
    End Sub


    ''' <summary>
    ''' Returns at once for a blank artist name. Otherwise it chooses the station the same way as
    ''' the item report and opens the history window in artist mode, with this artist preselected by
    ''' id.
    ''' </summary>
    Private Async Sub RunArtistHistoryReport(ByVal artist As ArtistInfo)
        If String.IsNullOrWhiteSpace(artist.ArtistName) Then Exit Sub

        Dim SystemId = StationId
        Dim Stations = _MyriadDatabase.GetEnabledStationsByType(StationInfo.StationTypeEnum.System, False)
        If Stations.Count = 1 Then
            If SystemId < 0 Then SystemId = Stations.FirstOrDefault.StationId
        Else
            SystemId = SelectStationWindow.Show(Me, _MyriadDatabase, StationInfo.StationTypeEnum.System, New SelectStationWindow.SelectStationParams With {.ShowChildStations = False, .ShowOnAirInformation = False})
        End If

        If SystemId >= 0 Then
            Dim Window As New MediaItemHistoryWindow(MyriadDatabase, SystemId, _AppCallback) With {.Owner = Me, .DisplayMode = MediaItemHistoryWindow.DisplayModeEnum.Artists}
            Await Window.LoadInformationAsync(False)
            Window.SelectArtistById(artist.ArtistId)
            Window.Show()
            Window.RefreshDisplayCommand.Execute()
        End If

    End Sub


#End Region


#Region "Private Methods - Open / Close / New Functions"


    ''' <summary>
    ''' Returns False only when the editor throws while opening the file. A failed Opus
    ''' decompression falls back to opening the original location, and a missing item creates a
    ''' blank waveform; both of these return True.
    ''' </summary>
    Private Async Function OpenFileForEditingAsync() As Task(Of Boolean)
        'Routine to open a file for editing.


        Using wo As New WaitCursor
            SetEditorDoingAction()
            PeakFile = Nothing

            ' Closes the player before the editor's contents are replaced, unless it is already
            ' closed.
            If _Player.State.Status <> MediaPlayerState.StatusEnum.Closed Then
                Await _Player.CloseAsync(MediaPlayerState.PlayerEventArgs.ActionSourceEnum.Unknown)
            End If

            With _AxEditor.Editor
                Const DebugEntry As String = "Setting Display Scale"
                ___BRDebug.Append(DebugEntry, DebugMode.Information, DebugIndent.None)

                CType(.ScaleX, LanviVia.IAudioEditor2Scale).Type = 2
                CType(.ScaleY, LanviVia.IAudioEditor2Scale).Type = 3

                If MediaItem.ContentExists = ContentExistsEnum.Exists Then
                    'Open the requested file.
                    Dim filename As String = Me.MediaItem.MediaLocation
                    ' Opus audio is decoded to a temporary 16-bit PCM WAV at 48 kHz that keeps the
                    ' source channel count. The editor opens that copy, which is also recorded as
                    ' the temporary WAV file.
                    If MediaItem.AudioFormat?.FormatType = AudioFormat.FormatTypeEnum.Opus Then
                        DisplayProgressBar(My.Resources.PlayoutStringResources.DecompressingOpusEllipsisText)
                        Dim sTempOpusWav = GetTempFilename(_TemporaryPathOverride, "wav")
                        Try
                            Try
                                _CopyAudioFile = New CopyAudioFileNAudio
                                Dim CopyParams = New CopyAudioFileParams With {.DestinationFormat = New AudioFormat(AudioFormat.FormatTypeEnum.WAV_PCM16, AudioFormat.SamplerateEnum._48000Hz, MediaItem.AudioFormat.Channels)}
                                ' If the copy fails or throws, filename still points at the
                                ' original media location and _TemporaryWavFile is left unchanged.
                                Dim CopyResult = _CopyAudioFile.CopyAudioFile(MediaItem.MediaLocation, sTempOpusWav, CopyParams, False)
                                If CopyResult = CopyResultEnum.Success Then
                                    filename = sTempOpusWav
                                    _TemporaryWavFile = filename
                                Else
                                    'Could not decompress
                                End If
                            Catch ex As Exception
                            End Try
                        Finally
                            ' The Finally block disposes and clears the copier whether the copy
                            ' succeeded, failed or threw.
                            _CopyAudioFile.Dispose()
                            _CopyAudioFile = Nothing
                        End Try
                    End If

                    DisplayProgressBar(GeneralResources.LoadingEllipsisText)
                    Try
                        .Open(filename)
                    Catch ex As Exception
                        ' The cursor override is turned off only while the error is reported.
                        ' Returning False skips the normal cleanup at the end, so the progress bar
                        ' and the doing-action state are cleared here.
                        wo.DisableCursorOverride = True
                        ___BRDebug.ReportError(String.Format(GeneralResources.OpeningTheAudioFileValueToEditItErrorText, MediaItem.MediaLocation), ex, False, False)
                        wo.DisableCursorOverride = False

                        HideProgressBar()
                        ClearEditorDoingAction()
                        Const DBG As String = "Failed to open audio file"
                        ___BRDebug.ExitMethod(DBG)
                        Return False
                    End Try

                    CType(.Position, LanviVia.IAudioEditor2Position).CurrentPosition = _AxEditor.GetSamplesFromTime(_MediaItem.MediaLength.Start) 'This probably isn't necessary.

                    OpenEditorMode = EditMediaTypeEnum.WaveformEditing

                Else
                    ' With no content, a blank waveform is created in a copy of the database's
                    ' primary format. The media location becomes the item filename for that format
                    ' type, and a fresh temporary WAV name is assigned.
                    Dim PrimaryFormat As New AudioFormat
                    PrimaryFormat.CopyFrom(_MyriadDatabase.DatabaseSettings.Media.PrimaryAudioFormat)
                    MediaItem.MediaLocation = MyriadDatabase.Media.GetItemFilename(MediaItem.MediaId, PrimaryFormat.FormatType)
                    OpenEditorMode = EditMediaTypeEnum.WaveformEditing
                    .[New](CType(PrimaryFormat.SampleRate, LanviVia.FrequencyConstants), CType(PrimaryFormat.Channels, LanviVia.ChannelsConstants))
                    _TemporaryWavFile = GetTempFilename(_TemporaryPathOverride, "wav")
                End If

                ' Both flags stay set while markers are deleted, so marker-change handling is held
                ' off until the loop ends and UpdateMarkers runs.
                InhibitUpdatingMarkers = True
                _EditorMarkersBeingUpdated = True
                ' Deletes from the highest index down because each Delete removes the marker
                ' selected by Num. For example, a count of 3 deletes markers 3, 2 and 1, so no
                ' remaining marker's index shifts before it is reached.
                For i = CType(.Markers, LanviVia.IAudioEditor2Markers).Count To 1 Step -1 'Remove all markers, since they are just confusing.
                    CType(.Markers, LanviVia.IAudioEditor2Markers).Num = i
                    CType(.Markers, LanviVia.IAudioEditor2Markers).Delete()
                Next
                _EditorMarkersBeingUpdated = False
                InhibitUpdatingMarkers = False

                UpdateMarkers()
                UpdateZoomButtons()

                ' Also set after a blank waveform is created, so the item counts as having content
                ' from here on.
                MediaItem.ContentExists = ContentExistsEnum.Exists
            End With

            ' The caption and buttons are refreshed before the progress bar is hidden and the
            ' doing-action state cleared.
            UpdateCaption()
            UpdateButtons()

            HideProgressBar()
            ClearEditorDoingAction()
        End Using

        Return True

    End Function


#End Region

End Class
