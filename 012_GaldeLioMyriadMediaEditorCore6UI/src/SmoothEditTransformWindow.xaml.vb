Imports System.ComponentModel
Imports System.Windows
Imports GaldeLio.Common6.UI
Imports GaldeLio.Common6.Metrics
Imports GaldeLio.MyriadMediaEditorCore6.UI.My.Resources
Imports GaldeLio.Common6

''' <summary>
''' This is the parent window for the SmoothEdit functions. It holds the panel that each transform uses
''' </summary>
Partial Public Class SmoothEditTransformWindow
    Inherits Window
    Implements INotifyPropertyChanged

    #Region "Constructors and base stuff"
    Public Sub New()
        InitializeComponent()
    End Sub

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' The name must match the public property exactly. The XAML bindings use these names as their
    ''' Path, and a misspelt name leaves the control showing a stale value.
    ''' </summary>
    Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

    ''' <summary>
    ''' The watcher is created with this window during construction and is told about every OK and
    ''' Cancel through UserClickedOk and UserClickedCancel.
    ''' </summary>
    Private ReadOnly _WindowWatcher As New WindowWatcher(Me)

    Protected Overrides Sub OnSourceInitialized(ByVal e As EventArgs)
        ' The background hook is applied only when the dark theme is active. Otherwise the window
        ' keeps its XAML styling.
        If TelerikMethods.Current.IsDarkTheme Then
            BackgroundColourManager.HookWindowForBackground(Me)
        End If
    End Sub

    Private Sub OkButton_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles OkButton.Click
        ' For duck transform, the fade up and fade down times should not be longer than the selection length
        If TransformType = TransformTypeEnum.Duck Then
            ' Fade down and fade up each count only when its checkbox is on, so a disabled fade
            ' adds nothing however long its duration is. For example, a 2 s fade down plus a 3 s
            ' fade up needs 5 s, so a 4 s selection is refused.
            Dim fadeInTime = If(DuckParams.UseFadeDown, DuckParams.FadeDownDurationSeconds, 0) +
                             If(DuckParams.UseFadeUp, DuckParams.FadeUpDurationSeconds, 0)
            ' The test is strictly greater, so fades that exactly fill the selection are accepted.
            ' SelectionLength is set only by Duck, so this check relies on Duck having run first.
            If fadeInTime > SelectionLength.TotalSeconds Then
                MessageBox.Show(PlayoutStringResources.ChosenFadeDurationsLongerThanTimeSelectedText,
                                GetApplicationTitle(),
                                MessageBoxButton.OK, MessageBoxImage.Warning)
                ' DialogResult stays unset, so the window stays open and the user can shorten the
                ' fades or turn one off and press OK again.
                Exit Sub
            End If
        End If

        _WindowWatcher.UserClickedOk()
        ' Setting DialogResult closes the modal window and makes ShowDialog return True. It may
        ' only be set while the window is shown through ShowDialog, which every public function
        ' here does. The watcher is told first, before the window closes.
        DialogResult = True
    End Sub

    Private Sub CancelButton_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles CancelButton.Click
        ' The Cancel button has IsCancel set in XAML, so WPF itself sets DialogResult to False and
        ' closes the window, and Escape does the same. This handler only needs to tell the
        ' watcher. OK has IsDefault set, so pressing Enter also runs the duck check.
        _WindowWatcher.UserClickedCancel()
    End Sub

    Public Enum TransformTypeEnum
        None

        MixPaste

        Amplify

        Duck

        Normalise

        RMSNormalise

        Vibrato

        ''' <summary>
        ''' The Description text is the display form of Compand. The enum name itself stays short.
        ''' </summary>
        <Description("Compress/Expand")>
        Compand

        Delay

        Flanger

        DeleteSilence

        TimeStretch

        PitchShift

    End Enum


    ''' <summary>
    ''' Until one of the public functions sets it, this holds None, the enum default, so the duck
    ''' check in OkButton_Click does not apply.
    ''' </summary>
    Private _TransformType As TransformTypeEnum

    Public Property TransformType As TransformTypeEnum
        Get
            Return _TransformType
        End Get
        Set(ByVal value As TransformTypeEnum)
            ' Notifying only on a real change keeps a TwoWay binding from echoing its own update
            ' back to the control.
            If _TransformType <> value Then

                _TransformType = value
                NotifyPropertyChanged("TransformType")

            End If
        End Set
    End Property

    ''' <summary>
    ''' The length of the current selection
    ''' </summary>
    Private _SelectionLength As TimeSpan
    ''' <summary>
    ''' This stays TimeSpan.Zero unless Duck sets it, and the only code that reads it is the duck
    ''' check in OkButton_Click.
    ''' </summary>
    Public Property SelectionLength As TimeSpan
        Get
            Return _SelectionLength
        End Get
        Set(ByVal value As TimeSpan)
            If _SelectionLength <> value Then

                _SelectionLength = value
                NotifyPropertyChanged("SelectionLength")

            End If
        End Set
    End Property

#End Region


#Region "Mix Paste"
    ''' <summary>
    ''' Show the dialog with MixPaste parameters (input dB and output dB for clipping avoidance)
    ''' </summary>
    ''' <param name="inputdB">In and Out parameter - provide the default value and will be overwritten with the selected value</param>
    ''' <param name="outputdB">In and Out parameter - provide the default value and will be overwritten with the selected value</param>
    ''' <returns>Returns true if Okay is clicked (with the input/output values), false if it is cancelled</returns>
    ''' <remarks>This function handles the window show and close so the caller code is a bit more straightforward</remarks>
    Public Function MixPaste(ByRef inputdB As Double, ByRef outputdB As Double) As Boolean
        ' The type is set before the values and before ShowDialog, so the duck check in
        ' OkButton_Click sees the right type while the dialog is open.
        TransformType = TransformTypeEnum.MixPaste
        MixPasteInputdB = inputdB
        MixPasteOutputdB = outputdB
        ' ShowDialog returns a nullable Boolean, and in an If a Nothing result counts as False,
        ' the same as Cancel. A WPF window can be shown modally only once, so each instance serves
        ' a single call to one of these functions.
        If ShowDialog() Then
            inputdB = MixPasteInputdB
            outputdB = MixPasteOutputdB
            ' Both branches call Close after ShowDialog has returned, so every path out of the
            ' function ends the same way.
            Close()
            Return True
        Else
            Close()
            Return False
        End If
    End Function

    Private _MixPasteInputdB As Double
    Public Property MixPasteInputdB As Double
        Get
            Return _MixPasteInputdB
        End Get
        Set(ByVal value As Double)
            ' Equals is used instead of <>, so NaN compares equal to NaN and setting NaN again
            ' raises no change notification.
            If Not _MixPasteInputdB.Equals(value) Then

                _MixPasteInputdB = value
                NotifyPropertyChanged("MixPasteInputdB")

            End If
        End Set
    End Property

    Private _MixPasteOutputdB As Double
    Public Property MixPasteOutputdB As Double
        Get
            Return _MixPasteOutputdB
        End Get
        Set(ByVal value As Double)
            If Not _MixPasteOutputdB.Equals(value) Then

                _MixPasteOutputdB = value
                NotifyPropertyChanged("MixPasteOutputdB")

            End If
        End Set
    End Property
