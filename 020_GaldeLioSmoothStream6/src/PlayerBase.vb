' Defines the abstract contract for a media player engine: subclasses implement loading,
' initialising, opening, seeking, playing, pausing and closing media, plus loop control. The base
' class keeps the shared settings. Volume and gain are stored here and pushed to the engine
' through DoSetPlayVolumeWork and DoSetPlayGainWork, so the subclass applies the actual output
' level. Status and IsPlaying can be changed only by subclasses. Open results carry an enum code
' and an optional message, and Description attributes supply the readable text.
Imports System.ComponentModel
Imports System.Threading.Tasks

Public MustInherit Class PlayerBase
    'This class defines the basic functions of a media player that uses one of the SmoothStream engines to do the work



#Region "Private Variables"
    Private _Callback As IPlayerCallback
    Private _PlayerReference As Integer
    Private _WaveBufferLengthms As Integer
    Private _NumberWaveBuffers As Int16

    ''' <summary>
    ''' The base never applies this factor itself; it only re-sends the last volume when the factor
    ''' changes, so a subclass must read VolumeScaleFactor to use it.
    ''' </summary>
    Private _VolumeScaleFactor As Double = 1
    ''' <summary>
    ''' Holds the last requested volume, starting at 100; PlayVolume returns it even before any
    ''' engine call.
    ''' </summary>
    Private _LastVolumeSet As Single = 100
    Private _PlayGain As Double = 1

    Private _Status As StatusEnum = StatusEnum.Closed
    Private _IsPlaying As Boolean
    Private _ReportErrors As Boolean
#End Region

#Region "Public Enums"
    ''' <summary>
    ''' Bit flags let an engine report both capabilities at once, for example 48 for SupportsLooping
    ''' Or SupportsPlayRate.
    ''' </summary>
    <Flags>
    Public Enum EngineFlags
        SupportsLooping = 16    '10h
        SupportsPlayRate = 32   '20h
    End Enum

    Public Enum EngineTypeEnum
        Smx = 3
        AudioBass = 4
    End Enum

    Public Enum LoopStatusEnum As Short
        None = 0
        BeforeStart = 1
        During = 2
        AfterEnd = 3
    End Enum

    ''' <summary>
    ''' Failures are negative, and only members with a Description get readable text from
    ''' EnumDescription; InvalidParameters and OtherError fall back to their names.
    ''' </summary>
    Public Enum OpenMediaResultsEnum
        Ok = 0
        <Description("The playback device was not initialised")> NotInitialised = -1
        <Description("The media could not be found")> FileNotFound = -2
        <Description("The media's content was not in a playable format")> NotPlayableFormat = -3
        <Description("The media was empty")> FileIsEmpty = -4
        InvalidParameters = -5
        <Description("Failed to open the playback device")> FailedToOpenPlayerDevice = -6
        <Description("No suitable codec was found to decode the content")> CodecNotFound = -7
        <Description("A timeout occurred while opening the Media")> Timeout = -8
        OtherError = -1000
    End Enum

    Public Enum StatusEnum
        Closed = 0
        Closing = 1
        Initialising = 16
        Running = 4096
        Problem = 65535
    End Enum

