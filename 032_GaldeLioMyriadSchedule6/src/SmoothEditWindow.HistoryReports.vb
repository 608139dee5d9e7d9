' Opens history windows focused on the media item being edited, and loads that item's audio into
' the embedded editor control. The user history report presets a directory history search. The
' item and artist reports first resolve an on-air station, then open a MediaItemHistoryWindow.
' LoadMediaIntoEditorAsync closes the player, sets the editor scales, and then either opens
' existing audio or starts a blank document in the database's primary format. It wraps that work
' between SetEditorDoingAction and ClearEditorDoingAction, and both the success and failure paths
' clear that state.
Imports System.ComponentModel
Imports System.Data.SqlTypes
Imports System.Windows.Controls.Primitives
Imports System.Windows.Threading
Imports AxLanviVia
Imports GaldeLio.Common6
Imports GaldeLio.Common6.SharedConfigURL
Imports GaldeLio.Common6.UI
Imports GaldeLio.Directory6
Imports GaldeLio.Directory6.UI
Imports GaldeLio.Directory6.UI.DirectoryUIMethods
Imports GaldeLio.Directory6.UI.HistoryUi
Imports GaldeLio.HardCoreClient6
Imports GaldeLio.Multimedia6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadCore6.Log.FileDB
Imports GaldeLio.MyriadCore6.MdsTagMap
Imports GaldeLio.MyriadCore6.RequestStatusSupport
Imports GaldeLio.MyriadCore6.TimeDateTools
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.UI
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadPlayoutCore6
Imports GaldeLio.MyriadPlayoutCore6.UI
Imports GaldeLio.Publishing6
Imports GaldeLio.Publishing6.DataTypes.Reporting
Imports GaldeLio.Publishing6.Methods
Imports GaldeLio.Publishing6.UI
Imports GaldeLio.SmoothStream6
Imports GaldeLio.Smx6
Imports GaldeLio.Smx6.Log
Imports Newtonsoft.Json
Imports NLog.Targets
Imports Telerik.Windows.Controls
Imports Telerik.Windows.Controls.Decorators
Imports Telerik.Windows.Controls.ListBox

Partial Public Class SmoothEditWindow
    Inherits System.Windows.Window
    Implements INotifyPropertyChanged

    Implements GaldeLio.MyriadPlayoutCore6.UI.IJogable