#End Region

#Region "Amplify"
    ''' <summary>
    ''' Show the dialog with the Amplify parameters (dB level, can be positive or negative)
    ''' </summary>
    ''' <param name="valuedB">In and Out parameter - provide the default value and will be overwritten with the selected value</param>
    ''' <returns>Returns true if Okay is clicked (with the input/output values), false if it is cancelled</returns>
    Public Function Amplify(ByRef valuedB As Double) As Boolean
        TransformType = TransformTypeEnum.Amplify
        AmplifydB = valuedB

        If ShowDialog() Then
            ' This reads the backing field rather than the property. The value is the same,
            ' because the setter writes the field directly.
            valuedB = _AmplifydB
            Close()
            Return True
        Else
            Close()
            Return False
        End If
    End Function


    Private _AmplifydB As Double
    Public Property AmplifydB As Double
        Get
            Return _AmplifydB
        End Get
        Set(ByVal value As Double)
            If Not _AmplifydB.Equals(value) Then

                _AmplifydB = value
                NotifyPropertyChanged("AmplifydB")

            End If
        End Set
    End Property
#End Region

#Region "Duck"

    ''' <summary>
    ''' Show the dialog with the Duck parameters.
    ''' </summary>
    ''' <returns>Returns true if Okay is clicked (with the input/output values), false if it is cancelled</returns>
    ''' <param name="params">Ref param because the duck params could keep a user's previous selection</param>
    ''' <param name="selectionLength">Length of the currently selected audio</param>
    Public Function Duck(ByVal params As SmoothEditDuckParams, ByVal selectionLength As TimeSpan) As Boolean
        ' A missing params object returns False without showing anything, so the caller gets the
        ' same result as a Cancel.
        If params Is Nothing Then Return False

        TransformType = TransformTypeEnum.Duck
        ' The params object is held by reference, not copied. Any change made to it while the
        ' dialog is open is already in the caller's object, even after Cancel, because nothing
        ' rolls it back.
        DuckParams = params
        Me.SelectionLength = selectionLength

        If ShowDialog() Then
            Close()
            Return True
        Else
            Close()
            Return False
        End If
    End Function

    Private _DuckParams As SmoothEditDuckParams
    Public Property DuckParams As SmoothEditDuckParams
        Get
            Return _DuckParams
        End Get
        Set(ByVal value As SmoothEditDuckParams)
            ' The field starts as Nothing, so the first assignment always raises PropertyChanged.
            ' Later assignments raise it only when Equals reports a difference.
            If _DuckParams Is Nothing OrElse Not _DuckParams.Equals(value) Then
                _DuckParams = value
                NotifyPropertyChanged("DuckParams")
            End If
        End Set
    End Property
#End Region

#Region "Normalise"
    ''' <summary>
    ''' Shows the peak normalise values (level in dB and whether to adjust for DC bias). Both ByRef
    ''' arguments are overwritten only when OK is clicked.
    ''' </summary>
    Public Function Normalise(ByRef valuedB As Double, ByRef adjustDcBias As Boolean) As Boolean
        TransformType = TransformTypeEnum.Normalise
        NormalisedB = valuedB
        NormaliseDcBias = adjustDcBias
        ' Peak normalise shows the DC bias checkbox. Through the inverse converter in XAML, this
        ' flag also sets IsNegative on the decibel control to False.
        NormaliseShowDcBias = True

        If ShowDialog() Then
            valuedB = _NormalisedB
            adjustDcBias = _NormaliseDcBias
            Close()
            Return True
        Else
            Close()
            Return False
        End If
    End Function

    ''' <summary>
    ''' This shares NormalisedB and the normalise panel with Normalise. Only NormaliseShowDcBias
    ''' tells the two modes apart.
    ''' </summary>
    Public Function RMSNormalise(ByRef valuedB As Double) As Boolean
        TransformType = TransformTypeEnum.RMSNormalise
        NormalisedB = valuedB
        ' RMS normalise hides the DC bias checkbox and sets IsNegative to True. NormaliseDcBias is
        ' left as it was and is not returned to the caller.
        NormaliseShowDcBias = False

        If ShowDialog() Then
            valuedB = _NormalisedB
            Close()
            Return True
        Else
            Close()
            Return False
        End If
    End Function

    Private _NormalisedB As Double
    Public Property NormalisedB As Double
        Get
            Return _NormalisedB
        End Get
        Set(ByVal value As Double)
            If Not _NormalisedB.Equals(value) Then

                _NormalisedB = value
                NotifyPropertyChanged("NormalisedB")

            End If
        End Set
    End Property

    Private _NormaliseShowDcBias As Boolean
    Public Property NormaliseShowDcBias As Boolean
        Get
            Return _NormaliseShowDcBias
        End Get
        Set(ByVal value As Boolean)
            If _NormaliseShowDcBias <> value Then

                _NormaliseShowDcBias = value
                NotifyPropertyChanged("NormaliseShowDcBias")

            End If
        End Set
    End Property

    Private _NormaliseDcBias As Boolean
    Public Property NormaliseDcBias As Boolean
        Get
            Return _NormaliseDcBias
        End Get
        Set(ByVal value As Boolean)
            If _NormaliseDcBias <> value Then

                _NormaliseDcBias = value
                NotifyPropertyChanged("NormaliseDcBias")

            End If
        End Set
    End Property
#End Region

#Region "Vibrato"
    ''' <summary>
    ''' Show the dialog with the Vibrato parameters (pitch variation percent and frequency)
    ''' </summary>
    ''' <param name="percent">In and Out parameter - initialise with the default value and it will be overwritten with the selected value</param>
    ''' <param name="frequency">In and Out parameter - initialise with the default value and it will be overwritten with the selected value</param>
    ''' <returns>Returns true if Okay is clicked (with the input/output values), false if it is cancelled</returns>
    Public Function Vibrato(ByRef percent As Integer, ByRef frequency As Integer) As Boolean
        TransformType = TransformTypeEnum.Vibrato
        VibratoPercent = percent
        VibratoFrequency = frequency

        If ShowDialog() Then
            percent = _VibratoPercent
            frequency = _VibratoFrequency
            Close()
            Return True
        Else
            Close()
            Return False
        End If
    End Function

    Private _VibratoPercent As Integer
    Public Property VibratoPercent As Integer
        Get
            Return _VibratoPercent
        End Get
        Set(ByVal value As Integer)
            If _VibratoPercent <> value Then

                _VibratoPercent = value
                NotifyPropertyChanged("VibratoPercent")

            End If
        End Set
    End Property

    Private _VibratoFrequency As Integer
    Public Property VibratoFrequency As Integer
        Get
            Return _VibratoFrequency
        End Get
        Set(ByVal value As Integer)
            If _VibratoFrequency <> value Then

                _VibratoFrequency = value
                NotifyPropertyChanged("VibratoFrequency")

            End If
        End Set
    End Property

    Private Sub VibratoDalekPresetButton_Click(sender As Object, e As RoutedEventArgs) Handles VibratoDalekPresetButton.Click
        ' The frequency slider snaps to ticks of 10 between 10 and 100, so 30 is a value the user
        ' could also pick by hand. Percent 100 is the top of its 0 to 100 slider.
        VibratoFrequency = 30
        VibratoPercent = 100
    End Sub

#End Region


#Region "Compand"
    ''' <summary>
    ''' Show the dialog with the Compand parameters (compress threshold, percent compress and attack)
    ''' </summary>
    ''' <param name="thresholddB">In and Out parameter (initialise - overwritten) compression threshold in dB</param>
    ''' <param name="percent">In and Out parameter (initialise - overwritten) compression percent</param>
    ''' <param name="attackMs">In and Out parameter (initialise - overwritten) compression attack time in ms</param>
    ''' <param name="doCompress">True if compression - false if expansion</param>
    ''' <returns>Returns true OK, false if cancelled</returns>
    Public Function Compand(ByRef thresholddB As Double, ByRef percent As Integer, ByRef attackMs As Integer, _
                            ByVal doCompress As Boolean) As Boolean
        TransformType = TransformTypeEnum.Compand
        CompressThresholddB = thresholddB
        CompressPercent = percent
        CompressAttackMs = attackMs
        ' The compress or expand mode is passed in only. doCompress is ByVal and is never written
        ' back, so the dialog cannot change it for the caller.
        CompandCompressMode = doCompress

        If ShowDialog() Then
            thresholddB = CompressThresholddB
            percent = CompressPercent
            attackMs = CompressAttackMs
            Close()
            Return True
        Else
            Close()
            Return False
        End If
    End Function

    Private _CompandCompressMode As Boolean
    Public Property CompandCompressMode As Boolean
        Get
            Return _CompandCompressMode
        End Get
        Set(ByVal value As Boolean)
            If _CompandCompressMode <> value Then

                _CompandCompressMode = value
                NotifyPropertyChanged("CompandCompressMode")

            End If
        End Set
    End Property

    Private _CompressThresholddB As Double
    Public Property CompressThresholddB As Double
        Get
            Return _CompressThresholddB
        End Get
        Set(ByVal value As Double)
            If Not _CompressThresholddB.Equals(value) Then

                _CompressThresholddB = value
                NotifyPropertyChanged("CompressThresholddB")

            End If
        End Set
    End Property

    Private _CompressPercent As Integer
    Public Property CompressPercent As Integer
        Get
            Return _CompressPercent
        End Get
        Set(ByVal value As Integer)
            If _CompressPercent <> value Then

                _CompressPercent = value
                NotifyPropertyChanged("CompressPercent")

            End If
        End Set
    End Property

    Private _CompressAttackMs As Integer
    Public Property CompressAttackMs As Integer
        Get
            Return _CompressAttackMs
        End Get
        Set(ByVal value As Integer)
            If _CompressAttackMs <> value Then

                _CompressAttackMs = value
                NotifyPropertyChanged("CompressAttackMs")

            End If
        End Set
    End Property

#End Region

#Region "Delay"
    ''' <summary>
    ''' Show the dialog with the Delay parameters (level1 percent, level2 percent, delay time)
    ''' </summary>
    ''' <param name="levelPercent">In and Out parameter (initialise - overwritten) level 1 percent</param>
    ''' <param name="repeatLevelPercent">In and Out parameter (initialise - overwritten) level 2 percent</param>
    ''' <param name="timeMs">In and Out parameter (initialise - overwritten) delay time in ms</param>
    ''' <returns>Returns true OK, false if cancelled</returns>
    Public Function Delay(ByRef levelPercent As Integer, ByRef repeatLevelPercent As Integer, ByRef timeMs As Integer) As Boolean
        TransformType = TransformTypeEnum.Delay
        DelayLevelPercent = levelPercent
        DelayRepeatLevelPercent = repeatLevelPercent
        DelayTimeMs = timeMs

        If ShowDialog() Then
            levelPercent = DelayLevelPercent
            repeatLevelPercent = DelayRepeatLevelPercent
            timeMs = DelayTimeMs
            Close()
            Return True
        Else
            Close()
            Return False
        End If
    End Function

    Private _DelayLevelPercent As Integer
    Public Property DelayLevelPercent As Integer
        Get
            Return _DelayLevelPercent
        End Get
        Set(ByVal value As Integer)
            If _DelayLevelPercent <> value Then

                _DelayLevelPercent = value
                NotifyPropertyChanged("DelayLevelPercent")

            End If
        End Set
    End Property

    Private _DelayRepeatLevelPercent As Integer
    Public Property DelayRepeatLevelPercent As Integer
        Get
            Return _DelayRepeatLevelPercent
        End Get
        Set(ByVal value As Integer)
            If _DelayRepeatLevelPercent <> value Then

                _DelayRepeatLevelPercent = value
                NotifyPropertyChanged("DelayRepeatLevelPercent")

            End If
        End Set
    End Property

    Private _DelayTimeMs As Integer
    Public Property DelayTimeMs As Integer
        Get
            Return _DelayTimeMs
        End Get
        Set(ByVal value As Integer)
            If _DelayTimeMs <> value Then

                _DelayTimeMs = value
                NotifyPropertyChanged("DelayTimeMs")

            End If
        End Set
    End Property

