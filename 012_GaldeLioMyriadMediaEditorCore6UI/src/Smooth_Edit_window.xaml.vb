' Code-behind for a media editing window that ties together command-text editing, events from an
' ActiveX audio editor, a waveform display and a simple position bar for the local player. Command
' examples and language strings are fetched from the playout command processor once, cached, and
' inserted into MediaCommandEditor when a tree item is double-clicked. Audio editor events flow
' into _MediaItem timings (from markers), the position display, level meters and the progress bar.
' Shared flags such as _IsLoading, _EditorMarkersBeingUpdated, _ProcessingEndOperation and
' _EditorDoingAction decide whether an event acts and whether a command can execute.
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Forms.Integration
Imports GaldeLio.Common6
Imports GaldeLio.MyriadAXWrappers
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6.UI
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadMediaEngineCore6.UI
Imports GaldeLio.MyriadPlayoutCore6.Commands
Imports GaldeLio.MyriadPlayoutCore6.UI
Imports GaldeLio.Multimedia6
Imports Prism.Commands
Imports Telerik.Windows.Controls

Partial Public Class SmoothEditWindow
   Inherits System.Windows.Window
   Implements INotifyPropertyChanged

#Region "Command Text"

#Region "Available Command Values"

   ''' <summary>
   ''' Builds the list on the first get and returns that same cached list on every later get.
   ''' Examples are grouped by Area, the groups are ordered by area, and each category's examples
   ''' are sorted by CommandText. For example, examples in areas B and A give category A first, then
   ''' category B.
   ''' </summary>
   Public ReadOnly Property AvailableCommandExamples As List(Of SmoothEditCommandExamplesCategory)
      Get
         If _AvailableCommandExamples Is Nothing Then
            _AvailableCommandExamples = New List(Of SmoothEditCommandExamplesCategory)
            Dim AllCommandExamples = MyriadPlayoutCore6.Commands.ProcessorBase.GetAllCommandExamples()
            Dim SortedCommandsByArea = From ThisExample In AllCommandExamples
                                       Group By ThisExample.Area Into CommandsForArea = Group
                                       Order By Area
                                       Select CommandsForArea
            For Each ThisArea In SortedCommandsByArea
               If ThisArea.Any Then
                  ' Every item in a group shares the same Area, so the first item's Area names the
                  ' category.
                  Dim ThisCategory As New SmoothEditCommandExamplesCategory() With {.CategoryType = ThisArea.FirstOrDefault.Area}
                  ThisCategory.Examples = (From ThisExample In ThisArea Order By ThisExample.CommandText).ToList
                  _AvailableCommandExamples.Add(ThisCategory)
               End If
            Next
         End If
         Return _AvailableCommandExamples
      End Get
   End Property

   Public ReadOnly Property AvailableCommandLanguageStrings As List(Of CommandLanguageStructure)
      Get
         ' Fetched once and cached, but a Nothing result is fetched again on the next get.
         If _AvailableCommandLanguageStrings Is Nothing Then _AvailableCommandLanguageStrings = MyriadPlayoutCore6.Commands.ProcessorBase.GetAllCommandLanguageStrings
         Return _AvailableCommandLanguageStrings
      End Get
   End Property

