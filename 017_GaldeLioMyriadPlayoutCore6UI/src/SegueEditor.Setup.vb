Imports System.ComponentModel
Imports GaldeLio.Common6
Imports GaldeLio.Multimedia6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadMediaEngineCore6

Partial Public Class SegueEditor

#Region "Setup"

    ''' <summary>
    ''' Hands the editor the station's database and log, and the engine it previews and records
    ''' segues on (an engine of its own in segue edit mode, on the station's media engine).
    ''' </summary>
    Public Sub Initialise(database As MyriadDatabase, log As ILog, previewQae As QnxtAudioEngine, stationId As Integer, attributesStationId As Integer, remoteMode As Boolean)
        _MyriadDatabase = database
        _Media = database?.Media
        _Log = log
        _PreviewQae = previewQae
        _PreviewMediaEngine = previewQae?.MediaEngine
        _RemoteMode = remoteMode
        Me.StationId = stationId
        Me.AttributesStationId = attributesStationId
        NotifyPropertiesChanged()
    End Sub

#End Region

#Region "Progress"

    Private _Progress As ProgressClass
    ''' <summary>
    ''' The progress of the work in hand (saving a recording, scanning waveforms); Nothing when idle.
    ''' </summary>
    Public Property Progress As ProgressClass
        Get
            Return _Progress
        End Get
        Set(value As ProgressClass)
            If _Progress IsNot value Then
                _Progress = value
                NotifyPropertyChanged(NameOf(Progress))
            End If
        End Set
    End Property

    ' The copy of a new recording reports its scan and its copy as two steps of the progress.
    Private Sub MediaFile_ScanAudioStartEvent(sender As Object, e As CancelEventArgs)
        Progress?.AddAction(My.Resources.PlayoutStringResources.ScanningRecordingText)
        If Progress IsNot Nothing Then e.Cancel = Progress.Cancel
    End Sub

    Private Sub MediaFile_AddAudioStartEvent(sender As Object, e As CancelEventArgs)
        Progress?.AddAction(My.Resources.PlayoutStringResources.ProcessingText)
        If Progress IsNot Nothing Then e.Cancel = Progress.Cancel
    End Sub

    Private Sub MediaFile_ScanAudioProgressEvent(sender As Object, e As CopyAudioFileBase.ProgressCancelEventArgs)
        If Progress Is Nothing Then Return
        ' A negative percentage asks for a silence trim at the end; the progress shown is its size.
        Progress.CurrentActionProgress = Math.Abs(e.ProgressPercentage)
        e.Cancel = Progress.Cancel
    End Sub

    Private Sub MediaFile_ScanAudioEndEvent(sender As Object, e As EventArgs)
        If Progress IsNot Nothing Then Progress.CurrentActionProgress = 100
    End Sub

#End Region

#Region "Waveforms and the engine's current item"

    ''' <summary>
    ''' An item whose audio is there needs its peak file read when it has none yet, or when the
    ''' one it has no longer matches the audio.
    ''' </summary>
    Private Function SegueItemNeedsPeakFile(item As SegueEditorItem, peakFile As PeakFile) As Boolean
        If item?.LogItem?.MediaItem Is Nothing Then Return False
        If peakFile Is Nothing Then Return True
        Return item.PeakFileScanNeeded
    End Function

    ''' <summary>
    ''' The preview engine moved on to an item: the editor follows it with its current item, and
    ''' the segue item shows the engine item that plays it.
    ''' </summary>
    Private Sub _PreviewQae_ActiveItemPromotedEvent(sender As QnxtAudioEngine, e As QaeBase.QaeItemEventArgs) Handles _PreviewQae.ActiveItemPromotedEvent
        Dim reference = If(e?.Item?.LogItem?.Reference, 0)
        If reference = 0 Then Return
        Dim index = SegueItems.ToList.FindIndex(Function(s) s.LogItem IsNot Nothing AndAlso s.LogItem.Reference = reference)
        If index < 0 Then Return
        If SegueItems(index).QaeLogItemViewModel IsNot Nothing Then SegueItems(index).QaeLogItemViewModel.QaeItem = e.Item
        _QaeCurrentItemSegueItemIndex = index
        _QaeCurrentItem = TryCast(e.Item, QaeMediaItem)
        NotifyPropertyChanged(NameOf(QaeCurrentItem))
        NotifyPropertyChanged(NameOf(CanStartNextItem))
    End Sub

#End Region

#Region "Next item, split voice tracks, notes"

    ''' <summary>
    ''' Asks the preview engine to play the segue item after the current one now (the next button).
    ''' </summary>
    Private Async Function StartNextItemAsync() As Task
        Await Task.Yield()
        Dim nextIndex = _QaeCurrentItemSegueItemIndex + 1
        If _PreviewQae?.ActiveItems Is Nothing OrElse nextIndex <= 0 OrElse nextIndex >= SegueItems.Count Then Return
        Dim reference = If(SegueItems(nextIndex).LogItem?.Reference, 0)
        If reference = 0 Then Return
        Dim nextQaeItem = _PreviewQae.ActiveItems.GetAllItems().FirstOrDefault(Function(q) q.LogItem IsNot Nothing AndAlso q.LogItem.Reference = reference)
        If nextQaeItem Is Nothing Then Return
        UpdateUserLastActive()
        nextQaeItem.RequestToBePlayed(QnxtAudioEngine.QaeGoReasonEnum.ManualGo)
    End Function

    ''' <summary>
    ''' A split voice track records paused until its item starts in the preview engine: the start
    ''' punches the recording in.
    ''' </summary>
    Private Sub SplitVTQaeItem_ItemStateChanged(sender As QaeBaseItem, e As QaeBaseItem.StateChangeEventArgs)
        If e Is Nothing OrElse Status <> StatusEnum.Recording Then Return
        Select Case e.ChangeType
            Case QaeBaseItem.StateChangeEventArgs.ChangeTypeEnum.STARTED_EVENT
                Recorder?.ResumeRecording(MediaRecorderAudio.RecorderEventArgs.ActionSourceEnum.SegueEditor)
            Case QaeBaseItem.StateChangeEventArgs.ChangeTypeEnum.Completed
                RemoveHandler sender.StateChangeEvent, AddressOf SplitVTQaeItem_ItemStateChanged
        End Select
    End Sub

    ''' <summary>
    ''' The notes (the script) of the segue's voice track, for the view to show.
    ''' </summary>
    Public ReadOnly Property VoiceTrackNotes As ObjectModel.ObservableCollection(Of ItemNote)
        Get
            Return SegueItems.FirstOrDefault(Function(s) s.LogItem IsNot Nothing AndAlso s.LogItem.ItemType = MyriadItemTypes.VoiceTrack)?.LogItem.Notes
        End Get
    End Property

    Private Sub UpdateNotesDisplay()
        NotifyPropertyChanged(NameOf(VoiceTrackNotes))
    End Sub

#End Region

End Class
