Imports System.ComponentModel
Imports NAudio.Wave

''' <summary>
''' This is the abstract base for copy, add and mix writers. It holds the shared settings, raises
''' PropertyChanged for most of them, and leaves all file handling to derived classes.
''' </summary>
Public MustInherit Class CopyAudioFileBase
    Implements INotifyPropertyChanged

    Public Event PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Implements INotifyPropertyChanged.PropertyChanged
    ''' <summary>
    ''' Protected Friend lets derived classes, and code in the same assembly, raise PropertyChanged
    ''' for any property name.
    ''' </summary>
    Protected Friend Sub NotifyPropertyChanged(propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

    ''' <summary>
    ''' Suggested value for volume scaling when audio is added for a mix. FWIW I like 0.75 for the background music when voice over is used.
    ''' </summary>
    Public Const DEFAULT_MIX_VOLUME As Single = 0.75

    ''' <summary>
    ''' The property value matches the field initialiser, so no change notification is raised here.
    ''' </summary>
    Public Sub New()
        MixVolume = DEFAULT_MIX_VOLUME
    End Sub

    ''' <summary>
    ''' Length of the audio in the destination file.
    ''' </summary>
    Public MustOverride ReadOnly Property DestinationLength As TimeSpan

    ''' <summary>
    ''' Useful description of the copy being done, e.g. to be used as originator's description. Limited to 32 characters but that should be enough.
    ''' </summary>
    ''' <remarks>All common routines truncate this at around 32 characters.</remarks>
    Public Property CopyDescription As String
        Get
            Return _CopyDescription
        End Get
        Set(value As String)
            ' If the current value is Nothing, the assignment and notification always happen, even
            ' when the new value is also Nothing. The comparison is ordinal and case-sensitive.
            If _CopyDescription Is Nothing OrElse Not _CopyDescription.Equals(value) Then
                _CopyDescription = value
                NotifyPropertyChanged("CopyDescription")
            End If
        End Set
    End Property
    Private _CopyDescription As String

    ''' <summary>
    ''' If true, normalisation is performed when the file is copied to the destination (and normalisation level is specified by <see cref="NormalisePercentage"/> or <see cref="NormalisationdB"/>)
    ''' </summary>
    Public Property Normalise As Boolean
        Get
            Return _Normalise
        End Get
        Set(value As Boolean)
            If Not _Normalise.Equals(value) Then
                _Normalise = value
                NotifyPropertyChanged("Normalise")
            End If
        End Set
    End Property
    Protected _Normalise As Boolean

    ''' <summary>
    ''' Target normalisation level in dB that will be applied to the audio, e.g. to make it broadcast compatible. This is a 'reduction target level' (a negative number), it wont work if you specify a positive number.
    ''' The value is clamped to between -140dB and 0dB.
    ''' </summary>
    Public Property NormalisationdB As Double
        Get
            Return _NormalisationdB
        End Get
        Set(value As Double)
            ' The clamp runs before anything is stored. Both backing fields are written directly,
            ' so the NormalisePercentage setter never runs and its 0.00001 to 100 clamp is not
            ' applied to the derived value. Both notifications are always raised, even when
            ' nothing changed.
            value = ModGeneral.ToRange(value, -140.0, 0.0)
            _NormalisationdB = value
            ' This narrows to Single, so very small levels lose precision in the stored
            ' percentage.
            _NormalisePercentage = CSng(MultimediaApi.ConvertDecibelsToPercentage(_NormalisationdB))
            NotifyPropertyChanged("NormalisationdB")
            NotifyPropertyChanged("NormalisePercentage")
        End Set
    End Property
    ''' <summary>
    ''' These two initial values are not derived from each other, because no setter runs at
    ''' construction. Any change to one default needs a matching change to the other.
    ''' </summary>
    Private _NormalisationdB As Double = 0

    ''' <summary>
    ''' Target normalisation level as a percentage,too that will be applied to the audio, e.g. to make it broadcast compatible. This is a 'reduction target level' so setting it to greater than 100% wont work, it will be 
    ''' clamped to between 0.00001 and 100.0 which is typically -100dB to 0dB
    ''' </summary>
    Public Property NormalisePercentage As Single
        Get
            Return _NormalisePercentage
        End Get
        Set(value As Single)
            ' Anything above 100 is stored as 100, and zero or negative values are stored as
            ' 0.00001.
            value = ModGeneral.ToRange(value, 0.00001F, 100.0F)
            _NormalisePercentage = value
            ' The dB field is written directly for the same reason as in the NormalisationdB
            ' setter, so the two setters never call each other. Both notifications are always
            ' raised.
            _NormalisationdB = MultimediaApi.ConvertPercentageToDecibels(CDbl(_NormalisePercentage))
            NotifyPropertyChanged("NormalisePercentage")
            NotifyPropertyChanged("NormalisationdB")
        End Set
    End Property
    Protected _NormalisePercentage As Single = 100.0

    ''' <summary>
    ''' When <see cref="Normalise"/> is true, tells us how to normalise the audio. The default if not otherwise set is <see cref="CopyAudioFileBase.NormaliseModeEnum.Peak"/>
    ''' </summary>
    Public Property NormalisationMode As NormaliseModeEnum
        Get
            Return _NormalisationMode
        End Get
        Set(value As NormaliseModeEnum)
            ' The enum is compared by value, so setting the current mode again raises no
            ' notification.
            If Not _NormalisationMode.Equals(value) Then
                _NormalisationMode = value
                NotifyPropertyChanged("NormalisationMode")
            End If
        End Set
    End Property
    ''' <summary>
    ''' This is not initialised, so it starts as the first enum member, Peak, whose value is zero.
    ''' </summary>
    Protected _NormalisationMode As NormaliseModeEnum

    ''' <summary>
    ''' Partly to keep me sane, see <see cref="NormalisationMode"/>
    ''' </summary>
    Public Enum NormaliseModeEnum
        ''' <summary>
        ''' This uses <see cref="CopyAudioFileBase.NormalisePercentage"/> (or <see cref="CopyAudioFileBase.NormalisationdB"/>) and performs <see cref="MultimediaApi.DoWavePeakNormalise(TimeSpan, ComProgressCallback, ProgressCancelEventArgs)"/>
        ''' </summary>
        Peak
        ''' <summary>
        ''' This uses <see cref="CopyAudioFileBase.NormalisePercentage"/> (or <see cref="CopyAudioFileBase.NormalisationdB"/>) and performs <see cref="MultimediaApi.DoWaveNormaliseClassicAverageRMS(System.TimeSpan, Messaging.NormaliseControl, ComProgressCallback, ProgressCancelEventArgs)"/>
        ''' </summary>
        RMS
        ''' <summary>
        ''' This uses <see cref="CopyAudioFileBase.NormalisePercentage"/> (or <see cref="CopyAudioFileBase.NormalisationdB"/>) and performs <see cref="MultimediaApi.DoWaveNormaliseModernAverageRMS(System.TimeSpan, Messaging.NormaliseControl, ComProgressCallback, ProgressCancelEventArgs)"/>
        ''' </summary>
        RMSModern
        ''' <summary>
        ''' This uses <see cref="CopyAudioFileBase.NormalisePercentage"/> (or <see cref="CopyAudioFileBase.NormalisationdB"/>) and performs <see cref="MultimediaApi.DoWaveNormaliseLUFS(System.TimeSpan, Messaging.NormaliseLUFSControl, ComProgressCallback, ProgressCancelEventArgs)"/>
        ''' </summary>
        LUFS
        ''' <summary>The name some callers give RMS.</summary>
        RMSNormalisation = RMS
        ''' <summary>
        ''' The audio is not normalised to a measured level: <see cref="CopyAudioFileBase.NormalisePercentage"/> (or <see cref="CopyAudioFileBase.NormalisationdB"/>) is applied as a fixed gain.
        ''' </summary>
        GainOnly = 4
        ''' <summary>The name some callers give Peak: the audio is scanned, then normalised.</summary>
        ScanAndNormalise = Peak
        ''' <summary>The name some callers give GainOnly.</summary>
        Fixed = GainOnly
        AutoTrack = 5
    End Enum

    ''' <summary>
    ''' If true, the code will calculate and store some relevant item level levels in <see cref="LevelsSummary"/> so you can display them to the user.
    ''' </summary>
    Public Property ScanForLevelSummary As Boolean
        Get
            Return _ScanForLevelSummary
        End Get
        Set(value As Boolean)
            If Not _ScanForLevelSummary.Equals(value) Then
                _ScanForLevelSummary = value
                NotifyPropertyChanged("ScanForLevelSummary")
            End If
        End Set
    End Property
    Private _ScanForLevelSummary As Boolean

    ''' <summary>
    ''' Returns the leve summary - only valid is <see cref="ScanForLevelSummary"/> is true. Defaults to nothing.
    ''' </summary>
    ''' <remarks>Remember to set <see cref="ScanForLevelSummary"/> to true</remarks>
    Public Property LevelsSummary As LevelsSummary
        Get
            Return _LevelsSummary
        End Get
        Set(value As LevelsSummary)
            ' When no summary is stored yet, any value is assigned and the change is always
            ' notified. Otherwise whether the change counts depends on LevelsSummary.Equals.
            If _LevelsSummary Is Nothing OrElse Not _LevelsSummary.Equals(value) Then
                _LevelsSummary = value
                NotifyPropertyChanged("LevelsSummary")
            End If
        End Set
    End Property
    Private _LevelsSummary As LevelsSummary

    ''' <summary>
    ''' Set true to turn on auto top, set false (the default) for no top'ing.
    ''' </summary>
    Public Property AutoTop As Boolean
        Get
            Return _AutoTop
        End Get
        Set(value As Boolean)
            If Not _AutoTop.Equals(value) Then
                _AutoTop = value
                NotifyPropertyChanged("AutoTop")
            End If
        End Set
    End Property
    Protected _AutoTop As Boolean

    ''' <summary>
    ''' The threshold used for finding 'no audio content' for the auto top (clamped to between 0.00001 and 100.0)
    ''' </summary>
    Public Property AutoTopThreshold As Single
        Get
            Return _AutoTopThreshold
        End Get
        Set(value As Single)
            ' The clamp runs before the comparison, so repeated out-of-range values that clamp to
            ' the current value raise no notification. For example, 150 is stored as 100.
            value = ModGeneral.ToRange(value, 0.00001F, 100.0F)
            If Not _AutoTopThreshold.Equals(value) Then
                _AutoTopThreshold = value
                NotifyPropertyChanged("AutoTopThreshold")
            End If
        End Set
    End Property
    ''' <summary>
    ''' This starts at 0, which is below the setter's range, until the setter is called.
    ''' </summary>
    Protected _AutoTopThreshold As Single

    ''' <summary>
    ''' Returns the amount of audio discarded when auto top enabled. This is NOT the new length of the item. Is set by whatever is calling copy functions.
    ''' </summary>
    Public Property AutoTopTimeDiscarded As TimeSpan
        Get
            Return _AutoTopTimeDiscarded
        End Get
        Protected Set
            ' Only derived classes can set this. Value is the implicit setter parameter.
            If Not _AutoTopTimeDiscarded.Equals(Value) Then
                _AutoTopTimeDiscarded = Value
                NotifyPropertyChanged("AutoTopTimeDiscarded")
            End If
        End Set
    End Property
    Private _AutoTopTimeDiscarded As TimeSpan

    ''' <summary>
    ''' Returns the time of the first real audio in the file. Nothing if AutoTop was off. Always relative to the top of the file, regardless of start time. Is set by whatever is calling copy functions.
    ''' </summary>
    Public Property FirstAudioTime As TimeSpan?
        Get
            Return _FirstAudioTime
        End Get
        Set(value As TimeSpan?)
            ' Nullable Equals treats two Nothing values as equal, so clearing an already empty
            ' value raises no notification.
            If Not _FirstAudioTime.Equals(value) Then
                _FirstAudioTime = value
                NotifyPropertyChanged("FirstAudioTime")
            End If
        End Set
    End Property
    Private _FirstAudioTime As TimeSpan? = Nothing

    ''' <summary>
    ''' Volume (percentage) to apply to the audio - only used for 'mixing' when calling <see cref="AddFile">AddFile</see> or <see cref="AddSamples">AddSamples</see> (as opposed to <see cref="CopyAudioFile">CopyAudioFile</see>
    ''' </summary>
    Public Property MixVolume As Single
        Get
            Return _MixVolume
        End Get
        Set(value As Single)
            ' This range is a fraction, not a percentage like NormalisePercentage. A value of 1.5
            ' is stored as 1.0, and 0 is stored as 0.00001.
            value = ModGeneral.ToRange(value, 0.00001F, 1.0F)
            If Not _MixVolume.Equals(value) Then
                _MixVolume = value
                NotifyPropertyChanged("MixVolume")
            End If
        End Set
    End Property
    ''' <summary>
    ''' This already holds the default. The constructor assigns the same value again through the
    ''' setter.
    ''' </summary>
    Protected _MixVolume As Single = DEFAULT_MIX_VOLUME

    ''' <summary>
    ''' Tracks the filename of the current item being add or copied
    ''' </summary>
    Public Property CurrentSourceFilename As String
        Get
            Return _CurrentSourceFilename
        End Get
        Protected Set(value As String)
            ' Same rule as CopyDescription: a Nothing current value always takes the new value and
            ' raises a notification.
            If _CurrentSourceFilename Is Nothing OrElse Not _CurrentSourceFilename.Equals(value) Then
                _CurrentSourceFilename = value
                NotifyPropertyChanged("CurrentSourceFilename")
            End If
        End Set
    End Property
    Protected _CurrentSourceFilename As String
    ''' <summary>
    ''' Tracks the filename of the current item being added or copied to
    ''' </summary>
    Public Property CurrentDestinationFilename As String
        Get
            Return _CurrentDestinationFilename
        End Get
        Protected Set(value As String)
            ' A Nothing current value always takes the new value and raises a notification.
            If _CurrentDestinationFilename Is Nothing OrElse Not _CurrentDestinationFilename.Equals(value) Then
                _CurrentDestinationFilename = value
                NotifyPropertyChanged("CurrentDestinationFilename")
            End If
        End Set
    End Property
    Protected _CurrentDestinationFilename As String
    ''' <summary>
    ''' Used to pass down the scale factor down inside <see cref="CopyAudioFile" /> and <see cref="CopyAudioChunk"/> - should be a const if I ever grow up... a value of 25 will result in a normalise value of 25%
    ''' </summary>
    Public Property CurrentItemScaleFactor As Single
        Get
            Return _CurrentItemScaleFactor
        End Get
        Set
            ' No range check and no PropertyChanged here, unlike the other settings.
            _CurrentItemScaleFactor = Value
        End Set
    End Property
    ''' <summary>
    ''' A value of 1 applies no scaling.
    ''' </summary>
    Protected _CurrentItemScaleFactor As Single = 1
    ''' <summary>
    ''' Tracks the level of the current item - only accurate if _ItemNeedsNormalise is true
    ''' </summary>
    Public ReadOnly Property CurrentItemMaxPercentage As Single
        Get
            ' Only derived classes write this field. This class never updates it.
            Return m_sCurItemMaxPercentage
        End Get
    End Property
    Protected m_sCurItemMaxPercentage As Single
    ''' <summary>
    ''' Tracks the level of the current item - only accurate if _ItemNeedsNormalise is true
    ''' </summary>
    Public ReadOnly Property CurrentItemPeakValue As Short
        Get
            ' Only derived classes write this field. This class never updates it.
            Return m_iCurItemPeakValue
        End Get
    End Property
    Protected m_iCurItemPeakValue As Short
    ''' <summary>
    ''' Tracks the last status when an operation has finished
    ''' </summary>
    Public ReadOnly Property LastErrorCode As CopyResultEnum
        Get
            Return _LastErrorCode
        End Get
    End Property
    ''' <summary>
    ''' This starts at the enum's zero value until a derived class sets it.
    ''' </summary>
    Protected _LastErrorCode As CopyResultEnum

    ''' <summary>
    ''' Cancelling is done through the inherited Cancel flag. ProgressPercentage is only stored and
    ''' is never checked here.
    ''' </summary>
    Public Class ProgressCancelEventArgs
        Inherits CancelEventArgs
        ''' <summary>
        ''' Can contain whatever you want, this is simply a percentage; however, if you set this as a negative number as part of the <see cref="ScanAudioProgressEvent"/> then come the end of item, it will assume a top silence trim has been requested.
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks>Note, If you want to cancel the request, you need to set the 'base' property <see cref="CancelEventArgs">Cancel</see> to TRUE (not the progress percentage)</remarks>
        Public Property ProgressPercentage As Single
            Get
                Return _ProgressPercentage
            End Get
            Set(value As Single)
                _ProgressPercentage = value
            End Set
        End Property
        Private _ProgressPercentage As Single

        ''' <summary>
        ''' The Cancel flag keeps its default of False. Only the percentage is set.
        ''' </summary>
        Public Sub New(progressPercent As Single)
            Me.ProgressPercentage = progressPercent
        End Sub
    End Class
#Region "Events"
    Public Event ScanAudioStartEvent(sender As Object, e As CancelEventArgs)
    ''' <summary>
    ''' RaiseEvent can only be used inside the class that declares the event, so these Trigger
    ''' methods are how derived classes raise it. Handlers may set e.Cancel, and the caller reads
    ''' that flag after the method returns.
    ''' </summary>
    Protected Sub TriggerScanAudioStartEvent(e As CancelEventArgs)
        RaiseEvent ScanAudioStartEvent(Me, e)
    End Sub
    Public Event ScanAudioProgressEvent(sender As Object, e As ProgressCancelEventArgs)
    Protected Sub TriggerScanAudioProgressEvent(e As ProgressCancelEventArgs)
        RaiseEvent ScanAudioProgressEvent(Me, e)
    End Sub
    Public Event ScanAudioEndEvent(sender As Object, e As EventArgs)
    Protected Sub TriggerScanAudioEndEvent(e As EventArgs)
        RaiseEvent ScanAudioEndEvent(Me, e)
    End Sub
    Public Event AddAudioStartEvent(sender As Object, e As CancelEventArgs)
    Protected Sub TriggerAddAudioStartEvent(e As CancelEventArgs)
        RaiseEvent AddAudioStartEvent(Me, e)
    End Sub
    Public Event AddAudioProgressEvent(sender As Object, e As ProgressCancelEventArgs)
    Protected Sub TriggerAddAudioProgressEvent(e As ProgressCancelEventArgs)
        RaiseEvent AddAudioProgressEvent(Me, e)
    End Sub
    Public Event AddAudioEndEvent(sender As Object, e As EventArgs)
    Protected Sub TriggerAddAudioEndEvent(e As EventArgs)
        RaiseEvent AddAudioEndEvent(Me, e)
    End Sub
#End Region

    ''' <summary>
    ''' Creates the destination file that audio will be written to.
    ''' </summary>
    ''' <param name="destFileName">The destination filename.</param>
    ''' <param name="params">Format and attributes of the destination file.</param>
    ''' <param name="silentMode">Optional, defaults to False.</param>
    ''' <returns>Return code or zero if OK.</returns>
    Public MustOverride Function CreateDestinationFile(destFileName As String, params As CopyAudioFileDestFileParams, Optional silentMode As Boolean = False) As CopyResultEnum

    ''' <summary>
    ''' Adds an audio file from 0 to end.
    ''' </summary>
    ''' <param name="filename">Mandatory filename, must exist.</param>
    ''' <returns>Returns 0 if OK.</returns>
    ''' <remarks>Will be adding the file 'as-is', which is practically never what you want unless you've set <see cref="NormaliseModeEnum"/> and <see cref="Normalise"/> 
    ''' plus when previously parsing the object (via <see cref="CopyAudioFileBase.AutoFindExtro(String, TimeSpan, double, double?, ByRef TimeSpan)" />) to setup appropriate start position</remarks>
    Public Function AddFile(filename As String) As CopyResultEnum
        ' A start or end of -1 seconds means the start of the file or reading to the end. A zero
        ' retainLastSecs reads the whole file.
        Return AddFile(filename, TimeSpan.FromSeconds(-1.0), TimeSpan.FromSeconds(-1.0), TimeSpan.Zero)
    End Function
    ''' <summary>
    ''' Adds an audio file from 0 to End to the destination file
    ''' </summary>
    ''' <param name="filename">Mandatory filename, must exist</param>
    ''' <param name="retainLastSecs">If a valid timespan, any audio that is within this time of the end of the file, the system will keep reading/buffering until transferring.
    ''' It's purpose is to allow audio overlapping files to transfer more of the audio of the first file than it's absolute end before rolling to the next overlapping file. 
    ''' You need to knmow the required amount of 'overhang' that you want to 'absorb' in reverse for the audio gap at the end of the file.
    ''' To read the whole file in, set to TimeSpan.Zero (the default). 
    ''' For example, set to one second and it will read in the last second of the file. If it hits the extro (as per normal) within that read, it will stop there as usual, discarding the 
    ''' last second. However, if it hasn't stopped within that last second, it will have gathered up the last second so the last second will be force transferred and the read will stop there. This
    ''' process is cont'd until extro is hit.
    ''' </param>
    ''' <returns>Return code or zero if OK.</returns>
    Public Function AddFile(filename As String, retainLastSecs As TimeSpan) As CopyResultEnum
        ' Same -1 second start and end as the single-argument overload. Only the retain time is
        ' passed through.
        Return AddFile(filename, TimeSpan.FromSeconds(-1.0), TimeSpan.FromSeconds(-1.0), retainLastSecs)
    End Function
    ''' <summary>
    ''' Adds an audio file to the destination file
    ''' </summary>
    ''' <param name="filename">Required source filename (to be added to the file)</param>
    ''' <param name="startTime">Supply a start time here (relative to the start of the file) if you pre-determined the start position of the audio - supply TimeSpan.FromSeconds(-1) for the start of the file (default). 
    ''' Also, as a bonus, there is some intelligence, if you supply start/end times here, the end time is passed by reference and supplied back the 'last actual audio read'
    ''' i.e. the end time will get updated to the position in the file that the audio actually ended so you can pick up find the real end at that point. Would be particularly useful in a 'remix' application (FWIW, it is - I previously used
    ''' the function that got replaced by this new one for that purpose).</param>
    ''' <param name="endTime">Supply a start time here (relative to the start of the file) if you pre-determined the end position of the audio, this can be derived when auto topping. To read right to the end of the audio,
    ''' supply a negative number or a time after the endo of the audio</param>
    ''' <param name="retainLastSecs">If a valid timespan, any audio that is within this time of the end of the file, the system will keep reading/buffering until transferring.
    ''' It's purpose is to allow audio overlapping files to transfer more of the audio of the first file than it's absolute end before rolling to the next overlapping file. 
    ''' To read the whole file in, set to TimeSpan.Zero. To read say just the last second, set to one second 
    ''' </param>
    ''' <returns>Return code or zero if OK.</returns>
    ''' <remarks>See <see cref="AddFile(String)">AddFile</see>for further details, the <see cref="CopyAudioFile(String, String, CopyAudioFileParams, Boolean)">CopyAudioFile</see> function can be used also, it 'wraps the whole thing'
    ''' Note that there is NO check that you've previously set the required output parameters (as that might be 'by design' peculiar to the implementation)</remarks>
    Public MustOverride Function AddFile(filename As String, startTime As TimeSpan, endTime As TimeSpan, retainLastSecs As TimeSpan) As CopyResultEnum
    Public MustOverride Function AddSamples(samplesArray As Short()) As CopyResultEnum
    ''' <summary>
    ''' Used to tell the code to close and clean up the audio read/write processes since we're finished - normally these are kept alive across 'adds'
    ''' </summary>
    Public MustOverride Sub FinishDestAudioFile()
    ''' <summary>
    ''' Used to tell the 'reader/writer' to crash the process reading/writing, mark the 'writing' file as damaged and NOT save the output file. Means we end up with the SourceFile the same as the DestinationFile which 
    ''' we gotta hope the caller doesn't do anything unfortunate with.
    ''' </summary>
    ''' <remarks>Only needed if you cancel a copying process business, you need to call it to abandon everything</remarks>
    Public MustOverride Sub AbandonDestAudioFile()

    ''' <summary>
    ''' Copies a source audio file to a destination file in one go.
    ''' </summary>
    ''' <param name="sourceFilename">The file to copy from.</param>
    ''' <param name="destFilename">The file to copy to.</param>
    ''' <param name="params">Optional copy parameters.</param>
    ''' <param name="silentMode">Optional, defaults to False.</param>
    ''' <returns>Return code or zero if OK.</returns>
    Public MustOverride Function CopyAudioFile(sourceFilename As String, destFilename As String, Optional params As CopyAudioFileParams = Nothing, Optional silentMode As Boolean = False) As CopyResultEnum

    ''' <summary>
    ''' Creates the destination file, ready for writing to (<see cref="AddFile(String, TimeSpan, TimeSpan, TimeSpan)">AddFile</see> etc). 
    ''' </summary>
    ''' <param name="sampleWaveFormat">Mandatory Destination Wave format. The destination file samples should be init with this.</param>
    ''' <param name="expectedBufferDuration">Optional - if present gives an idea of the expected length of buffer you want. Not always possible to know in advance, but when you do, set it. I suppose it could be used to reduce
    ''' buffer resize events I guess.</param>
    ''' <param name="durationToAddHint">Optional - a hint as to the actuall amount of audio you are going to add. Not always possible to know in advance, but when you do, set it.</param>
    ''' <remarms>See <see cref="EndAddSamples"/> and <see cref="AddSamples">AddSamples</see></remarms>
    Public Overridable Sub BeginAddSamples(sampleWaveFormat As WaveFormat, expectedBufferDuration As TimeSpan?, durationToAddHint As TimeSpan?)

    End Sub

    ''' <summary>
    ''' Used to wrap up adding samples via <see cref="BeginAddSamples">BeginAddSampkes</see> and <see cref="AddSamples">AddSamples</see> - copies the added samples to the specifed file.
    ''' </summary>
    ''' <remarks>See <see cref="BeginAddSamples"/> and <see cref="AddSamples">AddSamples</see></remarks>
    Public Overridable Sub EndAddSamples()

    End Sub

    ''' <summary>
    ''' This basically 'tops' the audio from the end chopping off any 'silence' based on the percentage level (an amount, not Db).
    ''' </summary>
    ''' <param name="filename">The file to look at</param>
    ''' <param name="extroThresholdPerc">Essentially the level that will trigger an extro audio event. An Extro audio event is the same as the intro one, just at the end of the audio - the extro means the end of the audio however.</param>
    ''' <param name="returnExtroPosition">User by ref because they've filled it in. The extro position is the last audio the begins AFTER such as extro (is the very last audio in the file).</param>
    ''' <returns>Returns return code. If OK, the 'returnExtroPosition' will be set with the last audio time in the file (the last extro).</returns>
    Public Function AutoFindExtro(filename As String, extroThresholdPerc As Double, ByRef returnExtroPosition As TimeSpan) As CopyResultEnum
        ' The -1 second start means search back from the end of the file. Nothing means no custom
        ' gain.
        Return AutoFindExtro(filename, TimeSpan.FromSeconds(-1), extroThresholdPerc, Nothing, returnExtroPosition)
    End Function
    ''' <summary>
    ''' This basically 'tops' the audio from the end chopping off any 'silence' based on the percentage level (an amount, not Db).
    ''' </summary>
    ''' <param name="filename">The file to look at</param>
    ''' <param name="extroThresholddB">Essentially the level that will trigger an extro audio event. An Extro audio event is the same as the intro one, just at the end of the audio - the extro means the end of the audio however. This 
    ''' parameter is in dB (a negative number), the number is converted to a percentage and <see cref="AutoFindExtro(String, TimeSpan, Double, Double?, ByRef TimeSpan)">AutoFindExtro</see> is called with the result (which also does all the hard work)</param>
    ''' <param name="returnExtroPosition">User by ref because they've filled it in. The extro position is the last audio the begins AFTER such as extro (is the very last audio in the file).</param>
    ''' <returns>Returns return code. If OK, the 'returnExtroPosition' will be set with the last audio time in the file (the last extro).</returns>
    Public Function AutoFindExtroBydB(filename As String, extroThresholddB As Double, ByRef returnExtroPosition As TimeSpan) As CopyResultEnum
        ' No custom gain is passed. Only the threshold is converted from dB to a percentage.
        Return AutoFindExtro(filename, TimeSpan.FromSeconds(-1), MultimediaApi.ConvertDecibelsToPercentage(extroThresholddB), Nothing, returnExtroPosition)
    End Function
    ''' <summary>
    ''' This basically 'tops' the audio from the end chopping off any 'silence' based on the percentage level (an amount, not Db).
    ''' </summary>
    ''' <param name="filename">The file to look at</param>
    ''' <param name="extroThresholddB">Essentially the level that will trigger an extro audio event. An Extro audio event is the same as the intro one, just at the end of the audio - the extro means the end of the audio however. This 
    ''' parameter is in dB (a negative number), the number is converted to a percentage and <see cref="AutoFindExtro(String, TimeSpan, Double, Double?, ByRef TimeSpan)">AutoFindExtro</see> is called with the result (which also does all the hard work)</param>
    ''' <param name="customGaindB">Optional custom item gain (will be converted to a perc and passed down) - see <see cref="MultimediaApi.FindExtro(String, TimeSpan, Double, Double?)">FindExtro</see></param>
    ''' <param name="returnExtroPosition">User by ref because they've filled it in. The extro position is the last audio the begins AFTER such as extro (is the very last audio in the file).</param>
    ''' <returns>Returns return code. If OK, the 'returnExtroPosition' will be set with the last audio time in the file (the last extro).</returns>
    Public Function AutoFindExtroBydB(filename As String, extroThresholddB As Double, customGaindB As Double?, ByRef returnExtroPosition As TimeSpan) As CopyResultEnum
        ' The -1 second start means search back from the end of the file. The gain stays in dB and
        ' is converted in the five-argument overload.
        Return AutoFindExtroBydB(filename, TimeSpan.FromSeconds(-1), extroThresholddB, customGaindB, returnExtroPosition)
    End Function
    ''' <summary>
    ''' This basically 'tops' the audio from the end chopping off any 'silence' based on the percentage level (an amount, not Db).
    ''' </summary>
    ''' <param name="filename">The file to look at</param>
    ''' <param name="findBackwardsFrom">Optional - if 'unset', the code will look from the end of the file. If a valid time (possiblt via <see cref="CopyAudioFileBase.AutoFindExtro(String, Double, ByRef TimeSpan)">AutoFindExtro</see> but this param is optional
    ''' it simply means the code will look backwards from this point (good for a re-top e.g. after a virtual 'undo of the original top, or after a re-play etc etc. to find where the extro is  from a new position, (for the last two you want to 'enable' extro finding by calling <see cref="SetCurrentItemEndPosition(TimeSpan)"/> of course</param>
    ''' <param name="extroThresholddB">Essentially the level that will trigger an extro audio event. An Extro audio event is the same as the intro one, just at the end of the audio - the extro means the end of the audio however. This 
    ''' parameter is in dB (a negative number), the number is converted to a percentage and <see cref="AutoFindExtro(String, TimeSpan, Double, Double?, ByRef TimeSpan)">AutoFindExtro</see> is called with the result (which also does all the hard work)</param>
    ''' <param name="customGaindB">Optional custom item gain (will be converted to a perc and passed down) - see <see cref="MultimediaApi.FindExtro(String, TimeSpan, Double, Double?)">FindExtro</see></param>
    ''' <param name="returnExtroPosition">User by ref because they've filled it in. The extro position is the last audio the begins AFTER such as extro (is the very last audio in the file).</param>
    ''' <returns>Returns return code. If OK, the 'returnExtroPosition' will be set with the last audio time in the file (the last extro).</returns>
    Public Function AutoFindExtroBydB(filename As String, findBackwardsFrom As TimeSpan, extroThresholddB As Double, customGaindB As Double?, ByRef returnExtroPosition As TimeSpan) As CopyResultEnum
        ' This stays Nothing unless a gain is supplied.
        Dim customGaindPerc As Double?

        If customGaindB.HasValue Then
            ' Only the gain is divided by 100, turning a percentage into a fraction, so a
            ' converted value of 50 is passed as 0.5. The threshold below stays a percentage. If
            ' no gain is given, customGaindPerc stays Nothing and the search runs without a custom
            ' gain.
            customGaindPerc = MultimediaApi.ConvertDecibelsToPercentage(customGaindB.Value) / 100.0
        End If

        Return AutoFindExtro(filename, findBackwardsFrom, MultimediaApi.ConvertDecibelsToPercentage(extroThresholddB), customGaindPerc, returnExtroPosition)
    End Function
    ''' <summary>
    ''' This basically 'tops' the audio from the end chopping off any 'silence' based on the percentage level (an amount, not Db).
    ''' </summary>
    ''' <param name="filename">The file to look at</param>
    ''' <param name="findBackwardsFrom">Optional - if 'unset', the code will look from the end of the file. If a valid time (possiblt via <see cref="CopyAudioFileBase.AutoFindExtro(String, Double, ByRef TimeSpan)">AutoFindExtro</see> but this param is optional
    ''' it simply means the code will look backwards from this point (good for a re-top e.g. after a virtual 'undo of the original top, or after a re-play etc etc. to find where the extro is  from a new position, (for the last two you want to 'enable' extro finding by calling <see cref="SetCurrentItemEndPosition(TimeSpan)"/> of course</param>
    ''' <param name="extroThresholdPerc">Essentially the level that will trigger an extro audio event. An Extro audio event is the same as the intro one, just at the end of the audio - the extro means the end of the audio however.</param>
    ''' <param name="customGainScaleFactor">Optional custom normaliser level in % - only really used for the 'intro/ext' fade model where the code will re-normalise the voiceover in 'memory' which allows us to reasonably consistently determine the start/end where most op's (like me) want them to be.</param>
    ''' <param name="returnExtroPosition">User by ref because they've filled it in. The extro position is the last audio the begins AFTER such as extro (is the very last audio in the file).</param>
    ''' <returns>Returns return code. If OK, the 'returnExtroPosition' will be set with the last audio time in the file.</returns>
    Public MustOverride Function AutoFindExtro(filename As String, findBackwardsFrom As TimeSpan, extroThresholdPerc As Double, customGainScaleFactor As Double?, ByRef returnExtroPosition As TimeSpan) As CopyResultEnum

    ''' <summary>
    ''' Local function to populate the <see cref="LevelsSummary"/>, basically only puts values IN if the value passed exceeds the existing value - but missing values in the original will simply use the passed value
    ''' even if say it is 0
    ''' </summary>
    ''' <param name="maxLeftdB">0 or maxLeft value</param>
    ''' <param name="maxRightdB">0 or maxRight value</param>
    ''' <param name="maxLeftRMSdB">0 or maxLeftRMS</param>
    ''' <param name="maxRightRMSdB">0 or maxRightRMS value</param>
    ''' <remarks>Only concerns itself with levels, e.g. does not overwrite non levels like full scale. This is useful to 'callers' cos if the calling routine starts adding files, the only way to sync the original file summary is to 'run through the files'
    ''' with another calling routine or summary scanning function</remarks>
    Public Overridable Sub UpdateLevelsSummary(maxLeftdB As Single?, maxRightdB As Single?, maxLeftRMSdB As Single?, maxRightRMSdB As Single?)
        Dim levSum As LevelsSummary

        ' When a summary already exists, levSum refers to that same object, so the comparisons
        ' below change it in place and the change is then notified directly. A new object is made
        ' only when LevelsSummary is still Nothing.
        levSum = LevelsSummary  'copy or create it
        If levSum Is Nothing Then
            levSum = New LevelsSummary
        End If

        'only put them in if they exceed whats already there
        If maxLeftdB.HasValue AndAlso (Not levSum.LeftMaxdB.HasValue OrElse maxLeftdB > levSum.LeftMaxdB) Then levSum.LeftMaxdB = maxLeftdB
        If maxRightdB.HasValue AndAlso (Not levSum.RightMaxdB.HasValue OrElse maxRightdB > levSum.RightMaxdB) Then levSum.RightMaxdB = maxRightdB
        If maxLeftRMSdB.HasValue AndAlso (Not levSum.LeftRMSClassic.HasValue OrElse maxLeftRMSdB > levSum.LeftRMSClassic) Then levSum.LeftRMSClassic = maxLeftRMSdB
        If maxRightRMSdB.HasValue AndAlso (Not levSum.RightRMSClassic.HasValue OrElse maxRightRMSdB > levSum.RightRMSClassic) Then levSum.RightRMSClassic = maxRightRMSdB
        ' I dont do modern or LUFS here, assume you use a discrete function for that

        _LevelsSummary = levSum  'send it
        NotifyPropertyChanged("LevelsSummary")
    End Sub

    ''' <summary>
    ''' Returns the current 'error' in string form.
    ''' </summary>
    ''' <returns>The human readble description of the current error or the text 'Unknown problem' + error number if not found.</returns>
    Public Function GetLastErrorDescription() As String
        Dim desc As String

        ' An empty or whitespace description falls back to the numeric code, for example "Unknown
        ' problem, the code was 7".
        desc = EnumFunctions.EnumDescription(_LastErrorCode)
        If String.IsNullOrWhiteSpace(desc) Then
            desc = "Unknown problem, the code was " & CInt(_LastErrorCode)
        End If
        Return desc
    End Function

End Class

''' <summary>
''' These are the settings for creating a destination file. The attributes default to Normal, and
''' the format has no default.
''' </summary>
Public Class CopyAudioFileDestFileParams
    Public DestinationFormat As AudioFormat
    Public DestFileAttributes As IO.FileAttributes = IO.FileAttributes.Normal
End Class
''' <summary>
''' Start and end default to -1 seconds, the same unset marker used by AddFile. Tags are not copied
''' unless CopyTags is set.
''' </summary>
Public Class CopyAudioFileParams
    Public DestinationFormat As AudioFormat
    Public StartTime As TimeSpan = TimeSpan.FromSeconds(-1.0)
    Public EndTime As TimeSpan = TimeSpan.FromSeconds(-1.0)
    Public CopyTags As Boolean = False
    Public DestFileAttributes As IO.FileAttributes = IO.FileAttributes.Normal
End Class

''' <summary>
''' This carries a LevelsStructure in a public field. It is set once by the constructor, but callers
''' can overwrite it.
''' </summary>
Public NotInheritable Class LevelChangedEventArgs
    Inherits EventArgs
    Public Levels As LevelsStructure
    Public Sub New(newLevels As LevelsStructure)
        Levels = newLevels
    End Sub
End Class