#End Region

   ''' <summary>
   ''' Details and language items insert their Format and example items insert their CommandText. A
   ''' DataContext of any other type inserts nothing.
   ''' </summary>
   Private Sub CommandsTreeItem_MouseDoubleClick(sender As Object, e As System.Windows.Input.MouseButtonEventArgs)
      Dim ThisItem = TryCast(sender, RadTreeViewItem)
      If ThisItem IsNot Nothing Then
         With ThisItem
            If TypeOf .DataContext Is CommandDetailsStructure Then
               Dim ThisStructure = CType(.DataContext, CommandDetailsStructure)
               AddStringToCommandText(ThisStructure.Format)
            End If
            If TypeOf .DataContext Is CommandLanguageStructure Then
               Dim ThisStructure = CType(.DataContext, CommandLanguageStructure)
               AddStringToCommandText(ThisStructure.Format)
            End If
            If TypeOf .DataContext Is CommandExampleStructure Then
               Dim ThisStructure = CType(.DataContext, CommandExampleStructure)
               AddStringToCommandText(ThisStructure.CommandText)
            End If
         End With
      End If
   End Sub

   ''' <summary>
   ''' Nothing is ignored. In legacy format mode an information message is shown and nothing is
   ''' inserted. Otherwise a non-empty string gets CR+LF appended unless it already ends with it, so
   ''' "PLAY" is inserted as "PLAY" followed by a line break. An empty string is passed to
   ''' InsertText unchanged.
   ''' </summary>
   Private Sub AddStringToCommandText(newString As String)
      If newString IsNot Nothing Then
         If UseLegacyCommandFormat Then
            MessageBox.Show(MyriadPlayoutCore6.My.Resources.PlayoutStringResources.AddingTextThisWayRequiresCurrentScriptEngineText, GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Information)
         Else
            If newString > "" Then
               If Not newString.EndsWith(ChrW(13) & ChrW(10)) Then newString &= ChrW(13) & ChrW(10)
            End If
            MediaCommandEditor.InsertText(newString)
         End If
      End If
   End Sub

#End Region

