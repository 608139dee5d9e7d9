Imports GaldeLio.Common6
Imports NAudio.Wave
Imports NAudio.Wave.SampleProviders

''' <summary>
''' Mixes the tracks of a multitrack session into one stream at the rate and channels given: each
''' item's audio from its in to its out point, placed at its session offset, at the level of its
''' volume points (positions from the start of its track, levels joined in straight lines).
''' </summary>
Public Class MultiTrackSampleProvider
    Implements ISampleProvider, IDisposable

    Private ReadOnly _Mixer As MixingSampleProvider
    Private ReadOnly _Readers As New List(Of AudioFileReader)
    Private _TotalSamples As Long
    Private _SamplesRead As Long

    Public Property Progress As ProgressClass

    Public Sub New(sampleRate As Integer, channels As Integer)
        _Mixer = New MixingSampleProvider(WaveFormat.CreateIeeeFloatWaveFormat(sampleRate, channels))
    End Sub

    Public ReadOnly Property WaveFormat As WaveFormat Implements ISampleProvider.WaveFormat
        Get
            Return _Mixer.WaveFormat
        End Get
    End Property

    Public Sub Init(tracks As List(Of MultiTrackTrack))
        Dim sessionEnd As TimeSpan = TimeSpan.Zero
        For Each track In tracks
            If track Is Nothing Then Continue For
            For Each item In track.Items
                Dim reader As New AudioFileReader(item.AudioPath)
                _Readers.Add(reader)
                Dim length As TimeSpan = item.AudioOffset.End - item.AudioOffset.Start
                Dim source As ISampleProvider = New OffsetSampleProvider(reader) With {.SkipOver = item.AudioOffset.Start, .Take = length}
                source = New VolumePointsProvider(source, item.VolumeInstructionPoints, item.SessionOffset - track.StartTimeInSegue)
                If source.WaveFormat.Channels = 1 AndAlso WaveFormat.Channels = 2 Then source = New MonoToStereoSampleProvider(source)
                If source.WaveFormat.Channels = 2 AndAlso WaveFormat.Channels = 1 Then source = New StereoToMonoSampleProvider(source)
                If source.WaveFormat.SampleRate <> WaveFormat.SampleRate Then source = New WdlResamplingSampleProvider(source, WaveFormat.SampleRate)
                _Mixer.AddMixerInput(New OffsetSampleProvider(source) With {.DelayBy = item.SessionOffset})
                If item.SessionOffset + length > sessionEnd Then sessionEnd = item.SessionOffset + length
            Next
        Next
        _TotalSamples = CLng(sessionEnd.TotalSeconds * WaveFormat.SampleRate) * WaveFormat.Channels
    End Sub

    Public Function Read(buffer() As Single, offset As Integer, count As Integer) As Integer Implements ISampleProvider.Read
        Dim samples As Integer = _Mixer.Read(buffer, offset, count)
        _SamplesRead += samples
        If Progress IsNot Nothing AndAlso _TotalSamples > 0 Then Progress.CurrentActionProgress = CInt(Math.Min(100, _SamplesRead * 100 \ _TotalSamples))
        Return samples
    End Function

    Public Sub Close()
        For Each reader In _Readers
            reader.Dispose()
        Next
        _Readers.Clear()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Close()
    End Sub

    ''' <summary>
    ''' Applies the volume points to one item's audio. With no points the audio passes unchanged;
    ''' before the first point and after the last, their levels hold.
    ''' </summary>
    Private Class VolumePointsProvider
        Implements ISampleProvider

        Private ReadOnly _Source As ISampleProvider
        Private ReadOnly _Points As List(Of MyriadMediaEngineCore6.MediaVolumePoint)
        Private ReadOnly _StartInTrack As TimeSpan
        Private _FramesRead As Long

        Public Sub New(source As ISampleProvider, points As List(Of MyriadMediaEngineCore6.MediaVolumePoint), startInTrack As TimeSpan)
            _Source = source
            _Points = (From p In If(points, New List(Of MyriadMediaEngineCore6.MediaVolumePoint)) Order By p.Position).ToList
            _StartInTrack = startInTrack
        End Sub

        Public ReadOnly Property WaveFormat As WaveFormat Implements ISampleProvider.WaveFormat
            Get
                Return _Source.WaveFormat
            End Get
        End Property

        Public Function Read(buffer() As Single, offset As Integer, count As Integer) As Integer Implements ISampleProvider.Read
            Dim samples As Integer = _Source.Read(buffer, offset, count)
            If _Points.Count = 0 Then Return samples
            Dim channels As Integer = WaveFormat.Channels
            For index = 0 To samples - 1 Step channels
                Dim gain As Double = GetGain(_StartInTrack + TimeSpan.FromSeconds((_FramesRead + index \ channels) / WaveFormat.SampleRate))
                For channel = 0 To channels - 1
                    If index + channel < samples Then buffer(offset + index + channel) = CSng(buffer(offset + index + channel) * gain)
                Next
            Next
            _FramesRead += samples \ channels
            Return samples
        End Function

        Private Function GetGain(position As TimeSpan) As Double
            If position <= _Points(0).Position Then Return _Points(0).VolumeFactor
            For index = 1 To _Points.Count - 1
                Dim before = _Points(index - 1), after = _Points(index)
                If position <= after.Position Then
                    Dim span As Double = (after.Position - before.Position).TotalSeconds
                    If span <= 0 Then Return after.VolumeFactor
                    Return before.VolumeFactor + (after.VolumeFactor - before.VolumeFactor) * (position - before.Position).TotalSeconds / span
                End If
            Next
            Return _Points(_Points.Count - 1).VolumeFactor
        End Function
    End Class

End Class