#End Region

#Region "Flanger"
    ''' <summary>
    ''' Show the dialog with the Flanger parameters (level1 percent, level2 percent, delay time, sweep depth, sweep level)
    ''' </summary>
    ''' <param name="levelPercent">In and Out parameter ( initialise - overwritten) level 1 percent</param>
    ''' <param name="repeatLevelPercent">In and Out parameter (initialise - overwritten) level 2 percent</param>
    ''' <param name="timeMs">In and Out parameter (initialise - overwritten) delay time in ms</param>
    ''' <returns>Returns true OK, false if cancelled</returns>
    Public Function Flanger(ByRef levelPercent As Integer, ByRef repeatLevelPercent As Integer, ByRef timeMs As Integer, _
                            ByRef sweepDepth As Integer, ByRef sweepLevel As Integer) As Boolean
        TransformType = TransformTypeEnum.Flanger
        FlangerLevelPercent = levelPercent
        FlangerRepeatLevelPercent = repeatLevelPercent
        ' The caller's delay time in ms is stored as FlangerDelayRate, and on OK it is copied back
        ' into timeMs unchanged.
        FlangerDelayRate = timeMs
        FlangerSweepDepth = sweepDepth
        FlangerSweepLevel = sweepLevel

        If ShowDialog() Then
            levelPercent = FlangerLevelPercent
            repeatLevelPercent = FlangerRepeatLevelPercent
            timeMs = FlangerDelayRate
            sweepDepth = FlangerSweepDepth
            sweepLevel = FlangerSweepLevel
            Close()
            Return True
        Else
            Close()
            Return False
        End If
    End Function

    Private _FlangerLevelPercent As Integer
    Public Property FlangerLevelPercent As Integer
        Get
            Return _FlangerLevelPercent
        End Get
        Set(ByVal value As Integer)
            If _FlangerLevelPercent <> value Then

                _FlangerLevelPercent = value
                NotifyPropertyChanged("FlangerLevelPercent")

            End If
        End Set
    End Property

    Private _FlangerRepeatLevelPercent As Integer
    Public Property FlangerRepeatLevelPercent As Integer
        Get
            Return _FlangerRepeatLevelPercent
        End Get
        Set(ByVal value As Integer)
            If _FlangerRepeatLevelPercent <> value Then

                _FlangerRepeatLevelPercent = value
                NotifyPropertyChanged("FlangerRepeatLevelPercent")

            End If
        End Set
    End Property

    Private _FlangerDelayRate As Integer
    Public Property FlangerDelayRate As Integer
        Get
            Return _FlangerDelayRate
        End Get
        Set(ByVal value As Integer)
            If _FlangerDelayRate <> value Then

                _FlangerDelayRate = value
                NotifyPropertyChanged("FlangerDelayRate")

            End If
        End Set
    End Property

    Private _FlangerSweepDepth As Integer
    Public Property FlangerSweepDepth As Integer
        Get
            Return _FlangerSweepDepth
        End Get
        Set(ByVal value As Integer)
            If _FlangerSweepDepth <> value Then

                _FlangerSweepDepth = value
                NotifyPropertyChanged("FlangerSweepDepth")

            End If
        End Set
    End Property

    Private _FlangerSweepLevel As Integer
    Public Property FlangerSweepLevel As Integer
        Get
            Return _FlangerSweepLevel
        End Get
        Set(ByVal value As Integer)
            If _FlangerSweepLevel <> value Then

                _FlangerSweepLevel = value
                NotifyPropertyChanged("FlangerSweepLevel")

            End If
        End Set
    End Property
#End Region


#Region "Delete Silence"
    ''' <summary>
    ''' Show the dialog called Delete Silence parameters (silence threshold in dB, attack in ms, release in ms)
    ''' </summary>
    ''' <param name="threshold">In and Out parameter (initialise - overwritten) silence threshold in dB</param>
    ''' <param name="attackMs">In and Out parameter (initialise - overwritten) silence attack time in ms</param>
    ''' <param name="releaseMs">In and Out parameter (initialise - overwritten) silence release time in ms</param>
    ''' <returns>Returns true OK, false if cancelled</returns>
    Public Function DeleteSilence(ByRef threshold As Double, ByRef attackMs As Integer, ByRef releaseMs As Integer) As Boolean
        TransformType = TransformTypeEnum.DeleteSilence
        DeleteSilenceThresholddB = threshold
        DeleteSilenceAttackMs = attackMs
        DeleteSilenceReleaseMs = releaseMs

        If ShowDialog() Then
            threshold = DeleteSilenceThresholddB
            attackMs = DeleteSilenceAttackMs
            releaseMs = DeleteSilenceReleaseMs
            Close()
            Return True
        Else
            Close()
            Return False
        End If
    End Function

    Private _DeleteSilenceThresholddB As Double
    Public Property DeleteSilenceThresholddB As Double
        Get
            Return _DeleteSilenceThresholddB
        End Get
        Set(ByVal value As Double)
            If Not _DeleteSilenceThresholddB.Equals(value) Then

                _DeleteSilenceThresholddB = value
                NotifyPropertyChanged("DeleteSilenceThresholddB")

            End If
        End Set
    End Property

    Private _DeleteSilenceAttackMs As Integer
    Public Property DeleteSilenceAttackMs As Integer
        Get
            Return _DeleteSilenceAttackMs
        End Get
        Set(ByVal value As Integer)
            If _DeleteSilenceAttackMs <> value Then

                _DeleteSilenceAttackMs = value
                NotifyPropertyChanged("DeleteSilenceAttackMs")

            End If
        End Set
    End Property

    Private _DeleteSilenceReleaseMs As Integer
    Public Property DeleteSilenceReleaseMs As Integer
        Get
            Return _DeleteSilenceReleaseMs
        End Get
        Set(ByVal value As Integer)
            If _DeleteSilenceReleaseMs <> value Then

                _DeleteSilenceReleaseMs = value
                NotifyPropertyChanged("DeleteSilenceReleaseMs")

            End If
        End Set
    End Property
