Option Explicit On
Option Infer Off
Imports System.IO
Imports GaldeLio.Common6
''' <summary>gets left and right RMS values using the traditional method of sample power value divided bt number of sample</summary>
Public Class RMSCalculator
        Implements INormalisationCalculator

#Region " Constants"


    ''' <summary>
    ''' Number of seconds of the selected audio file... Average RMS values and sample peaks will be logged over this period. The
    ''' average Max Peak dB and average RMS value for the period will be used as a basis to normalise the clip.
    ''' </summary>
    ''' <remarks></remarks>
    Private Const SECS_TO_READ As Integer = 1

    ''' <summary>
    ''' RMS Buffer size in MSecs
    ''' </summary>
    ''' <remarks></remarks>
    Private Const RMS_BUF_MSECS As Integer = 50

    ''' <summary>
    ''' Highpass filter cutoff
    ''' </summary>
    ''' <remarks></remarks>
    Private Const HIGHPASS_FILTER_FREQ_CUTOFF As Integer = 150

#End Region

#Region "Calc Peaks"


#End Region

    ''' <summary>
    '''   <para>Provides information regarding the progress of calculating a normalisation value.</para>
    ''' </summary>
    ''' <param name="sender">Specifies the instance that raised the event.</param>
    ''' <param name="e">Specifies the event arguments, containing information about the caution.</param>
    Public Event ScanAudioProgressEvent As INormalisationCalculator.ScanAudioProgressEventEventHandler Implements INormalisationCalculator.ScanAudioProgressEvent

    Private _ScaleFactor As Single
    Public ReadOnly Property ScaleFactor() As Single Implements INormalisationCalculator.ScaleFactor
        Get
            Return _ScaleFactor
        End Get
    End Property

    Private _FirstAudioTime As TimeSpan?

    ''' <summary>
    ''' The position of the first audio
    ''' </summary>
    ''' <remarks></remarks>
    Public ReadOnly Property FirstAudioTime() As TimeSpan? Implements INormalisationCalculator.FirstAudioTime
        Get
            Return _FirstAudioTime
        End Get
    End Property

#Region "RMS"

    Private _MaxLeftRMSdB As Single
    ''' <summary>
    ''' Gets the Max RMS value using the traditional method of finding an RMS value 
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public ReadOnly Property MaxLeftRMSdB() As Single
        Get
            Return _MaxLeftRMSdB
        End Get
    End Property
    Private _MaxRightRMSdB As Single
    ''' <summary>
    ''' Gets the Max RMS value using the traditional method of finding an RMS value 
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public ReadOnly Property MaxRightRMSdB() As Single
        Get
            Return _MaxRightRMSdB
        End Get
    End Property

#End Region

    Private _MaxLeftdB As Single
    ''' <summary>
    ''' Gets the maximum left peak in dBs (this is represented as a negative value) which was observed.
    ''' </summary>
    ''' <remarks></remarks>
    Public ReadOnly Property MaxLeftdB() As Single
        Get
            Return _MaxLeftdB
        End Get
    End Property
    Private _MaxRightdB As Single
    ''' <summary>
    ''' Gets the maximum right peak in dBs (this is represented as a negative value) which was observed.
    ''' </summary>
    ''' <remarks></remarks>
    Public ReadOnly Property MaxRightdB() As Single
        Get
            Return _MaxRightdB
        End Get
    End Property

    ''' <summary>
    ''' Calculates peaks 
    ''' </summary>
    ''' <param name="sourceProvider">Source sample provider from which samples are read and peaks calculated</param>
    ''' <param name="normalisationValue">The value to normalise the peak values to. The percentage, where 100% = .707107, and 0% is 0.... See <see cref="MultimediaApi.ConvertDecibelsToPercentage"></see>.</param>
    ''' <param name="cbLength">The number of decompressed bytes which must be read to reach the end of the audio file being normalised.</param>
    ''' <param name="outputFile">If specified, the normalised wav data will be written </param>
    ''' <param name="autotopThresholddB">If specified, when a peak target level is not specified, peaks which exceed this value will be removed.</param>
    ''' <remarks></remarks>
    Public Sub New(sourceProvider As NAudio.Wave.ISampleProvider, normalisationValue As Single, cbLength As Integer, outputFile As NAudio.Wave.WaveFileWriter, autotopThresholddB As Single)
        _sourceProvider = sourceProvider
        _normalisationValue = normalisationValue
        ' Integer division would suit Integer, but "/" yields a Double that is rounded into the
        ' Integer field. Halving assumes 16-bit source bytes, e.g. 176400 bytes (1 s of 44.1 kHz
        ' stereo) gives 88200 samples, the same unit Scan counts in nSampleBytes.
        _totalSamples = cbLength / 2
        _outputFile = outputFile
        ' Scaled from percentage to a fraction so it can be compared with float sample values.
        _autoTopThresholdFloat = MultimediaApi.ConvertDecibelsToPercentage(autotopThresholddB) * 0.01
    End Sub
    Private ReadOnly _sourceProvider As NAudio.Wave.ISampleProvider
    ''' <summary>
    ''' The value to normalise to - 0dB = 1 (100%) the maximum volume
    ''' </summary>
    ''' <remarks></remarks>
    Private ReadOnly _normalisationValue As Single
    ''' <summary>
    ''' the total number of samples - each sample will be 2 bytes for 16 bit audio
    ''' </summary>
    ''' <remarks></remarks>
    Private ReadOnly _totalSamples As Integer
    Private ReadOnly _outputFile As NAudio.Wave.WaveFileWriter
    Private ReadOnly _autoTopThresholdFloat As Single
    ''' <summary>
    ''' Holds the calculated RMS values for the left channel
    ''' </summary>
    ''' <remarks></remarks>
    Private ReadOnly _rmsValuesLeft As New List(Of Double)
    ''' <summary>
    ''' Holds the calculated RMS values for the right channel
    ''' </summary>
    ''' <remarks></remarks>
    Private ReadOnly _rmsValuesRight As New List(Of Double)
    Private Declare Function albeNixScanBufferForMaxLevel Lib "albeNix.dll" Alias "AudioScanBufferForMaxLevel" (pBuffer As Integer,
                                        BufLen As Integer,
                                        NumberChannels As Int16,
                                        ByRef pMaxLeftLevel As Single,
                                        ByRef pMaxRightLevel As Single,
                                        volStep As Int16) As Single


    Private ReadOnly _log10 As Double = Math.Log(10)
    Private _QFactor As Single = 3.9
    Public Property QFactor() As Single
        Get
            Return _QFactor
        End Get
        Set(value As Single)
            _QFactor = value
        End Set
    End Property

    ''' <summary>
    ''' Scans the audio file16 peaks (dBs) and RMS values
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Scan() Implements INormalisationCalculator.Scan

        ' Starts at 1 so a cancelled scan, a scan with no RMS windows or a zero threshold leaves
        ' unity gain.
        _ScaleFactor = 1

        Dim nCount As Integer
        Dim nRMSCount As Integer
        Dim nSampleBytes As Integer
        Dim nBytesPerSec As Integer
        Dim dblLeft As Double
        Dim dblRight As Double
        Dim pctProgress As Single
        Dim pctLastProgress As Single
        Dim nSamplesPerRMSSample As Integer

        ' Despite the name this counts float samples per read: one second across all channels,
        ' e.g. 44100 × 2 = 88200.
        nBytesPerSec = _sourceProvider.WaveFormat.SampleRate * SECS_TO_READ * _sourceProvider.WaveFormat.Channels
        Dim sampleData As Single() = New Single(nBytesPerSec - 1) {}
        Dim e As New CopyAudioFileBase.ProgressCancelEventArgs(0)
        'Derive number of RMS samples to 50ms
        nSamplesPerRMSSample = _sourceProvider.WaveFormat.SampleRate * (RMS_BUF_MSECS / 1000)
        ' -1 can never equal a clamped progress value, so the first block always raises the event.
        pctLastProgress = -1
        Dim dblPeakLeft As Double
        Dim dblPeakRight As Double
        Dim dblMaxLeftFeedPercentage As Single
        Dim dblMaxLeft As Double
        Dim dblMaxRight As Double
        Dim highpassfilter As New AudioTransform(_sourceProvider.WaveFormat.SampleRate)
        Dim firstAudioFlag As Boolean
        Dim firstaudioSamplePosition As Integer?
        Do
            ' Read returns the number of floats filled. Zero marks the end of the source.
            nCount = _sourceProvider.Read(sampleData, 0, nBytesPerSec)
            If nCount = 0 Then Exit Do
            If _outputFile IsNot Nothing Then
                _outputFile.WriteSamples(sampleData, 0, nCount)
            End If

            ' Blocks shorter than 24 samples skip the peak and first-audio scan but still feed the
            ' RMS windows.
            If nCount >= 24 Then

                dblPeakLeft = 0
                dblPeakRight = 0

                Dim bufferPercentage As Single = MultimediaApi.ScanBufferForMaxLevel(sampleData,
                                                             nCount,
                                                             _sourceProvider.WaveFormat.Channels,
                                                             dblPeakLeft,
                                                             dblPeakRight,
                                                             24, _autoTopThresholdFloat, firstaudioSamplePosition)
                If bufferPercentage > dblMaxLeftFeedPercentage Then dblMaxLeftFeedPercentage = bufferPercentage
                If dblPeakLeft > dblMaxLeft Then dblMaxLeft = dblPeakLeft
                If _sourceProvider.WaveFormat.Channels > 1 Then
                    If dblPeakRight > dblMaxRight Then dblMaxRight = dblPeakRight
                End If
                ' Only the first detection is kept. This must run before nSampleBytes is advanced,
                ' because the position is relative to the current block. For example, (88200 +
                ' 4410) / 44100 / 2 = 1.05 s.
                If firstAudioFlag = False AndAlso firstaudioSamplePosition IsNot Nothing Then
                    _FirstAudioTime = TimeSpan.FromTicks(CLng((nSampleBytes + firstaudioSamplePosition) / _sourceProvider.WaveFormat.SampleRate / _sourceProvider.WaveFormat.Channels * TimeSpan.TicksPerSecond))
                    firstAudioFlag = True
                End If

            End If
            nSampleBytes += nCount

            'Convert to 16 bit Wave 
            Dim buf As Int16() = New Int16(nCount - 1) {}
            For i As Integer = 0 To nCount - 1
                Dim val As Single = sampleData(i)
                If val < 0 Then
                    'Clip Audio
                    If val < -1 Then val = -1
                    buf(i) = val * 32768.0F
                Else
                    'Clip Audio
                    If val > 1 Then val = 1
                    buf(i) = val * 32767.0F
                End If
            Next
            'End of Convert to 16 bit Wave 

            highpassfilter.HighPassFilter(buf, HIGHPASS_FILTER_FREQ_CUTOFF, 390, True)
            Select Case _sourceProvider.WaveFormat.Channels
                Case 1

                    For i As Integer = 0 To nCount - 1
                        Dim sample As Int16 = buf(i)
                        dblLeft += sample ^ 2

                        nRMSCount += 1
                        ' AddRMSValues resets both totals and the count through ByRef, which
                        ' starts the next window.
                        If nRMSCount = nSamplesPerRMSSample Then
                            AddRMSValues(dblLeft, dblRight, nRMSCount)
                        End If
                    Next
                ' Left is the even index and right the odd one. Other channel counts have no case,
                ' add no RMS windows, and Scan leaves at the empty-list check.
                Case 2
                    For i As Integer = 0 To nCount - 1 Step 2
                        Dim iSample As Int16 = buf(i)
                        dblLeft += iSample ^ 2
                        If i + 1 < buf.Length Then
                            Dim iSampleRight As Int16 = buf(i + 1)
                            dblRight += iSampleRight ^ 2
                        End If
                        nRMSCount += 1
                        If nRMSCount = nSamplesPerRMSSample Then
                            AddRMSValues(dblLeft, dblRight, nRMSCount)
                        End If
                    Next
            End Select

            pctProgress = ModGeneral.ToRange(nSampleBytes / _totalSamples, 0, 1)
            'Trigger progres event if % has changed

            If pctProgress <> pctLastProgress Then

                e.ProgressPercentage = pctProgress * 100
                RaiseEvent ScanAudioProgressEvent(Me, e)
                ' Cancel is polled only when the whole-number ratio changes, not on every block.
                If e.Cancel Then
                    Exit Do
                End If

                pctLastProgress = pctProgress
            End If


        Loop

        'Ensure last values are added
        If nRMSCount > 0 Then AddRMSValues(dblLeft, dblRight, nRMSCount)

        If _outputFile IsNot Nothing Then
            _outputFile.Flush()
        End If
        ' On cancel, peaks, RMS values and ScaleFactor keep their previous values.
        If e.Cancel Then Exit Sub

        _MaxLeftdB = MultimediaApi.ConvertPercentageToDecibels(dblMaxLeft * 100)
        _MaxRightdB = MultimediaApi.ConvertPercentageToDecibels(dblMaxRight * 100)

        If _rmsValuesLeft.Count = 0 Then Exit Sub


        '________________________________

        'Derive Scale Factor
        '________________________________

        'Sort in ascending order of RMS Values

        If _rmsValuesLeft.Count > 0 Then
            _rmsValuesLeft.Sort(Function(a, b) a.CompareTo(b))
            ' The 95th percentile ignores the loudest 5% of windows. With 200 windows this is
            ' index 190, and with 1 window index 0; the index is always below Count.
            _MaxLeftRMSdB = _rmsValuesLeft(CInt(Math.Floor(_rmsValuesLeft.Count * 0.95)))
        End If
        If _rmsValuesRight.Count > 0 Then
            _rmsValuesRight.Sort(Function(a, b) a.CompareTo(b))
            _MaxRightRMSdB = _rmsValuesRight(CInt(Math.Floor(_rmsValuesRight.Count * 0.95)))
        End If

        Dim dblThresholddB As Double = _rmsValuesLeft(CInt(Math.Floor(_rmsValuesLeft.Count * 0.95)))
        If _sourceProvider.WaveFormat.Channels > 1 Then
            Dim dblRightThresholddB As Double = _rmsValuesRight(CInt(Math.Floor(_rmsValuesRight.Count * 0.95)))
            ' The louder channel sets the gain.
            dblThresholddB = Math.Max(dblThresholddB, dblRightThresholddB)
        End If


        Dim dblThreshold As Double = ModGeneral.ToRange(MultimediaApi.ConvertDecibelsToPercentage(dblThresholddB), 0, 100)


        ' Guards the division below. A zero threshold keeps unity gain.
        If dblThreshold > 0 Then

            ' Gain is target over measured, e.g. target 0.5 → 50, measured 25 → gain 2.
            dblThreshold = _normalisationValue * 100 / dblThreshold

            ' Caps the gain so the highest buffer level times the gain stays at or below 1. For
            ' example, 0.8 × 2 = 1.6 reduces the gain to 1.25.
            If dblMaxLeftFeedPercentage * dblThreshold > 1 Then
                dblThreshold = 1 / dblMaxLeftFeedPercentage

            End If

            _ScaleFactor = dblThreshold

        End If


    End Sub


    ''' <summary>
    ''' adds the sample values
    ''' </summary>
    ''' <param name="dblLeftTotal"></param>
    ''' <param name="dblRightTotal"></param>
    ''' <param name="iCount"></param>
    ''' <remarks></remarks>
    Private Sub AddRMSValues(ByRef dblLeftTotal As Double, ByRef dblRightTotal As Double, ByRef iCount As Integer)

        Dim rms As Double

        ' An all-zero window would give Log(0). Using 1 gives a floor of 20·log10(1/32767) ≈ -90.3
        ' dB.
        If dblLeftTotal = 0 Then

            rms = 1

        Else

            rms = Math.Sqrt(dblLeftTotal / iCount)

        End If

        ' Dividing by the cached Log(10) gives log10, so full scale 32767 gives 0 dB and 3277
        ' gives about -20 dB.
        rms = 20 * (Math.Log(rms / 32767) / _log10)
        _rmsValuesLeft.Add(rms)


        If _sourceProvider.WaveFormat.Channels = 2 Then

            If dblRightTotal = 0 Then

                rms = 1

            Else
                rms = Math.Sqrt(dblRightTotal / iCount)

            End If

            rms = 20 * (Math.Log(rms / 32767) / _log10)
            _rmsValuesRight.Add(rms)

        End If


        ' Reset through ByRef so the caller's accumulators start the next window at zero.
        dblLeftTotal = 0
        dblRightTotal = 0
        iCount = 0
    End Sub

End Class