#Region "Objects and events"

   Private WithEvents _EditorHost As WindowsFormsHost

   Private Sub OpusProgressHandler(ByVal sender As Object, ByVal e As ProgressChangedEventArgs)
      If e IsNot Nothing Then
         ' IsNumberNear is called with a tolerance of 0, and the bar is only updated and redrawn
         ' when it reports the new percentage is not near the last stored one.
         If Not IsNumberNear(e.ProgressPercentage, _LastProgressPercent, 0) Then
            _LastProgressPercent = e.ProgressPercentage
            If _Progress IsNot Nothing Then _Progress.CurrentActionProgress = e.ProgressPercentage
            Refresh(ProgressProgressBar)
         End If
      End If
   End Sub

   Private Sub _AxEditor_BlockOperation(ByVal sender As Object, ByVal e As AxLanviVia._IAudioEditor2Events_BlockOperationEvent) Handles _AxEditor.BlockOperation
      ' The first block-operation event shows the bar, and later events only update the
      ' percentage.
      If Not _ProgressVisible Then DisplayProgressBar("")
      Progress.CurrentActionProgress = e.percent
   End Sub

   Private Sub _AxEditor_ChangeMarker(ByVal sender As Object, ByVal e As AxLanviVia._IAudioEditor2Events_ChangeMarkerEvent) Handles _AxEditor.ChangeMarker
      ' Does nothing while loading, outside audio mode, or while _EditorMarkersBeingUpdated is
      ' set, so marker changes made by code are not written back into the timings.
      If Not _IsLoading AndAlso _OpenEditorMode = EditMediaTypeEnum.Audio AndAlso Not _EditorMarkersBeingUpdated Then
         With _AxEditor.Editor.Markers
            .Num = e.num
            ' Position and length are clamped to 0..TotalSamples before being converted from
            ' samples to time.
            Dim ThisStart As Integer = ToRange(.Position, 0, _AxEditor.Editor.Position.TotalSamples)
            Dim ThisLength As Integer = ToRange(.Length, 0, _AxEditor.Editor.Position.TotalSamples)
            ' The marker's Note holds its timing ID, and Val returns 0 for a note that is not
            ' numeric.
            Dim ThisMarkerID As MediaItemTimingPointsEnum = Val(.Note)
            Dim ThisTimeStart = _AxEditor.GetTimeFromSamples(ThisStart)
            Dim ThisTimeLength = _AxEditor.GetTimeFromSamples(ThisLength)
            Select Case ThisMarkerID
               ' A Start marker changes no timing, but CheckTimings and SetTextEdited still run
               ' after the Select.
               Case MediaItemTimingPointsEnum.Start
               Case MediaItemTimingPointsEnum.Intro
                  _EditorUpdatingTiming = MediaItemTimingPointsEnum.Intro
                  _MediaItem.Intro.SetStartAndEnd(ThisTimeStart, ThisTimeStart + ThisTimeLength)
                  ' Keeps the extro starting after the intro: an intro ending at 12.50s with an
                  ' extro starting at 12.00s moves the extro start to 12.51s.
                  If _MediaItem.Intro.End > _MediaItem.Extro.Start Then _MediaItem.Extro.Start = _MediaItem.Intro.End.Add(TimeSpan.FromSeconds(0.01))
               Case MediaItemTimingPointsEnum.Talk
                  _EditorUpdatingTiming = MediaItemTimingPointsEnum.Talk
                  _MediaItem.Intro.Middle = ThisTimeStart

               Case MediaItemTimingPointsEnum.Outro
                  _EditorUpdatingTiming = MediaItemTimingPointsEnum.Outro
                  ' The outro runs from the marker to the end of the media, and the marker's
                  ' length is ignored.
                  _MediaItem.Extro.SetStartAndEnd(ThisTimeStart, _MediaItem.MediaLength.End)
               ' IDs 1000 to 1999 address Loops by ID minus 1000, so 1003 updates Loops(3). An
               ' index outside the list changes nothing.
               Case 1000 To 1999
                  _EditorUpdatingTiming = ThisMarkerID
                  Dim ThisIndex As Integer = ThisMarkerID - 1000
                  Dim ThisLengthNow = ThisTimeLength
                  If ThisIndex >= 0 And ThisIndex <= _MediaItem.Loops.Count - 1 Then
                     Dim ThisMediaTiming = _MediaItem.Loops(ThisIndex)
                     With ThisMediaTiming
                        .SetStartAndEnd(ThisTimeStart, ThisTimeStart + ThisLengthNow)
                     End With
                  End If
               ' IDs 2000 to 2999 address NowPlayingItems the same way, by ID minus 2000.
               Case 2000 To 2999
                  _EditorUpdatingTiming = ThisMarkerID
                  Dim ThisIndex As Integer = ThisMarkerID - 2000
                  Dim ThisLengthNow = ThisTimeLength
                  If ThisIndex >= 0 And ThisIndex <= _MediaItem.NowPlayingItems.Count - 1 Then
                     Dim ThisMediaTiming = _MediaItem.NowPlayingItems(ThisIndex)
                     With ThisMediaTiming
                        .SetStartAndEnd(ThisTimeStart, ThisTimeStart + ThisLengthNow)
                     End With
                  End If

               Case MediaItemTimingPointsEnum.Hook
                  _EditorUpdatingTiming = MediaItemTimingPointsEnum.Hook
                  _MediaItem.Hook.SetStartAndEnd(ThisTimeStart, ThisTimeStart + ThisTimeLength)
            End Select
            ' _EditorUpdatingTiming only holds the marker ID while the timing is being set, and is
            ' cleared before CheckTimings runs.
            _EditorUpdatingTiming = 0
            _MediaItem.CheckTimings()
            SetTextEdited()
         End With
      End If
   End Sub

   Private Sub _AxEditor_ChangePlayPosition(ByVal sender As Object, ByVal e As EventArgs) Handles _AxEditor.ChangePlayPosition
      With _AxEditor
         UpdateAudioPosition(.GetCurrentPosition, False)
      End With
   End Sub

   Private Sub _AxEditor_ChangePosition(ByVal sender As Object, ByVal e As EventArgs) Handles _AxEditor.ChangePosition
      With _AxEditor
         ' The position is only pushed when the editor Status is 0. The highlight is refreshed in
         ' every case.
         If .Status = 0 Then UpdateAudioPosition(.GetCurrentPosition, False)
      End With
      WaveHighlightChanged()
   End Sub

   Private Sub _AxEditor_EditorDoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles _AxEditor.EditorDoubleClick
      AudioSelectAll()
   End Sub

   ''' <summary>
   ''' Something (cut, paste, insert etc) modified the audio data. Set the times appropriately.
   ''' </summary>
   Private Sub _AxEditor_EndOperation(ByVal sender As Object, ByVal e As EventArgs) Handles _AxEditor.EndOperation
      ' _ProcessingEndOperation stops this handler running again while the steps below are still
      ' in progress. The order is: hide progress, recheck times, refresh position and highlight,
      ' then update the buttons.
      If _OpenEditorMode = EditMediaTypeEnum.Audio AndAlso Not _ProcessingEndOperation Then
         _ProcessingEndOperation = True
         HideProgressBar()
         CheckAndUpdateTimes(False)
         _AxEditor_ChangePosition(sender, Nothing)
         UpdateButtons()
         UpdateZoomButtons()
         _ProcessingEndOperation = False
      End If
   End Sub

   ''' <summary>
   ''' Play finished
   ''' </summary>
   Private Sub _AxEditor_EndPlay(ByVal sender As Object, ByVal e As EventArgs) Handles _AxEditor.EndPlay
      ' Resets the meters to zero, marks the transport as stopped and refreshes the position.
      CurrentLevels = New LevelsStructure(0, 0)
      TransportStatus = SmoothEditTransportStatusEnum.StopIt
      UpdateButtons()
      _AxEditor_ChangePosition(sender, Nothing)
   End Sub

   Private Sub _AxEditor_VUMeter(ByVal sender As Object, ByVal e As AxLanviVia._IAudioEditor2Events_MeterEvent) Handles _AxEditor.VUMeter
      ' The levels are treated as decibels and converted to a percentage of a 16-bit full scale:
      ' 100 × 10^(dB/20) / 32768. A level of 90.3 gives about 99.9%. A level of 0, which is forced
      ' when Status is 0, gives about 0.003%, not exactly 0.
      Const MaxL = 32768
      With _AxEditor
         If .Status = 0 Then
            e.levelLeft = 0
            e.levelRight = 0
         End If
         Dim LevelL As Double = 100 * ((10 ^ (e.levelLeft / 20)) / MaxL)
         Dim LevelR As Double = 100 * ((10 ^ (e.levelRight / 20)) / MaxL)
         Dim ThisLevel As New LevelsStructure(LevelL, LevelR)
         CurrentLevels = ThisLevel
         ' When Status is 2, the meter event also drives the position display from the current
         ' sample position.
         If .Status = 2 Then
            With _AxEditor.Editor.Position
               UpdateAudioPosition(_AxEditor.GetTimeFromSamples(.CurrentPosition), False)
            End With
         End If
      End With
   End Sub