#End Region

#Region "Time Stretch"
    ''' <summary>
    ''' Show the dialog with the Time Stretch parameters (new length. Perserve pitch)
    ''' </summary>
    ''' <param name="originalLength">Supply the original length of the sample (source or selection length)</param>
    ''' <param name="newLength">In and Out parameter - initialise with the original length and returns the new length</param>
    ''' <param name="preservePitch">In and Out parameter (initialise - overwritten) true if pitch is to be preserved</param>
    ''' <returns>Returns true OK, false if cancelled</returns>
    Public Function Stretch(originalLength As TimeSpan, ByRef newLength As TimeSpan, ByRef preservePitch As Boolean) As Boolean
        TransformType = TransformTypeEnum.TimeStretch
        ' The original length is for display only and is never returned. On OK only the new length
        ' and the preserve pitch flag go back to the caller.
        StretchOriginalLength = originalLength
        StretchNewLength = newLength
        StretchPreservePitch = preservePitch

        If ShowDialog() Then
            newLength = StretchNewLength
            preservePitch = StretchPreservePitch
            Close()
            Return True
        Else
            Close()
            Return False
        End If
    End Function

    Private _StretchOriginalLength As TimeSpan
    Public Property StretchOriginalLength As TimeSpan
        Get
            Return _StretchOriginalLength
        End Get
        Set(ByVal value As TimeSpan)
            If _StretchOriginalLength <> value Then

                _StretchOriginalLength = value
                NotifyPropertyChanged("StretchOriginalLength")

            End If
        End Set
    End Property

    Private _StretchNewLength As TimeSpan
    Public Property StretchNewLength As TimeSpan
        Get
            Return _StretchNewLength
        End Get
        Set(ByVal value As TimeSpan)
            If _StretchNewLength <> value Then

                _StretchNewLength = value
                NotifyPropertyChanged("StretchNewLength")

            End If
        End Set
    End Property

    Private _StretchPreservePitch As Boolean
    Public Property StretchPreservePitch As Boolean
        Get
            Return _StretchPreservePitch
        End Get
        Set(ByVal value As Boolean)
            If _StretchPreservePitch <> value Then

                _StretchPreservePitch = value
                NotifyPropertyChanged("StretchPreservePitch")

            End If
        End Set
    End Property
#End Region

#Region "Pitch Shift"
    ''' <summary>
    ''' Show the dialog with the Pitch Shift parameters (Newrate)
    ''' </summary>
    ''' <param name="rate">In and Out parameter (initialise - overwritten) the new pitch rate</param>
    ''' <returns>Returns true OK, false if cancelled</returns>
    Public Function PitchShift(ByRef rate As Integer) As Boolean
        TransformType = TransformTypeEnum.PitchShift
        PitchShiftRate = rate

        If ShowDialog() Then
            rate = PitchShiftRate
            Close()
            Return True
        Else
            Close()
            Return False
        End If
    End Function

    Private _PitchShiftRate As Integer
    Public Property PitchShiftRate As Integer
        Get
            Return _PitchShiftRate
        End Get
        Set(ByVal value As Integer)
            If _PitchShiftRate <> value Then

                _PitchShiftRate = value
                NotifyPropertyChanged("PitchShiftRate")

            End If
        End Set
    End Property
#End Region

End Class
