' Reads the whole source in blocks and can copy every block to a WAV writer. Each block goes to
' ScanBufferForMaxLevel, and the code keeps the highest peak and the left and right maxima across
' all blocks. The first block for which that scan reports an auto-top index sets FirstAudioTime.
' Progress is raised per block, and a handler can cancel through the event args. Scan must run
' before ScaleFactor, FirstAudioTime and the dB maxima hold results; after a cancel they keep
' their reset values of 1 and 0.
Imports NAudio.Wave
Imports GaldeLio.Common6

'''<summary>Scan audio, calculate peak sample level, output to file. Performs normalisation calculations. Can also detect the level from which not to trim silence.</summary>
Public Class PeakCalculator
   Implements INormalisationCalculator
#Region "Private Member Variables"
   ''' <summary>
   ''' Each read requests SampleRate times this many values.
   ''' </summary>
   Private Const SECS_TO_READ As Integer = 1
#End Region
#Region "Public Events"
   Public Event ScanAudioProgressEvent As INormalisationCalculator.ScanAudioProgressEventEventHandler Implements INormalisationCalculator.ScanAudioProgressEvent
#End Region
#Region "Private Member Variables"
   Private _ScaleFactor As Single
   Private _FirstAudioTime As TimeSpan?
   Private _MaxLeftdB As Single
   Private _MaxRightdB As Single
   Private _sourceProvider As ISampleProvider
   Private _normalisationValue As Single
   Private _totalSamples As Integer
   Private _outputFile As WaveFileWriter
   Private _autoTopThresholdFloat As Single
#End Region
#Region "Public Properties"
   Public ReadOnly Property ScaleFactor As Single Implements INormalisationCalculator.ScaleFactor
      Get
         Return _ScaleFactor
      End Get
   End Property

   Public ReadOnly Property FirstAudioTime As TimeSpan? Implements INormalisationCalculator.FirstAudioTime
      Get
         Return _FirstAudioTime
      End Get
   End Property

   Public ReadOnly Property MaxLeftdB As Single
      Get
         Return _MaxLeftdB
      End Get
   End Property
   Public ReadOnly Property MaxRightdB As Single
      Get
         Return _MaxRightdB
      End Get
   End Property
#End Region

#Region "Constructor"
   Public Sub New(sourceProvider As ISampleProvider, normalisationValue As Single, cbLength As Integer, outputFile As WaveFileWriter, autotopThresholddB As Single)
      _sourceProvider = sourceProvider
      _normalisationValue = normalisationValue
      ' Used only as the denominator of the progress fraction, compared against the running count
      ' of values read.
      _totalSamples = CInt(cbLength / 4) '2 bytes per Short. Samples = Shorts / nb channels.
      _outputFile = outputFile
      ' A fraction of full scale, handed to ScanBufferForMaxLevel as the auto-top threshold.
      _autoTopThresholdFloat = ConvertDecibelsToPercentage(autotopThresholddB) * 0.01 '100% is 0dB.
   End Sub
#End Region

#Region "Public Methods"
   '''<summary>Scan for peak level, auto-top start detection, output to file if specified. Works with policy and calculates the correct gain value.</summary>
   Public Sub Scan() Implements INormalisationCalculator.Scan
      ' Reset so that a repeated or cancelled scan starts from neutral results.
      _ScaleFactor = 1
      _MaxLeftdB = 0
      _MaxRightdB = 0
      'Prepare progress ticker.
      Dim maxPeakFloat As Single
      Dim cbPosition As Integer
      Dim peakLevelFloat As Single
      Dim progressPercent As Single
      Dim lastProgressPercent As Single
      'Prepare buffers.
      Dim buffer = New Single(_sourceProvider.WaveFormat.SampleRate * SECS_TO_READ - 1) {}
      Dim samplesToRead As Integer = _sourceProvider.WaveFormat.SampleRate * SECS_TO_READ
      Dim progressEventArgs As New CopyAudioFileBase.ProgressCancelEventArgs(0)
      lastProgressPercent = -1
      'Process.
      Dim maxLeft As Double
      Dim maxRight As Double
      Dim maxLeftAll As Double
      Dim maxRightAll As Double
      Dim autoTopIndex As Integer?
      Dim blnFirstAudio As Boolean
      Dim bytesRead As Integer
      ' Left only when the source returns no data or a progress handler sets Cancel.
      While True 'Use to enable cancel.
         bytesRead = _sourceProvider.Read(buffer, 0, samplesToRead)
         If bytesRead <> 0 Then
            If _outputFile IsNot Nothing Then
               ' Every value read is copied before analysis, so the output mirrors the input up to
               ' the point where the loop stops.
               _outputFile.WriteSamples(buffer, 0, bytesRead)
            End If
            ' Shorter reads are not analysed and count as a zero peak for this block.
            If bytesRead >= 24 Then 'Then buffer contains a full sample.
               maxLeft = 0
               maxRight = 0
               peakLevelFloat = ScanBufferForMaxLevel(buffer, bytesRead, CShort(_sourceProvider.WaveFormat.Channels), maxLeft, maxRight, 24, _autoTopThresholdFloat, autoTopIndex)
               If Not blnFirstAudio AndAlso autoTopIndex.HasValue Then
                  ' The values read before this block plus the index within it, divided by rate
                  ' and channels, give seconds; times 10^7 gives ticks. For example, 88200 + 100
                  ' values at 44100 Hz stereo gives about 1.0011 s.
                  _FirstAudioTime = TimeSpan.FromTicks(CLng(((cbPosition + autoTopIndex) / _sourceProvider.WaveFormat.SampleRate / _sourceProvider.WaveFormat.Channels) * 10 ^ 7))
                  blnFirstAudio = True
               End If
            Else
               peakLevelFloat = 0
            End If
            cbPosition += bytesRead
            If peakLevelFloat > maxPeakFloat Then
               maxPeakFloat = peakLevelFloat
            End If
         Else
            Exit While
         End If
         If maxLeft > maxLeftAll Then
            maxLeftAll = maxLeft
         End If
         If maxRight > maxRightAll Then
            maxRightAll = maxRight
         End If

         'Tick progress.
         progressPercent = ToRange(cbPosition / _totalSamples, 0, 1)
         ' The event fires only when the clamped fraction changes, so repeated blocks at full
         ' progress don't raise it again.
         If progressPercent <> lastProgressPercent Then
            progressEventArgs.ProgressPercentage = progressPercent * 100
            RaiseEvent ScanAudioProgressEvent(Me, progressEventArgs)
            If progressEventArgs.Cancel Then
               Exit While
            End If
            lastProgressPercent = progressPercent
         End If
      End While
      If _outputFile IsNot Nothing Then
         ' The writer is flushed but not disposed, so the caller keeps ownership.
         _outputFile.Flush()
      End If
      'Normalisation.
      If Not progressEventArgs.Cancel Then
         If maxPeakFloat > 0 Then
            ' For example, a normalisation value of 0.9 and a peak of 0.45 give a factor of 2. A
            ' silent file leaves the factor at 1.
            _ScaleFactor = _normalisationValue / maxPeakFloat 'Calculate scaling to be done on whole file.
         End If
         ' The maxima are fractions of full scale, multiplied to a percentage for the dB
         ' conversion.
         _MaxLeftdB = ConvertPercentageToDecibels(maxLeftAll * 100)
         _MaxRightdB = ConvertPercentageToDecibels(maxRightAll * 100)
      End If
   End Sub
#End Region
End Class
