Imports System.ComponentModel
Imports AxLanviVia

Public Class PSQAudioEditorAx
    Implements INotifyPropertyChanged


    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
    End Sub

    Public Event PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Implements INotifyPropertyChanged.PropertyChanged
    Protected Friend Sub NotifyPropertyChanged(propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

    Public Enum PlayModeEnum
        ' ReSharper disable once UnusedMember.Global
        <Description("Play selected")> NormalPlay = 1
        ' ReSharper disable once UnusedMember.Global
        <Description("Play through")> PlayToEnd = 2
        ' ReSharper disable once UnusedMember.Global
        <Description("Play looped")> PlayLooped = 3
        ' Names the editor's callers use: a selection, a from-to range and the edit mode play the
        ' selected part; precise play starts on the point sought and plays through.
        Selection = NormalPlay
        psFromTo = NormalPlay
        Edit = NormalPlay
        precise = PlayToEnd
    End Enum

    Public Enum PSQAudioEditorStatus
        None = 0
        Play = 1
        Record = 2
        Open = 3
        Save = 4
        Pause = 5
        CopyGetOrPut = 6
        CopyToClipboard = 7
        PasteFromFile = 10
        Mix = 11
        MixFromFile = 12
        ConvertSampleType = 20
        Resample = 30
        PitchShift = 31
        TimeStretch = 32
        Trim = 35
        DeleteSilence = 36
        InsertSilence = 37
        AddNoise = 38
        MixStereoChannels = 39
        Silence = 40
        Reverse = 41
        Invert = 42
        Amplify = 43
        Fade = 44
        Normalize = 45
        Vibrato = 46
        Envelope = 47
        Compressor = 48
        Expander = 49
        Delay = 50
        Flanger = 51
        Chorus = 52
        Phaser = 53
        Reverb = 54
        LowPassFilter = 55
        HighPassFilter = 56
        BandPassFilter = 57
        NotchFilter = 58
        PeakEQFilter = 59
        Equalizer = 60
        LowShelfFilter = 61
        HighShelfFilter = 62
        FFTFilter = 63
        FIRFilter = 64
        ' Names the editor's callers use: no operation running is both Stopped and Closed.
        Stopped = None
        Closed = None
        Playing = Play
        Recording = Record
        Paused = Pause
        Busy = 65
        saeStop = None
        Empty = None
        Unknown = None
        NoSoundfileExists = None
        psEDITOR_IS_PLAY = Play
        psEDITOR_IS_PAUSE = Pause
        PSQAudioEditorStatusPlay = Play
        ' The cue and full-edit modes have a sound open and idle.
        PSQAE_MODE_CUE = Open
        PSQAE_MODE_FULLEDIT = Open
    End Enum

    Public ReadOnly Property Editor() As AxAudioEditor2
        Get
            ' Calls made through this control directly bypass the checks in this wrapper.
            Return ctlEditor
        End Get
    End Property

    ''' <summary>
    ''' Each handler below re-raises the editor's event with the original sender, which is the
    ''' embedded editor control, not this panel.
    ''' </summary>
    Public Event BlockOperation(sender As Object, e As _IAudioEditor2Events_BlockOperationEvent)

    Private Sub ctlEditor_BlockOperation(sender As Object, e As _IAudioEditor2Events_BlockOperationEvent) Handles ctlEditor.BlockOperation
        RaiseEvent BlockOperation(sender, e)
    End Sub

    Public Event ChangeMarker(sender As Object, e As _IAudioEditor2Events_ChangeMarkerEvent)

    Private Sub ctlEditor_ChangeMarker(sender As Object, e As _IAudioEditor2Events_ChangeMarkerEvent) Handles ctlEditor.ChangeMarker
        RaiseEvent ChangeMarker(sender, e)
    End Sub

    Public Event ChangePlayPosition(sender As Object, e As EventArgs)

    Private Sub ctlEditor_ChangePlayPosition(sender As Object, e As EventArgs) Handles ctlEditor.ChangePlayPosition
        RaiseEvent ChangePlayPosition(sender, e)
    End Sub

    Public Event ChangePosition(sender As Object, e As EventArgs)

    Private Sub ctlEditor_ChangePosition(sender As Object, e As EventArgs) Handles ctlEditor.ChangePosition
        RaiseEvent ChangePosition(sender, e)
    End Sub

    Public Event EditorDoubleClick(sender As Object, e As EventArgs)

    Private Sub ctlEditor_DblClick(sender As Object, e As EventArgs) Handles ctlEditor.DblClick
        RaiseEvent EditorDoubleClick(sender, e)
    End Sub

    Public Event EndOperation(sender As Object, e As EventArgs)

    Private Sub ctlEditor_EndOperation(sender As Object, e As EventArgs) Handles ctlEditor.EndOperation
        RaiseEvent EndOperation(sender, e)
    End Sub

    Public Event EndPlay(sender As Object, e As EventArgs)

    Private Sub ctlEditor_EndPlay(sender As Object, e As EventArgs) Handles ctlEditor.EndPlay
        RaiseEvent EndPlay(sender, e)
    End Sub

    Public Event MarkerClick(sender As Object, e As _IAudioEditor2Events_MarkerClickEvent)

    Private Sub ctlEditor_MarkerClick(sender As Object, e As _IAudioEditor2Events_MarkerClickEvent) Handles ctlEditor.MarkerClick
        RaiseEvent MarkerClick(sender, e)
    End Sub

    Public Event VUMeter(sender As Object, e As _IAudioEditor2Events_MeterEvent)

    Private Sub ctlEditor_Meter(sender As Object, e As _IAudioEditor2Events_MeterEvent) Handles ctlEditor.Meter
        RaiseEvent VUMeter(sender, e)
    End Sub

    Public ReadOnly Property Status As PSQAudioEditorStatus
        Get
            If ctlEditor Is Nothing Then
                Return PSQAudioEditorStatus.None
            Else
                ' Reading Status from the ActiveX control can throw. Any failure reports None, the
                ' same as when there is no control.
                Try
                    Return CType(ctlEditor.Status, PSQAudioEditorStatus)
                Catch ex As Exception
                    Return PSQAudioEditorStatus.None
                End Try
            End If
        End Get
    End Property

    ''' <summary>Use the Global Volume Property for setting during Stop/Play</summary>
    ' ReSharper disable once UnusedMember.Global
    Public Sub Play()
        ctlEditor.Play()
    End Sub

    ' ReSharper disable once UnusedMember.Global
    Public Sub Play(playType As LanviVia.PlayTypeConstants)
        ctlEditor.Play(playType)
    End Sub

    Public Sub Pause()
        ctlEditor.Pause()
    End Sub

    Public Sub [Continue]()
        ctlEditor.Continue()
    End Sub

    Public Sub [Stop]()
        ctlEditor.Stop()
    End Sub

    Public Function GetTotalLength() As TimeSpan
        Dim liPosition = ctlEditor.Position
        ' The value from SamplesToSec is read as milliseconds, matching GetSamplesFromTime, which
        ' passes milliseconds in.
        Return TimeSpan.FromMilliseconds(liPosition.SamplesToSec(liPosition.TotalSamples))
    End Function

    Public Function GetCurrentPosition() As TimeSpan
        Dim liPosition = ctlEditor.Position
        Return TimeSpan.FromMilliseconds(liPosition.SamplesToSec(liPosition.CurrentPosition))
    End Function

    Public Function GetSamplesFromTime(time As TimeSpan) As Integer
        ' The time is passed as whole milliseconds. CInt rounds half to even, so 2.5 ms becomes 2,
        ' and it throws OverflowException beyond Int32.MaxValue ms, about 24.8 days.
        Return ctlEditor.Position.SecToSamples(CInt(time.TotalMilliseconds))
    End Function

    Public Function GetTimeFromSamples(samples As Integer) As TimeSpan
        Return TimeSpan.FromMilliseconds(ctlEditor.Position.SamplesToSec(samples))
    End Function

    Public Sub SetSelection(startTime As TimeSpan, duration As TimeSpan)

        ' A negative duration leaves the selection unchanged. A zero duration selects an empty
        ' range at startTime.
        If duration < TimeSpan.Zero Then Return
        Dim liPosition = ctlEditor.Position
        liPosition.Selected = True
        liPosition.StartSelect = GetSamplesFromTime(startTime)
        ' The end is computed from start plus duration. For example, a start of 10 s and a
        ' duration of 5 s end at the sample for 15000 ms.
        liPosition.EndSelect = GetSamplesFromTime(startTime + duration)
    End Sub

    ' ReSharper disable once UnusedMember.Global
    Public Sub SelectAll()
        Dim liPosition = ctlEditor.Position
        liPosition.Selected = True
        liPosition.StartSelect = 0
        ' The selection spans the whole audio, from sample 0 to TotalSamples.
        liPosition.EndSelect = liPosition.TotalSamples
    End Sub

    ''' <summary>
    '''  sets the current marker to the specific marker and returns the CurrentMarker Index
    ''' </summary>
    ''' <param name="noteId"></param>
    Public Function SetToMarker(noteId As Integer) As Integer
        ' Selecting each marker through Num is the only lookup here, so this leaves Num on the
        ' match, or on the last marker when nothing matches. Returns the 1-based index, or 0 when
        ' there is no match or no markers.
        Dim liMarkers = ctlEditor.Markers
        For liMarker = 1 To liMarkers.Count
            liMarkers.Num = liMarker
            Try
                ' Notes that do not convert to an Integer are skipped. The note id is stored as
                ' text by AddMarker, so this conversion is what matches it back.
                If CType(liMarkers.Note, Integer) = noteId Then Return liMarker
            Catch ex As Exception
                Continue For
            End Try
        Next
        liMarkers = Nothing
        Return 0
    End Function

    Public Function AddMarker(caption As String, noteId As Integer, color As UInteger) As Integer
        ' don't add if there already is a marker with the same id
        ' in this case returning SetToMarker would return a wrong marker index, e.g. if markers shall be sorted by type
        Dim marker = SetToMarker(noteId)
        If marker > 0 Then Return marker

        Dim liMarkers = ctlEditor.Markers

        ' add at position 0: it is the legal way via wrapper code
        ' position doesn't matter, the editor will sort itself automatically
        liMarkers.Insert(0, 0, caption, noteId.ToInvariantString())

        ' Insert position 0 is not where the marker ends up, so look it up again by note id; Color
        ' and Num below then act on the new marker.
        SetToMarker(noteId)
        liMarkers.Color = color

        Return liMarkers.Num
    End Function

    ''' <summary>
    ''' Deletes a marker with the applied noteId
    ''' </summary>
    ''' <param name="noteId"></param>
    ''' <returns>true if deleted, false if not found</returns>
    Public Function DeleteMarker(noteId As Integer) As Boolean
        If SetToMarker(noteId) <= 0 Then Return False
        ' Delete acts on the current marker, which SetToMarker has just selected.
        ctlEditor.Markers.Delete()
        Return True
    End Function

    ''' <summary>
    ''' Sets only time for the current marker (skip setting if already set)
    ''' </summary>
    ''' <param name="startTime">start time of the marker</param>
    ''' <param name="length">length of the marker</param>
    Public Sub SetCurrentMarkerTo(startTime As TimeSpan, length As TimeSpan)
        ' Acts on whichever marker Num currently points to, normally the one chosen by SetToMarker
        ' or AddMarker. Num of 0 or less means no marker is selected.
        Dim liMarkers = ctlEditor.Markers
        If liMarkers.Num <= 0 Then
            ' no marker
            Return
        End If
        Dim startSamples = GetSamplesFromTime(startTime)
        ' Length is a duration, not an end time. For example, a start of 10 s and a length of 2 s
        ' sets a length of 2000 ms worth of samples, not the sample at 2 s after zero.
        Dim endSamples = GetSamplesFromTime(length)
        If liMarkers.Position = startSamples And liMarkers.Length = endSamples Then
            ' no change
            Return
        End If
        liMarkers.Position = startSamples
        liMarkers.Length = endSamples
    End Sub

    ''' <summary>
    ''' Sets time and caption for the current marker (skip setting if already set)
    ''' </summary>
    ''' <param name="startTime">start time of the marker</param>
    ''' <param name="length">length of the marker</param>
    ''' <param name="caption">caption of the marker</param>
    Public Sub SetCurrentMarkerTo(startTime As TimeSpan, length As TimeSpan, caption As String)
        Dim liMarkers = ctlEditor.Markers
        If liMarkers.Num <= 0 Then
            ' no marker
            Return
        End If
        Dim startSamples = GetSamplesFromTime(startTime)
        Dim endSamples = GetSamplesFromTime(length)
        If liMarkers.Label <> caption Then
            liMarkers.Label = caption
        End If
        If liMarkers.Position = startSamples And liMarkers.Length = endSamples Then
            ' no change
            Return
        End If
        liMarkers.Position = startSamples
        liMarkers.Length = endSamples
    End Sub
End Class