#End Region

#Region "Zoom"

   Private Sub WaveFormDisplay_CurrentViewChangedEvent(ByVal sender As WaveformDisplay, ByVal e As WaveformDisplay.SampleRangeChangedEventArgs) Handles WaveformDisplayView.CurrentViewChangedEvent
      UpdateZoomButtons()
   End Sub

   Private Sub WaveFormDisplay_CurrentViewMouseDown(sender As Object, e As System.Windows.Input.MouseButtonEventArgs) Handles WaveformDisplayView.CurrentViewMouseDown
      If e.ChangedButton = Input.MouseButton.Right Then
         ' Remembers where the highlight started when the right button went down.
         _RightMouseDownPosition = WaveformDisplayView.HighlightStartTime
      End If
   End Sub

   Private Sub WaveFormDisplay_MouseDoubleClick(sender As Object, e As System.Windows.Input.MouseButtonEventArgs) Handles WaveformDisplayView.MouseDoubleClick
      If e.ChangedButton = Input.MouseButton.Left Then
         AudioSelectAll()
      End If
   End Sub

   Private Sub WaveFormDisplay_MouseDown(sender As Object, e As System.Windows.Input.MouseButtonEventArgs) Handles WaveformDisplayView.MouseDown
      ' Gives the waveform keyboard focus on any mouse press.
      WaveformDisplayView.Focus()
   End Sub