#Region "History Reports"

    ''' <summary>
    ''' Shows the directory history window and presets its search once the window is returned. If
    ''' the window or its view model is null, nothing is preset, and any exception while presetting
    ''' is ignored so the window stays usable.
    ''' </summary>
    Private Async Sub RunUserHistoryReport()
        MetricsWatcher.TrackEvent("RunUserHistoryReport")
        Using New WaitCursor
            Dim Win = Await Directory6.UI.DirectoryUIMethods.ShowHistoryWindowAsync(My.Application.DirectoryDatabase, Me)
            If Win?.ViewModel IsNot Nothing Then
                Dim VM = Win.ViewModel
                Try
                    ' Picks the application area whose key is 2002. If none matches, the window's
                    ' current area is left unchanged.
                    Dim Area = VM.Applications.Where(Function(a) a.Key = 2002).FirstOrDefault
                    If Area IsNot Nothing Then
                        VM.ApplicationArea = Area
                    End If
                    ' The media id is written with invariant formatting, so the search text does
                    ' not depend on culture. A whole-word match keeps id 12 from matching notes
                    ' that contain 123.
                    VM.SearchParams.Notes = MediaItem.MediaId.ToInvariantString
                    VM.SearchParams.NotesIsWholeWord = True
                    ' Date.Now.Date truncates to midnight, so the range starts at the beginning of
                    ' the day six months back.
                    VM.SearchParams.StartDate = Date.Now.Date.AddMonths(-6)
                Catch ex As Exception
                End Try
            End If
        End Using
    End Sub

#End Region

#Region "History Reports"

    Private Async Sub RunItemHistoryReport()
        ' Station resolution works like this: when exactly one enabled on-air station exists, a
        ' negative current StationId is replaced by that station, and a set one is kept. With zero
        ' or several stations, the picker is shown even if StationId is already set.
        Dim SelectedStationId = StationId
        Dim Stations = _MyriadDatabase.GetEnabledStationsByType(StationInfo.StationTypeEnum.OnAir, False)
        If Stations.Count = 1 Then
            If SelectedStationId < 0 Then
                SelectedStationId = Stations.FirstOrDefault.StationId
            End If
        Else
            SelectedStationId = MyriadDatabaseCore6.UI.SelectStationWindow.Show(Me, _MyriadDatabase,
                                                                        StationInfo.StationTypeEnum.OnAir,
                                                                        New MyriadDatabaseCore6.UI.SelectStationWindow.SelectStationParams With {.ShowChildStations = False,
                                                                                                                                                 .ShowOnAirInformation = False})
        End If

        ' A negative id after resolution means no station was chosen or available, so no window
        ' opens.
        If SelectedStationId >= 0 Then
            Dim Win As New MediaItemHistoryWindow(MyriadDatabase, SelectedStationId, My.Application)
            Win.Owner = Me
            Win.DisplayMode = MediaItemHistoryWindow.DisplayModeEnum.Items
            ' Information is loaded before MediaId is assigned and before the window is shown.
            ' RefreshDisplayCommand runs last to fill the display for the chosen item.
            Await Win.LoadInformationAsync(False)
            Win.MediaId = MediaItem.MediaId
            Win.Show()
            Win.RefreshDisplayCommand.Execute()
        End If
    End Sub

    ''' <summary>
    ''' Follows the same station resolution as the item report, but opens in Artists mode and
    ''' selects the artist by id. Nothing happens when the artist name is blank or whitespace.
    ''' </summary>
    Private Async Sub RunArtistHistoryReport(ByVal artist As ArtistInfo)
        If Not String.IsNullOrWhiteSpace(artist.ArtistName) Then
            Dim SelectedStationId = StationId
            Dim Stations = _MyriadDatabase.GetEnabledStationsByType(StationInfo.StationTypeEnum.OnAir, False)
            If Stations.Count = 1 Then
                If SelectedStationId < 0 Then
                    SelectedStationId = Stations.FirstOrDefault.StationId
                End If
            Else
                SelectedStationId = MyriadDatabaseCore6.UI.SelectStationWindow.Show(Me, _MyriadDatabase,
                                                                            StationInfo.StationTypeEnum.OnAir,
                                                                            New MyriadDatabaseCore6.UI.SelectStationWindow.SelectStationParams With {.ShowChildStations = False,
                                                                                                                                                     .ShowOnAirInformation = False})
            End If
            If SelectedStationId >= 0 Then
                Dim Win As New MediaItemHistoryWindow(MyriadDatabase, SelectedStationId, My.Application)
                Win.Owner = Me
                Win.DisplayMode = MediaItemHistoryWindow.DisplayModeEnum.Artists
                Await Win.LoadInformationAsync(False)
                Win.SelectArtistById(artist.ArtistId)
                Win.Show()
                Win.RefreshDisplayCommand.Execute()
            End If
        End If
    End Sub


#End Region

    ''' <summary>
    ''' Returns True once the editor holds either the item's audio or a new blank document. It
    ''' returns False only when the editor's Open throws.
    ''' </summary>
    Private Async Function LoadMediaIntoEditorAsync() As Task(Of Boolean)
        Using Cursor As New WaitCursor
            SetEditorDoingAction()
            ' Any open player is closed before the editor takes the file.
            If _Player.State.Status <> MediaPlayerState.StatusEnum.Closed Then
                Await _Player.CloseAsync(MediaPlayerState.PlayerEventArgs.ActionSourceEnum.Internal)
            End If
            With _AxEditor.Editor
                ___BRDebug.Append("Setting Display Scale", DebugMode.Detailed, DebugIndent.None)
                .ScaleX.Type = 2
                .ScaleY.Type = 3
                If MediaItem.ContentExists = ContentExistsEnum.Exists Then
                    Dim Filename = MediaItem.MediaLocation
                    ' Opus content is decoded to a temporary 48000 Hz PCM WAV with the item's
                    ' channel count. If the copy fails or throws, Filename stays at the original
                    ' location and the editor tries that instead. The copier is disposed and
                    ' cleared in every case.
                    If MediaItem.AudioFormat?.FormatType = AudioFormat.FormatTypeEnum.Opus Then
                        DisplayProgressBar("Decompressing Opus...")
                        Dim TempFilename = ___BRGeneral.GetTempFilename(_TemporaryPathOverride, "wav")
                        Try
                            _CopyAudioFile = New CopyAudioFileNAudio
                            Dim Params As New CopyAudioFileParams With {.DestinationFormat = New AudioFormat(AudioFormat.FormatTypeEnum.PCM, AudioFormat.SamplerateEnum.Rate48000, MediaItem.AudioFormat.Channels)}
                            If _CopyAudioFile.CopyAudioFile(MediaItem.MediaLocation, TempFilename, Params, False) = CopyResultEnum.Success Then
                                Filename = TempFilename
                                ' The temporary WAV path is recorded in _TemporaryWavFile.
                                _TemporaryWavFile = Filename
                            End If
                        Catch ex As Exception
                        Finally
                            _CopyAudioFile.Dispose()
                            _CopyAudioFile = Nothing
                        End Try
                    End If
                    DisplayProgressBar("Loading...")
                    Try
                        .Open(Filename)
                    Catch ex As Exception
                        ' The cursor override is suspended only while the error is reported.
                        ' Progress and editing state are then restored before returning False.
                        Cursor.DisableCursorOverride = True
                        ___BRDebug.ReportError(String.Format("opening the audio file {0} to edit it", MediaItem.MediaLocation), ex, False)
                        Cursor.DisableCursorOverride = False
                        HideProgressBar()
                        ClearEditorDoingAction()
                        ___BRDebug.ExitMethod("Failed to open audio file")
                        Return False
                    End Try
                    ' The editor caret starts at the sample matching the item's MediaLength start.
                    .Position.CurrentPosition = _AxEditor.GetSamplesFromTime(_MediaItem.MediaLength.Start)
                    OpenEditorMode = EditMediaTypeEnum.Audio
                Else
                    ' The primary format is copied into a new AudioFormat, so the settings object
                    ' itself is not changed here. MediaLocation is then set to the database
                    ' filename for this id and that format type.
                    Dim Format As New AudioFormat
                    Format.CopyFrom(My.Application.MyriadDatabase.DatabaseSettings.Media.PrimaryAudioFormat)
                    MediaItem.MediaLocation = MyriadDatabase.Media.GetItemFilename(MediaItem.MediaId, Format.FormatType)
                    OpenEditorMode = EditMediaTypeEnum.Audio
                    ' Creates an empty editor document at the primary format's sample rate and
                    ' channel count. A temporary WAV path is reserved alongside it.
                    .[New](Format.SampleRate, Format.Channels)
                    _TemporaryWavFile = ___BRGeneral.GetTempFilename(_TemporaryPathOverride, "wav")
                End If
                ' Both flags are raised while the editor's markers are removed, then UpdateMarkers
                ' runs once afterwards. Markers are 1-based: Num selects the marker and Delete
                ' removes it. Counting down from Count means each deletion never shifts an index
                ' still to be visited.
                InhibitUpdatingMarkers = True
                _EditorMarkersBeingUpdated = True
                For i = .Markers.Count To 1 Step -1
                    .Markers.Num = i
                    .Markers.Delete()
                Next
                _EditorMarkersBeingUpdated = False
                InhibitUpdatingMarkers = False
                UpdateMarkers()
                UpdateZoomButtons()
            End With
            ' The caption and buttons are refreshed after the editor mode and content are set.
            ' Only then are the progress bar and editing state cleared.
            UpdateCaption()
            UpdateButtons()
            HideProgressBar()
            ClearEditorDoingAction()
        End Using
        Return True
    End Function


End Class
