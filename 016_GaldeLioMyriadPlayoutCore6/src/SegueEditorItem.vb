Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Threading
Imports GaldeLio.Multimedia6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadMediaEngineCore6

''' <summary>
''' One item of a segue as the segue editor shows and edits it: the log item (through its view
''' item), where it starts and ends in the segue, its peak file and the volume points the editor
''' places on it. The points are kept in the item's own time, as the log item stores them.
''' </summary>
Public Class SegueEditorItem
    Implements INotifyPropertyChanged

#Region "Types"

    ''' <summary>
    ''' What a drag in the editor moves.
    ''' </summary>
    Public Enum DragType
        None
        StartOffset
        ExtroOffset
        VolumePoint
    End Enum

    ''' <summary>
    ''' How the volume line of an item is drawn.
    ''' </summary>
    Public Enum VectorModeType
        None
        Volume
    End Enum

    ''' <summary>
    ''' One part of the item's waveform (the fade in, the middle, the fade out); each part draws
    ''' from the item's peak file.
    ''' </summary>
    Public Class WaveformPart
        Private ReadOnly _Owner As SegueEditorItem

        Public Sub New(owner As SegueEditorItem)
            _Owner = owner
        End Sub

        ''' <summary>
        ''' Makes sure the item has the peak file of its current audio, scanning the audio when
        ''' its peak file is missing or out of date.
        ''' </summary>
        Public Sub CreateCurrentPeaksFile()
            Dim audioFile = _Owner.LogItem?.MediaItem?.MediaLocation
            If String.IsNullOrEmpty(audioFile) OrElse Not IO.File.Exists(audioFile) Then Return
            SyncLock _Owner._PeakFileLock
                If _Owner.PeakFile IsNot Nothing AndAlso Not _Owner.PeakFileScanNeeded Then Return
                Dim peak As New PeakFile
                If peak.ScanAudioFile(audioFile) = PeakFile.PeakFileErrorEnum.Ok Then _Owner.PeakFile = peak
            End SyncLock
        End Sub
    End Class

#End Region

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    Protected Sub NotifyPropertyChanged(propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

    Private Sub SetNotifying(Of T)(ByRef field As T, value As T, propName As String)
        If Not Equals(field, value) Then
            field = value
            NotifyPropertyChanged(propName)
        End If
    End Sub

    Private ReadOnly _PeakFileLock As New Object

    Public Sub New(viewItem As QaeLogItemViewModel)
        _QaeLogItemViewModel = viewItem
        FadeInItem = New WaveformPart(Me)
        MiddleItem = New WaveformPart(Me)
        FadeOutItem = New WaveformPart(Me)
        DisplayLength = If(viewItem?.LogItem?.TotalLength, TimeSpan.Zero)
        UpdateOriginalsFromLogItem()
    End Sub

#Region "Item"

    Private ReadOnly _QaeLogItemViewModel As QaeLogItemViewModel
    Public ReadOnly Property QaeLogItemViewModel As QaeLogItemViewModel
        Get
            Return _QaeLogItemViewModel
        End Get
    End Property

    Public ReadOnly Property LogItem As LogItem
        Get
            Return _QaeLogItemViewModel?.LogItem
        End Get
    End Property

    ''' <summary>
    ''' An item copied from another log is shown but not saved back.
    ''' </summary>
    Public Property IsCopy As Boolean

    Public ReadOnly Property IsSweeper As Boolean
        Get
            Return If(LogItem?.MediaItem?.IsSweeper, False)
        End Get
    End Property

    ''' <summary>
    ''' The item has started in the engine that plays the segue.
    ''' </summary>
    Public ReadOnly Property HasStarted As Boolean
        Get
            Dim qaeItem = _QaeLogItemViewModel?.QaeItem
            Return qaeItem IsNot Nothing AndAlso qaeItem.HasStarted <> QaeItemHasStartedEnum.NotStarted
        End Get
    End Property

    ''' <summary>
    ''' The item after this one has started in the engine that plays the segue.
    ''' </summary>
    Public ReadOnly Property NextItemStarted As Boolean
        Get
            Return If(_QaeLogItemViewModel?.QaeItem?.IsNextItemStarted, False)
        End Get
    End Property

    ''' <summary>
    ''' The placeholder settings of a voice link placeholder; Nothing for any other item.
    ''' </summary>
    Public ReadOnly Property VoiceTrackPlaceholderParams As VoiceTrackPlaceholderParams
        Get
            If LogItem Is Nothing OrElse Not LogItem.IsVoiceLinkPlaceholder Then Return Nothing
            Return VoiceTrackPlaceholderParams.ReadFromLogItem(LogItem)
        End Get
    End Property

    ''' <summary>
    ''' The media list of a voice track shared by several stations: one item per station.
    ''' </summary>
    Public Property PerStationMediaListItem As MediaItem

    Public Function GetPerStationMediaItem(stationId As Integer) As MediaItem
        Return PerStationMediaListItem?.RelatedMediaItems?.FirstOrDefault(Function(m) m.RelatedMediaItemStationId = stationId)
    End Function

    ''' <summary>
    ''' The item's media (of the kind given) went away, a recording abandoned: it shows as an item
    ''' with no audio until the segue is read again.
    ''' </summary>
    Public Sub MediaRemove(disposition As MediaItem.MediaDispositionEnum)
        If LogItem?.MediaItem Is Nothing Then Return
        LogItem.MediaItem.ContentExists = ContentExistsEnum.DoesNotExist
        PeakFile = Nothing
        DisplayLength = TimeSpan.Zero
        NotifyPropertyChanged(NameOf(LogItem))
    End Sub

    ''' <summary>
    ''' The recorder while this item is being recorded (a media recorder view model), else Nothing.
    ''' </summary>
    Private _RecorderViewModel As Object
    Public Property RecorderViewModel As Object
        Get
            Return _RecorderViewModel
        End Get
        Set(value As Object)
            SetNotifying(_RecorderViewModel, value, NameOf(RecorderViewModel))
        End Set
    End Property

    Private _ShowCanChangeChainTypeButton As Boolean
    Public Property ShowCanChangeChainTypeButton As Boolean
        Get
            Return _ShowCanChangeChainTypeButton
        End Get
        Set(value As Boolean)
            SetNotifying(_ShowCanChangeChainTypeButton, value, NameOf(ShowCanChangeChainTypeButton))
        End Set
    End Property

    Private _ShowEditableVolumePoints As Boolean = True
    Public Property ShowEditableVolumePoints As Boolean
        Get
            Return _ShowEditableVolumePoints
        End Get
        Set(value As Boolean)
            SetNotifying(_ShowEditableVolumePoints, value, NameOf(ShowEditableVolumePoints))
        End Set
    End Property

    ''' <summary>
    ''' The chain type and extro the item had when the segue was read, for undoing edits.
    ''' </summary>
    Public Property OriginalChainType As LogItemChainTypeEnum
    Public Property OriginalExtroOffset As TimeSpan

    Public Sub UpdateOriginalsFromLogItem()
        If LogItem Is Nothing Then Return
        OriginalChainType = LogItem.ChainType
        OriginalExtroOffset = LogItem.ExtroOffset
        VolumeInstructionPointSemaphore.Wait()
        Try
            VolumeInstructionPoints.Clear()
            If LogItem.VolumePoints IsNot Nothing Then VolumeInstructionPoints.AddRange(LogItem.VolumePoints)
        Finally
            VolumeInstructionPointSemaphore.Release()
        End Try
        CreateVolumeInstructionsFromPoints()
    End Sub

#End Region

#Region "Timing in the segue"

    Private _IndexInSegue As Integer
    Public Property IndexInSegue As Integer
        Get
            Return _IndexInSegue
        End Get
        Set(value As Integer)
            SetNotifying(_IndexInSegue, value, NameOf(IndexInSegue))
        End Set
    End Property

    Private _StartTimeInSegue As TimeSpan
    Public Property StartTimeInSegue As TimeSpan
        Get
            Return _StartTimeInSegue
        End Get
        Set(value As TimeSpan)
            SetNotifying(_StartTimeInSegue, value, NameOf(StartTimeInSegue))
        End Set
    End Property

    Private _EndTimeInSegue As TimeSpan
    Public Property EndTimeInSegue As TimeSpan
        Get
            Return _EndTimeInSegue
        End Get
        Set(value As TimeSpan)
            SetNotifying(_EndTimeInSegue, value, NameOf(EndTimeInSegue))
        End Set
    End Property

    Private _ExtroTimeInSegue As TimeSpan
    Public Property ExtroTimeInSegue As TimeSpan
        Get
            Return _ExtroTimeInSegue
        End Get
        Set(value As TimeSpan)
            SetNotifying(_ExtroTimeInSegue, value, NameOf(ExtroTimeInSegue))
        End Set
    End Property

    ''' <summary>
    ''' Where, from the item's start, its first action (the point a preview starts before) is.
    ''' </summary>
    Public Property FirstActionTime As TimeSpan

    Private _DisplayLength As TimeSpan
    ''' <summary>
    ''' The length the item is drawn with: its audio, or the recorded length while recording.
    ''' </summary>
    Public Property DisplayLength As TimeSpan
        Get
            Return _DisplayLength
        End Get
        Set(value As TimeSpan)
            SetNotifying(_DisplayLength, value, NameOf(DisplayLength))
        End Set
    End Property

    Private _ItemWillBeSwept As Boolean
    Public Property ItemWillBeSwept As Boolean
        Get
            Return _ItemWillBeSwept
        End Get
        Set(value As Boolean)
            SetNotifying(_ItemWillBeSwept, value, NameOf(ItemWillBeSwept))
        End Set
    End Property

#End Region

#Region "Waveform"

    Public ReadOnly Property FadeInItem As WaveformPart
    Public ReadOnly Property MiddleItem As WaveformPart
    Public ReadOnly Property FadeOutItem As WaveformPart

    Private _PeakFile As PeakFile
    Public Property PeakFile As PeakFile
        Get
            Return _PeakFile
        End Get
        Set(value As PeakFile)
            If _PeakFile IsNot value Then
                _PeakFile = value
                NotifyPropertyChanged(NameOf(PeakFile))
                NotifyPropertyChanged(NameOf(PeakFileScanNeeded))
            End If
        End Set
    End Property

    ''' <summary>
    ''' The item's audio has no valid peak file yet, so one must be scanned before it is drawn.
    ''' </summary>
    Public ReadOnly Property PeakFileScanNeeded As Boolean
        Get
            Dim audioFile = LogItem?.MediaItem?.MediaLocation
            If String.IsNullOrEmpty(audioFile) Then Return False
            Return Not PeakFile.CheckPeakFileValid(audioFile)
        End Get
    End Property

#End Region

#Region "Volume points"

    Public ReadOnly VolumeInstructionPointSemaphore As New SemaphoreSlim(1)

    ''' <summary>
    ''' The points as edited, in the item's own time.
    ''' </summary>
    Public Property VolumeInstructionPoints As New List(Of MediaVolumePoint)

    ''' <summary>
    ''' The points the view draws, in position order (made from VolumeInstructionPoints).
    ''' </summary>
    Public ReadOnly Property VolumeInstructions As New ObservableCollection(Of MediaVolumePoint)

    Public Function GetVolumePoint(reference As Integer) As MediaVolumePoint
        If VolumeInstructionPoints Is Nothing OrElse VolumeInstructionPoints.Count = 0 Then Return Nothing
        Return VolumeInstructionPoints.ToList.FirstOrDefault(Function(v) v IsNot Nothing AndAlso v.Reference = reference)
    End Function

    Public Function HasVolumePoint(reference As MediaVolumePoint.ReferenceEnum) As Boolean
        Return GetVolumePoint(reference) IsNot Nothing
    End Function

    ''' <summary>
    ''' Takes the first point with this reference out of the list and returns it (Nothing when
    ''' there is none).
    ''' </summary>
    Public Function RemoveVolumeInstructionPoint(reference As Integer) As MediaVolumePoint
        Dim point = GetVolumePoint(reference)
        If point IsNot Nothing Then VolumeInstructionPoints.Remove(point)
        Return point
    End Function

    ''' <summary>
    ''' A point the user placed or moved (not generated by the segue rules).
    ''' </summary>
    Public ReadOnly Property HasAnyEditedVolumeInstructionPoints As Boolean
        Get
            If VolumeInstructionPoints Is Nothing Then Return False
            Return VolumeInstructionPoints.ToList.Any(Function(v) v IsNot Nothing AndAlso Not v.IsAutoGenerated)
        End Get
    End Property

    Public Function HasAnyEditedVolumeInstructionPointsByType(pointType As MediaVolumePoint.PointTypeEnum) As Boolean
        If VolumeInstructionPoints Is Nothing Then Return False
        Return VolumeInstructionPoints.ToList.Any(Function(v) v IsNot Nothing AndAlso v.PointType = pointType AndAlso Not v.IsAutoGenerated)
    End Function

    ''' <summary>
    ''' Marks every point of the type as generated by the rules (or as the user's), so the next
    ''' timing pass may move it (or leaves it).
    ''' </summary>
    Public Sub SetAllPointsByTypeAutoGeneratedBySyncLock(pointType As MediaVolumePoint.PointTypeEnum, isAutoGenerated As Boolean)
        SyncLock VolumeInstructionPoints
            For Each point In VolumeInstructionPoints.Where(Function(v) v IsNot Nothing AndAlso v.PointType = pointType)
                point.IsAutoGenerated = isAutoGenerated
            Next
        End SyncLock
    End Sub

    Public Sub CreateVolumeInstructionsFromPoints()
        Dim points = If(VolumeInstructionPoints?.Where(Function(v) v IsNot Nothing).OrderBy(Function(v) v.Position).ToList, New List(Of MediaVolumePoint))
        VolumeInstructions.Clear()
        For Each point In points
            VolumeInstructions.Add(point)
        Next
        NotifyPropertyChanged(NameOf(VolumeInstructions))
    End Sub

    ''' <summary>
    ''' Writes the edited points into the log item, which saves them with the segue.
    ''' </summary>
    Public Async Function SetVolumePointsIntoLogItemAsync() As Task
        Await Task.Yield()
        If LogItem Is Nothing Then Return
        LogItem.VolumePoints = VolumeInstructionPoints.Where(Function(v) v IsNot Nothing).OrderBy(Function(v) v.Position).ToList
    End Function

    ''' <summary>
    ''' Drops the points and the drawn instructions, leaving the log item's stored points alone.
    ''' </summary>
    Public Sub ClearVolumeInstructions()
        VolumeInstructionPoints.Clear()
        CreateVolumeInstructionsFromPoints()
    End Sub

    Private _WaveFormDisplayScaleFactor As Double = 1.0
    ''' <summary>
    ''' How much of the drawn length the audio fills: its length over the display length (1 while
    ''' either is unknown).
    ''' </summary>
    Public ReadOnly Property WaveFormDisplayScaleFactor As Double
        Get
            Return _WaveFormDisplayScaleFactor
        End Get
    End Property

    Public Sub UpdateWaveFormDisplayScaleFactor()
        Dim audioLength = If(LogItem?.MediaItem?.TotalLength, TimeSpan.Zero)
        Dim factor = If(audioLength > TimeSpan.Zero AndAlso DisplayLength > TimeSpan.Zero, audioLength.Ticks / CDbl(DisplayLength.Ticks), 1.0)
        SetNotifying(_WaveFormDisplayScaleFactor, factor, NameOf(WaveFormDisplayScaleFactor))
    End Sub

    ''' <summary>
    ''' Drops every point, in the editor and in the log item.
    ''' </summary>
    Public Sub ResetVolumeInstructions()
        VolumeInstructionPoints.Clear()
        If LogItem IsNot Nothing Then LogItem.VolumePoints = New List(Of MediaVolumePoint)
        CreateVolumeInstructionsFromPoints()
    End Sub

#End Region

    Public Overrides Function ToString() As String
        Return If(LogItem?.ToString, MyBase.ToString())
    End Function

End Class