#End Region

   Public ReadOnly Property OpenFullEditCommand As DelegateCommand
      Get
         Return _OpenFullEditCommand
      End Get
   End Property

   ''' <summary>
   ''' The checks run in order, so the ViewModel?. null test comes before
   ''' ContentTypeIsFullyEditableAudio is read. Editing is blocked during an editor action, while
   ''' working or loading, when there is no media item, or when the content is not fully editable
   ''' audio.
   ''' </summary>
   Private Function CanExecuteOpenFullEdit() As Boolean
      Dim result As Boolean
      If _EditorDoingAction Then
         result = False
      ElseIf IsWorking Or IsLoading Then
         result = False
      ElseIf ViewModel?.MediaItem Is Nothing Then
         result = False
      ElseIf Not ViewModel.ContentTypeIsFullyEditableAudio Then
         result = False
      Else
         result = True
      End If
      Return result
   End Function

   Public Property ScanWaveformCommand As DelegateCommand

   ''' <summary>
   ''' A scan is blocked while one is already running, during an editor action, or when the content
   ''' does not exist. With no peak file a scan is allowed, and a peak file that is still scanning
   ''' blocks it.
   ''' </summary>
   Private Function CanScanWaveform() As Boolean
      If _ScanningWaveform Then Return False
      If _EditorDoingAction Then Return False
      If _MediaItem Is Nothing OrElse _MediaItem.ContentExists = ContentExistsEnum.DoesNotExist Then Return False
      If _PeakFile Is Nothing Then Return True
      If _PeakFile.Scanning Then Return False
      Return True
   End Function

#Region "Positioning"

   Private Sub SimplePositionProgressBar_MouseDown(sender As Object, e As System.Windows.Input.MouseButtonEventArgs) Handles SimplePositionProgressBar.MouseDown
      ' A press is forwarded to the move handler, so a single click seeks immediately.
      SimplePositionProgressBar_MouseMove(sender, e)
   End Sub

   Private Sub SimplePositionProgressBar_MouseMove(sender As Object, e As System.Windows.Input.MouseEventArgs) Handles SimplePositionProgressBar.MouseMove
      ' Seeks while either the left or the right button is held, and does nothing once the player
      ' has finished.
      If e.LeftButton <> Input.MouseButtonState.Released Or e.RightButton <> Input.MouseButtonState.Released Then
         If _Player IsNot Nothing Then
            If _Player.State.Status <> MyriadMediaEngineCore6.MediaPlayerState.StatusEnum.Finished Then
               Dim ThisBar = TryCast(sender, System.Windows.Controls.ProgressBar)
               If ThisBar IsNot Nothing Then
                  Dim ThisX = e.GetPosition(ThisBar).X
                  ' The click's X offset becomes a percentage of the bar's width: 150 pixels on a
                  ' 600-pixel bar seeks to 25%.
                  Dim ThisPercent As Double = 100 * ThisX / ThisBar.ActualWidth
                  _Player.SeekActualPercentAsync(ThisPercent, MyriadMediaEngineCore6.MediaPlayerState.PlayerEventArgs.ActionSourceEnum.FromUser)
               End If
            End If
         End If
      End If
   End Sub

#End Region

   ''' <summary>
   ''' The player is declared WithEvents so its events can be handled in this class, and it is
   ''' exposed read-only through Player.
   ''' </summary>
   Private WithEvents _Player As MediaPlayerLocal

   Public ReadOnly Property Player As MediaPlayerLocal
      Get
         Return _Player
      End Get
   End Property

End Class