#End Region

    ''' <summary>
    ''' Each engine subclass supplies these members; PlayerBase itself calls only
    ''' DoSetPlayVolumeWork and DoSetPlayGainWork.
    ''' </summary>
    Public MustOverride ReadOnly Property EngineType As EngineTypeEnum
    Public MustOverride ReadOnly Property EngineName As String
    Public MustOverride ReadOnly Property Flags As EngineFlags
    Public MustOverride ReadOnly Property DeviceUid As String
    Public MustOverride Function SetDeviceUid(value As String, silentMode As Boolean) As Boolean
    Public MustOverride Function LoadAudioEngine() As Boolean
    Public MustOverride Function InitialiseSmoothStream() As Integer
    Public MustOverride Sub TerminateSmoothStream()
    Public MustOverride Function OpenMediaAsync(params As OpenMediaParams) As Task(Of OpenMediaResult)
    Public MustOverride Function SeekMediaAsync(newPosition As TimeSpan) As Task(Of Boolean)
    Public MustOverride Function StartPlaybackAsync() As Task
    Public MustOverride Function PausePlaybackAsync() As Task
    Public MustOverride Function CloseMedia() As Boolean

    ''' <summary>
    ''' Called from the PlayVolume, VolumeScaleFactor and PlayGain setters to push the new level to
    ''' the engine.
    ''' </summary>
    Protected MustOverride Sub DoSetPlayVolumeWork(newVolume As Single)
    Protected MustOverride Sub DoSetPlayGainWork(newGain As Double)

    Public MustOverride ReadOnly Property SamplesPlayed As Long
    Public MustOverride ReadOnly Property SecondsPlayed As TimeSpan
    Public MustOverride Function CompleteActiveLoop(jumpToLoopEnd As Boolean) As Boolean
    Public MustOverride Function GetActiveLoopReference() As Integer
    Public MustOverride Function GetActiveLoopDoneCount() As Integer
    Public MustOverride Function SetActiveLoop(loopInfo As LoopItem) As Boolean

    ''' <summary>
    ''' Input to OpenMediaAsync: the media location and the LoopItem list passed along with it.
    ''' </summary>
    Public Class OpenMediaParams
        Public Property MediaLocation As String
        Public Property LoopItems As List(Of LoopItem)
    End Class

    Public Structure OpenMediaResult
        Public Result As OpenMediaResultsEnum
        Public FailMessage As String

        Public Sub New(result As OpenMediaResultsEnum)
            Me.Result = result
        End Sub

        Public Sub New(result As OpenMediaResultsEnum, failMessage As String)
            Me.Result = result
            Me.FailMessage = failMessage
        End Sub

        ''' <summary>
        ''' Trim removes only whitespace, so when there is no FailMessage the colon stays:
        ''' FileNotFound gives "The media could not be found:" and Ok gives "Ok:".
        ''' </summary>
        Public Overrides Function ToString() As String
            Return $"{EnumDescription(Result)}: {FailMessage}".Trim
        End Function
    End Structure


    ''' <summary>
    ''' Protected, so only derived engine classes can be created.
    ''' </summary>
    Protected Sub New()
    End Sub

#Region "Public Properties"
    Public Property CallBack As IPlayerCallback
        Get
            Return _Callback
        End Get
        Set(value As IPlayerCallback)
            _Callback = value
        End Set
    End Property

    Public Property PlayerReference As Integer
        Get
            Return _PlayerReference
        End Get
        Set(value As Integer)
            _PlayerReference = value
        End Set
    End Property

    Public Overridable Property WaveBufferLengthms As Integer
        Get
            Return _WaveBufferLengthms
        End Get
        Set(value As Integer)
            _WaveBufferLengthms = value
        End Set
    End Property

    Public Overridable Property NumberWaveBuffers As Short
        Get
            Return _NumberWaveBuffers
        End Get
        Set(value As Short)
            _NumberWaveBuffers = value
        End Set
    End Property

    Public Property VolumeScaleFactor As Double
        Get
            Return _VolumeScaleFactor
        End Get
        Set(newScaleFactor As Double)
            ' The Equals check skips re-sending when the factor is unchanged; a change re-applies
            ' the stored volume, so the new factor takes effect without the caller setting
            ' PlayVolume again.
            If Not _VolumeScaleFactor.Equals(newScaleFactor) Then
                _VolumeScaleFactor = newScaleFactor
                'Update the current volume to reflect the new scale factor
                DoSetPlayVolumeWork(_LastVolumeSet)
            End If
        End Set
    End Property

    Public Property PlayVolume As Single
        Get
            Return _LastVolumeSet
        End Get
        Set(newVolume As Single)
            ' Stored before the engine call so that VolumeScaleFactor can re-apply it later;
            ' unlike the scale factor, every set reaches the engine, even with an unchanged value.
            _LastVolumeSet = newVolume
            DoSetPlayVolumeWork(newVolume)
        End Set
    End Property

    Public Property PlayGain As Double
        Get
            Return _PlayGain
        End Get
        Set(newGain As Double)
            ' Zero gain is treated as unset and becomes 1, and negative gain is clamped to 0: 0
            ' becomes 1, -0.5 becomes 0, and 1.5 stays 1.5.
            If newGain.Equals(0) Then newGain = 1
            _PlayGain = Math.Max(0, newGain)
            DoSetPlayGainWork(_PlayGain)
        End Set
    End Property

    Public Property Status As StatusEnum
        Get
            Return _Status
        End Get
        Protected Set(value As StatusEnum)
            _Status = value
        End Set
    End Property

    Public Property IsPlaying As Boolean
        Get
            Return _IsPlaying
        End Get
        Protected Set(newValue As Boolean)
            If Not _IsPlaying.Equals(newValue) Then
                _IsPlaying = newValue
            End If
        End Set
    End Property

    Public Property ReportErrors As Boolean
        Get
            Return _ReportErrors
        End Get
        Set(value As Boolean)
            _ReportErrors = value
        End Set
    End Property

#End Region

End Class
