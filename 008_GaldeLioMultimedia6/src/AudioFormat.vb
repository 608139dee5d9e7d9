Option Explicit On
Option Infer Off

Imports System.IO
Imports System.ComponentModel

#Region "AudioFormat"
''' <summary>
''' Defines the format of the audio that should be applied to all media processed by this object
''' </summary>
''' <remarks>
''' Defines the format of the audio that should be applied to all media processed by this object
''' </remarks>
Public Class AudioFormat

    Implements System.IComparable(Of AudioFormat)
    Implements System.ComponentModel.INotifyPropertyChanged


    ''' <summary>
    ''' different samplerates
    ''' </summary>
    ''' <remarks>
    ''' different samplerates
    ''' </remarks>
    Enum SamplerateEnum
        ''' <summary>
        ''' Values are the rates in Hz. They are cast straight to numbers for WAVEFORMATEX, ToString
        ''' and the legacy text.
        ''' </summary>
        <System.ComponentModel.Description("8,000Hz")> FQ_8_KHZ = 8000
        <System.ComponentModel.Description("11,025Hz")> FQ_11_KHZ = 11025
        <System.ComponentModel.Description("22,050Hz")> FQ_22_KHZ = 22050
        <System.ComponentModel.Description("44,100Hz")> FQ_44_KHZ = 44100
        <System.ComponentModel.Description("32,000Hz")> FQ_32_KHZ = 32000
        <System.ComponentModel.Description("33,075Hz")> FQ_33_KHZ = 33075
        <System.ComponentModel.Description("48,000Hz")> FQ_48_KHZ = 48000
        <System.ComponentModel.Description("96,000Hz")> FQ_96_KHZ = 96000
        ''' <summary>
        ''' Other names the callers give the CD rate (44,100Hz) and the 48,000Hz rate. Each
        ''' carries its rate's Description, since ToString may give any name of a value.
        ''' </summary>
        <System.ComponentModel.Description("44,100Hz")> Rate044100Hz = FQ_44_KHZ
        <System.ComponentModel.Description("44,100Hz")> Is44Hz = FQ_44_KHZ
        <System.ComponentModel.Description("44,100Hz")> SR44100 = FQ_44_KHZ
        <System.ComponentModel.Description("44,100Hz")> _44100 = FQ_44_KHZ
        <System.ComponentModel.Description("44,100Hz")> SR_CD_44100 = FQ_44_KHZ
        <System.ComponentModel.Description("44,100Hz")> cdQuality = FQ_44_KHZ
        <System.ComponentModel.Description("48,000Hz")> SR48000 = FQ_48_KHZ
        <System.ComponentModel.Description("48,000Hz")> SR_48K = FQ_48_KHZ
        <System.ComponentModel.Description("48,000Hz")> SR_48KHZ = FQ_48_KHZ
        <System.ComponentModel.Description("48,000Hz")> _48000Hz = FQ_48_KHZ
        <System.ComponentModel.Description("48,000Hz")> Rate48000 = FQ_48_KHZ
        <System.ComponentModel.Description("48,000Hz")> R48000_48kHz = FQ_48_KHZ
        <System.ComponentModel.Description("48,000Hz")> SampleRate48000 = FQ_48_KHZ
    End Enum

    ''' <summary>
    ''' the available channels
    ''' </summary>
    ''' <remarks>
    ''' the available channels
    ''' </remarks>
    Enum ChannelsEnum
        ''' <summary>
        ''' Values are channel counts. ToString passes them to Choose, so only 1 and 2 get a name.
        ''' </summary>
        Mono = 1
        Stereo = 2
    End Enum

    ''' <summary>
    ''' Used to determine which format type
    ''' </summary>
    ''' <remarks>
    ''' Used to determine which format type
    ''' </remarks>
    Enum FormatTypeEnum
        ''' <summary>
        ''' Values are single bits so they can be combined. All is Wav + Mp3 + Opus = 70, which
        ''' leaves out Ogg, Mp2, Flac, Snd and MfCompatible. None is 1, so a zero field matches no
        ''' member.
        ''' </summary>
        <System.ComponentModel.Description("None")> <EnumFunctions.EnumOrderAttribute(Order:=0)> None = 1
        ''' <summary>
        ''' Same value as None: what GetAudioFormatTypeFromFileExtension returns for a file it can't
        ''' place.
        ''' </summary>
        <System.ComponentModel.Description("None")> <EnumFunctions.EnumOrderAttribute(Order:=0)> Unknown = None
        <System.ComponentModel.Description("Linear PCM Wave (.wav)")> <EnumFunctions.EnumOrderAttribute(Order:=1)> Wav = 2
        <System.ComponentModel.Description("MPEG Layer 3 (.mp3)")> <EnumFunctions.EnumOrderAttribute(Order:=2)> Mp3 = 4
        <System.ComponentModel.Description("Windows Media Audio (.wma)")> <EnumFunctions.EnumOrderAttribute(Order:=3)> Wma = 16
        <System.ComponentModel.Description("Ogg Vorbis (.ogg)")> <EnumFunctions.EnumOrderAttribute(Order:=4)> Ogg = 8
        <System.ComponentModel.Description("MPEG Layer 2 (.mp2)")> <EnumFunctions.EnumOrderAttribute(Order:=5)> Mp2 = 32
        <System.ComponentModel.Description("Opus Audio")> <EnumFunctions.EnumOrderAttribute(Order:=5)> Opus = 64
        <System.ComponentModel.Description("Flac Audio")> <EnumFunctions.EnumOrderAttribute(Order:=6)> Flac = 128
        <System.ComponentModel.Description("Snd file")> <EnumFunctions.EnumOrderAttribute(Order:=6)> Snd = 256
        <System.ComponentModel.Description("Other supported Formats")> <EnumFunctions.EnumOrderAttribute(Order:=98)> MfCompatible = 32768
        <System.ComponentModel.Description("Main Formats")> <EnumFunctions.EnumOrderAttribute(Order:=99)> All = Wav + Mp3 + Opus
        <System.ComponentModel.Description("Main Formats")> <EnumFunctions.EnumOrderAttribute(Order:=99)> _AllExportable = All
        ''' <summary>
        ''' Other names the callers give these formats: a broadcast wave is a wave file and PCM
        ''' is linear PCM wave; the file extension alone tells no broadcast MP3 from a plain one.
        ''' </summary>
        <System.ComponentModel.Description("Linear PCM Wave (.wav)")> <EnumFunctions.EnumOrderAttribute(Order:=1)> Broadcast_Wav = Wav
        <System.ComponentModel.Description("Linear PCM Wave (.wav)")> <EnumFunctions.EnumOrderAttribute(Order:=1)> Pcm = Wav
        <System.ComponentModel.Description("Linear PCM Wave (.wav)")> <EnumFunctions.EnumOrderAttribute(Order:=1)> WAVE = Wav
        <System.ComponentModel.Description("Linear PCM Wave (.wav)")> <EnumFunctions.EnumOrderAttribute(Order:=1)> _Wav = Wav
        <System.ComponentModel.Description("Linear PCM Wave (.wav)")> <EnumFunctions.EnumOrderAttribute(Order:=1)> WAV_PCM16 = Wav
        <System.ComponentModel.Description("Linear PCM Wave (.wav)")> <EnumFunctions.EnumOrderAttribute(Order:=1)> Pcm16bit = Wav
        <System.ComponentModel.Description("MPEG Layer 3 (.mp3)")> <EnumFunctions.EnumOrderAttribute(Order:=2)> Standard_Mp3 = Mp3
        <System.ComponentModel.Description("MPEG Layer 3 (.mp3)")> <EnumFunctions.EnumOrderAttribute(Order:=2)> Broadcast_Mp3 = Mp3
        <System.ComponentModel.Description("MPEG Layer 3 (.mp3)")> <EnumFunctions.EnumOrderAttribute(Order:=2)> mp3_MPEG1_Layer3 = Mp3
        <System.ComponentModel.Description("None")> <EnumFunctions.EnumOrderAttribute(Order:=0)> FormatNone = None
        <System.ComponentModel.Description("None")> <EnumFunctions.EnumOrderAttribute(Order:=0)> FormatUnknown = None
        <System.ComponentModel.Description("None")> <EnumFunctions.EnumOrderAttribute(Order:=0)> _Unknown = None
        ' The formats as the Media Foundation encoders write them, and Opus as the web uses it.
        <System.ComponentModel.Description("Windows Media Audio (.wma)")> <EnumFunctions.EnumOrderAttribute(Order:=3)> MediaFoundationWma = Wma
        <System.ComponentModel.Description("MPEG Layer 3 (.mp3)")> <EnumFunctions.EnumOrderAttribute(Order:=2)> MediaFoundationMp3 = Mp3
        <System.ComponentModel.Description("Opus Audio")> <EnumFunctions.EnumOrderAttribute(Order:=5)> OPUS_WEB = Opus
        ' Further formats, on the next free bits.
        <System.ComponentModel.Description("AAC Audio")> <EnumFunctions.EnumOrderAttribute(Order:=7)> AAC = 512
        ''' <summary>
        ''' The "Comfort broadcast" entry of a transport file.
        ''' </summary>
        <System.ComponentModel.Description("Comfort broadcast audio")> <EnumFunctions.EnumOrderAttribute(Order:=8)> ComfortAudio = 1024
        ''' <summary>
        ''' As a primary format: each item keeps the format of the file it came from.
        ''' </summary>
        <System.ComponentModel.Description("Original format")> <EnumFunctions.EnumOrderAttribute(Order:=9)> AnyOriginalFormat = 2048
        ''' <summary>Uncompressed audio: linear PCM wave, whose size the RIFF header limits.</summary>
        <System.ComponentModel.Description("Linear PCM Wave (.wav)")> <EnumFunctions.EnumOrderAttribute(Order:=1)> RawAudio = Wav
        ''' <summary>The formats a chooser offers unless told otherwise: the main formats.</summary>
        <System.ComponentModel.Description("Main Formats")> <EnumFunctions.EnumOrderAttribute(Order:=99)> [Default] = All
        ' Format sets the choosers and import filters name.
        <System.ComponentModel.Description("Main Formats")> <EnumFunctions.EnumOrderAttribute(Order:=99)> Audio = All
        <System.ComponentModel.Description("Other supported Formats")> <EnumFunctions.EnumOrderAttribute(Order:=98)> Other = MfCompatible
        <System.ComponentModel.Description("Other supported Formats")> <EnumFunctions.EnumOrderAttribute(Order:=98)> IMPORT_READABLE_CONTAINER = MfCompatible
        <System.ComponentModel.Description("All Formats")> <EnumFunctions.EnumOrderAttribute(Order:=100)> AllAudio = All Or MfCompatible
    End Enum

    ''' <summary>
    ''' Only applies to WAV format
    ''' </summary>
    ''' <remarks>
    ''' Only applies to WAV format
    ''' </remarks>
    Enum WavFormatTagsEnum
        ''' <summary>
        ''' Written to wFormatTag as given when sizing Wav.
        ''' </summary>
        <System.ComponentModel.Description("Linear WAV (PCM)")> PCM = &H1
        <System.ComponentModel.Description("IMA ADPCM Compressed")> IMA_ADPCM = &H11
        <System.ComponentModel.Description("Linear WAV (PCM)")> LinearPCM = PCM
    End Enum

    ''' <summary>
    ''' Enumeration of Bitrates used by pretty much every format
    ''' </summary>
    ''' <remarks>
    ''' Enumeration of Bitrates used by pretty much every format
    ''' </remarks>
    Enum BitRateEnum
        ''' <summary>
        ''' BrNone (0) is the value the validation rule rejects, and it has no Description.
        ''' </summary>
        BrNone = 0
        <System.ComponentModel.Description("8 Kilobits p/s")> Br8Kbps = 8
        <System.ComponentModel.Description("16 Kilobits p/s")> Br16Kbps = 16
        <System.ComponentModel.Description("24 Kilobits p/s")> Br24Kbps = 24
        <System.ComponentModel.Description("32 Kilobits p/s")> Br32Kbps = 32
        <System.ComponentModel.Description("40 Kilobits p/s")> Br40Kbps = 40
        <System.ComponentModel.Description("48 Kilobits p/s")> Br48Kbps = 48
        <System.ComponentModel.Description("56 Kilobits p/s")> Br56Kbps = 56
        <System.ComponentModel.Description("64 Kilobits p/s")> Br64Kbps = 64
        <System.ComponentModel.Description("80 Kilobits p/s")> Br80Kbps = 80
        <System.ComponentModel.Description("96 Kilobits p/s")> Br96Kbps = 96
        <System.ComponentModel.Description("112 Kilobits p/s")> Br112Kbps = 112
        <System.ComponentModel.Description("128 Kilobits p/s")> Br128Kbps = 128
        <System.ComponentModel.Description("160 Kilobits p/s")> Br160Kbps = 160
        <System.ComponentModel.Description("192 Kilobits p/s")> Br192Kbps = 192
        <System.ComponentModel.Description("224 Kilobits p/s")> Br224Kbps = 224
        <System.ComponentModel.Description("256 Kilobits p/s")> Br256Kbps = 256
        <System.ComponentModel.Description("320 Kilobits p/s")> Br320Kbps = 320
        <System.ComponentModel.Description("320 Kilobits p/s")> Rate320Kbps = Br320Kbps
        <System.ComponentModel.Description("320 Kilobits p/s")> _320 = Br320Kbps
        <System.ComponentModel.Description("320 Kilobits p/s")> BR_320_kbps_CBR = Br320Kbps
        ''' <summary>
        ''' The rates the database settings name: Low for previews, Standard for full quality.
        ''' </summary>
        <System.ComponentModel.Description("64 Kilobits p/s")> Low = Br64Kbps
        <System.ComponentModel.Description("128 Kilobits p/s")> Standard = Br128Kbps
    End Enum

    ''' <summary>
    ''' Raised even while InhibitEvents is True; only EditedEvent honours that flag.
    ''' </summary>
    Protected Friend Sub NotifyPropertyChanged(propName As String)

        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))

    End Sub

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    Public Event EditedEvent(ByVal bEdited As Boolean)

    ''' <summary>
    ''' An applicable section of the audio format that is responsible for rendering it User interface they want to see
    ''' </summary>
    ''' <remarks>
    ''' An applicable section of the audio format that is responsible for rendering it User interface they want to see
    ''' </remarks>
    <System.Flags()> _
    Enum FormatChooserSectionEnum
        ''' <summary>
        ''' Bit &amp;H2 is unused. FF_ALL sets all fifteen low bits, so it covers every section
        ''' above.
        ''' </summary>
        FF_SAMPLERATESELECTION = &H1
        FF_CHANNELSELECTION = &H4
        FF_WAVFORMATSELECTION = &H8
        FF_PROFILESELECTION = &H10
        FF_BITRATESELECTION = &H20
        FF_ALL = &H7FFF
        All = FF_ALL
        _All = FF_ALL
        ''' <summary>
        ''' The sections each kind of format needs: every kind takes a sample rate and channels,
        ''' linear PCM its wave format, and lossy formats a bit rate.
        ''' </summary>
        PcmSection = FF_SAMPLERATESELECTION Or FF_CHANNELSELECTION Or FF_WAVFORMATSELECTION
        LossySection = FF_SAMPLERATESELECTION Or FF_CHANNELSELECTION Or FF_BITRATESELECTION
        LoseLessSection = FF_SAMPLERATESELECTION Or FF_CHANNELSELECTION
    End Enum

    ''' <summary>
    ''' After User changes anything in the listeners audio format settingsv this should be set to true
    ''' </summary>
    ''' <remarks>
    ''' After User changes anything in the listeners audio format settingsv this should be set to true
    ''' </remarks>
    Public Property Edited() As Boolean
        Get
            Return _Edited
        End Get
        Set(ByVal value As Boolean)
            ' Assigns and notifies even when the value is unchanged, so every setter below raises
            ' EditedEvent again on each real change.
            _Edited = value
            NotifyPropertyChanged("Edited")
            If _InhibitEvents = False Then RaiseEvent EditedEvent(_Edited)
        End Set
    End Property
    Private _Edited As Boolean

    ''' <summary>
    ''' Specifies if eventgeneration is enabled
    ''' </summary>
    ''' <remarks>
    ''' Specifies if eventgeneration is enabled
    ''' </remarks>
    Public Property InhibitEvents() As Boolean
        Get
            Return _InhibitEvents
        End Get
        Set(ByVal value As Boolean)
            _InhibitEvents = value
        End Set
    End Property
    Private _InhibitEvents As Boolean

    ''' <summary>
    ''' The format type we want to use
    ''' </summary>
    ''' <remarks>
    ''' The format type we want to use
    ''' </remarks>
    Public Property FormatType() As AudioFormat.FormatTypeEnum
        Get
            Return _FormatType
        End Get
        Set(ByVal value As AudioFormat.FormatTypeEnum)
            If value <> _FormatType Then
                _FormatType = value
                ' Opus is held at 48kHz. Switching away from Opus leaves the rate at 48kHz.
                If value = FormatTypeEnum.Opus Then SampleRate = SamplerateEnum.FQ_48_KHZ
                NotifyPropertyChanged("FormatType")
                NotifyPropertyChanged("HasBitRate")
                NotifyPropertyChanged("Description")
                Me.Edited = True
            End If
        End Set
    End Property
    Private _FormatType As AudioFormat.FormatTypeEnum

    ''' <summary>
    ''' The samplerate to use
    ''' </summary>
    ''' <remarks>
    ''' The samplerate to use
    ''' </remarks>
    Public Property SampleRate() As AudioFormat.SamplerateEnum
        Get
            Return _SampleRate
        End Get
        Set(ByVal value As AudioFormat.SamplerateEnum)
            If value <> _SampleRate Then
                ' The Opus override runs after the inequality check. Asking an Opus format for
                ' another rate therefore still marks it edited and raises notifications, though
                ' the stored rate stays 48kHz.
                If _FormatType = FormatTypeEnum.Opus Then value = SamplerateEnum.FQ_48_KHZ
                _SampleRate = value
                Me.Edited = True
                NotifyPropertyChanged("SampleRate")
                NotifyPropertyChanged("Description")
            End If
        End Set
    End Property
    Private _SampleRate As AudioFormat.SamplerateEnum

    ''' <summary>
    ''' Returns the number of bytes in a second
    ''' </summary>
    ReadOnly Property BytesPerSecond As Integer
        Get
            ' PCM Wav is sized by BitsPerSample, other Wav tags as 16-bit: 44.1kHz 16-bit stereo
            ' gives 44100 × 2 × 2 = 176400.
            Select Case _FormatType
                Case FormatTypeEnum.Wav
                    Dim wfx As New MultimediaApi.WAVEFORMATEX
                    wfx.wFormatTag = CUShort(_WavFormatTag)
                    wfx.nChannels = CUShort(_Channels)
                    wfx.nSamplesPerSec = CUInt(_SampleRate)
                    wfx.nAvgBytesPerSec = CUInt(wfx.nSamplesPerSec * wfx.nChannels * 2)
                    wfx.nBlockAlign = CUShort(wfx.nChannels * 2)
                    wfx.wBitsPerSample = CUShort(If(_WavFormatTag = WavFormatTagsEnum.PCM, _BitsPerSample, 16))
                    wfx.cbSize = 0
                    wfx.SetAutoParams()
                    Return CInt(wfx.nAvgBytesPerSec)
                Case Else
                    ' Uses 1024 bits per kilobit and integer division: 128 gives 16384, and a
                    ' BitRate of 0 gives 0.
                    Return (_BitRate * 1024) \ 8
            End Select
        End Get
    End Property

    ''' <summary>
    ''' The number of channels
    ''' </summary>
    ''' <remarks>
    ''' The number of channels
    ''' </remarks>
    Public Property Channels() As AudioFormat.ChannelsEnum
        Get
            Return _Channels
        End Get
        Set(ByVal value As AudioFormat.ChannelsEnum)
            If value <> _Channels Then
                _Channels = value
                Me.Edited = True
                NotifyPropertyChanged("Channels")
                NotifyPropertyChanged("Description")
            End If
        End Set
    End Property
    Private _Channels As AudioFormat.ChannelsEnum

    ''' <summary>
    ''' Bitrate should be encoded in kilobits per second
    ''' </summary>
    ''' <remarks>
    ''' BitRate should be encoded in kilobits per second
    ''' </remarks>
    Public Property BitRate() As Integer
        Get
            Return _BitRate
        End Get
        Set(ByVal value As Integer)
            If value <> _BitRate Then
                _BitRate = value
                Me.Edited = True
                NotifyPropertyChanged("BitRate")
                NotifyPropertyChanged("Description")
            End If
        End Set
    End Property
    Private _BitRate As Integer

    ''' <summary>
    ''' Returns if this format cares about bitrate
    ''' </summary>
    ''' <remarks>
    ''' Returns if this format cares about bitrate
    ''' </remarks>
    Public ReadOnly Property HasBitRate() As Boolean
        Get
            ' Only Wav reports False, so None, Flac, Snd and the combined values all count as
            ' having a bitrate. The legacy text and Equals both depend on this.
            Select Case _FormatType
                Case AudioFormat.FormatTypeEnum.Wav
                    Return False
                Case Else
                    Return True
            End Select
        End Get
    End Property

    ''' <summary>
    ''' WAV formats have bits per sample specified also
    ''' </summary>
    ''' <remarks>
    ''' WAV formats have bits per sample specified also
    ''' </remarks>
    Public Property BitsPerSample() As Integer
        Get
            Return _BitsPerSample
        End Get
        Set(ByVal value As Integer)
            If value <> _BitsPerSample Then
                _BitsPerSample = value
                Me.Edited = True
                NotifyPropertyChanged("BitsPerSample")
                NotifyPropertyChanged("Description")
            End If
        End Set
    End Property
    Private _BitsPerSample As Integer

    ''' <summary>
    ''' You can have differing wave formats.  Not currently editable in the wizard
    ''' </summary>
    ''' <remarks>
    ''' You can have differing wave formats.  Not currently editable in the wizard
    ''' </remarks>
    Public Property WavFormatTag() As AudioFormat.WavFormatTagsEnum
        Get
            Return _WavFormatTag
        End Get
        Set(ByVal value As AudioFormat.WavFormatTagsEnum)
            If value <> _WavFormatTag Then
                _WavFormatTag = value
                Me.Edited = True
                NotifyPropertyChanged("WavFormatTag")
                NotifyPropertyChanged("Description")
            End If
        End Set
    End Property
    ''' <summary>
    ''' This initializer runs for every constructor, including those that do not call the
    ''' parameterless one.
    ''' </summary>
    Private _WavFormatTag As WavFormatTagsEnum = WavFormatTagsEnum.PCM

    ''' <summary>
    ''' Generic Object kept for future expansion, if needed
    ''' </summary>
    ''' <remarks>
    ''' Generic Object kept for future expansion, if needed
    ''' </remarks>
    Public Property UserData() As Object
        Get
            Return _UserData
        End Get
        Set(ByVal value As Object)
            _UserData = value
            NotifyPropertyChanged("UserData")
        End Set
    End Property
    Private _UserData As Object = Nothing

    ''' <summary>
    ''' A friendly Description of our format which can be used by #ToString
    ''' </summary>
    ReadOnly Property Description() As String
        Get
            ' Mirrors ToString, which is why each setter also raises "Description" to refresh
            ' bindings.
            Return _
                Me.ToString
        End Get
    End Property

    ''' <summary>
    ''' gets a mostly human readable string of what this format is.
    ''' </summary>
    Public Overrides Function ToString() As String
        ' Choose returns Nothing for a Channels value other than 1 or 2, and that joins as empty
        ' text. FormatNumber groups digits by the current culture, e.g. "44,100" under en-US.
        ' Bitrate appears only when non-zero and never for Wav; BitsPerSample never appears.
        Dim sTemp As String = ""

        Select Case FormatType
            Case AudioFormat.FormatTypeEnum.Wav
                'WAV 96000Hz, Stereo; 16bit; IMA ADPCM Compressed
                sTemp = "Windows WAV; " & _
                                           FormatNumber(CInt(SampleRate), 0, , , TriState.True) & _
                                           "Hz; " & _
                                           Choose(CInt(Channels), "Mono", "Stereo") & _
                                           "; "
                Select Case WavFormatTag
                    Case AudioFormat.WavFormatTagsEnum.PCM
                        sTemp &= "PCM"
                    Case AudioFormat.WavFormatTagsEnum.IMA_ADPCM
                        sTemp &= "IMA ADPCM"
                    Case Else
                        sTemp &= "Unknown WAV Format Tag (" & CInt(Me.WavFormatTag) & ")"
                End Select

            Case AudioFormat.FormatTypeEnum.Ogg
                'mp3; 96000Hz; Stereo; 320Kbps  example
                sTemp = "OGG Vorbis; " & _
                                           FormatNumber(CInt(SampleRate), 0, , , TriState.True) & _
                                           "Hz; " & _
                                           Choose(CInt(Channels), "Mono", "Stereo") & _
                                           "; "
                If BitRate <> 0 Then sTemp &= Me.BitRate & "Kbps"

            Case AudioFormat.FormatTypeEnum.Mp3
                'mp3; 96000Hz; Stereo; 320Kbps  example
                sTemp = "mp3; " & _
                                           FormatNumber(CInt(SampleRate), 0, , , TriState.True) & _
                                           "Hz; " & _
                                           Choose(CInt(Channels), "Mono", "Stereo") & _
                                           "; "
                If BitRate <> 0 Then sTemp &= Me.BitRate & "Kbps"

            Case AudioFormat.FormatTypeEnum.Opus
                'mp3; 96000Hz; Stereo; 320Kbps  example
                sTemp = "Opus; " & _
                                           FormatNumber(CInt(SampleRate), 0, , , TriState.True) & _
                                           "Hz; " & _
                                           Choose(CInt(Channels), "Mono", "Stereo") & _
                                           "; "
                If BitRate <> 0 Then sTemp &= Me.BitRate & "Kbps"

            Case AudioFormat.FormatTypeEnum.Flac
                'mp3; 96000Hz; Stereo; 320Kbps  example
                sTemp = "Flac; " & _
                                           FormatNumber(CInt(SampleRate), 0, , , TriState.True) & _
                                           "Hz; " & _
                                           Choose(CInt(Channels), "Mono", "Stereo") & _
                                           "; "
                If BitRate <> 0 Then sTemp &= Me.BitRate & "Kbps"

            Case AudioFormat.FormatTypeEnum.Snd
                'mp3; 96000Hz; Stereo; 320Kbps  example
                sTemp = "Snd; " & _
                                           FormatNumber(CInt(SampleRate), 0, , , TriState.True) & _
                                           "Hz; " & _
                                           Choose(CInt(Channels), "Mono", "Stereo") & _
                                           "; "
                If BitRate <> 0 Then sTemp &= Me.BitRate & "Kbps"

            Case AudioFormat.FormatTypeEnum.Mp2
                'MPEG 2; 32000Hz; Stereo; 192Kbps
                'mp3; 96000Hz; Stereo; 320Kbps  example
                sTemp = "MPEG 2; " & _
                                           FormatNumber(CInt(SampleRate), 0, , , TriState.True) & _
                                           "Hz; " & _
                                           Choose(CInt(Channels), "Mono", "Stereo") & _
                                           "; "
                If BitRate <> 0 Then sTemp &= Me.BitRate & "Kbps"
            Case Else
                ' None, MfCompatible and All give empty text, and so does Description.
                Return ""
        End Select

        Return sTemp

    End Function

#Region "Legacy Serialization and Deserialization"

    ''' <summary>
    ''' We use this to ensure compatibility with older formats.  Basically strips or adds information to retain compatibility
    ''' </summary>
    ''' <remarks>don't bother using these properties unless you have to.
    ''' Use Serialisation and Deserialization instead</remarks>
    Public Property LegacySerialisation As String
        Get
            ' Key names and the "=" and " " separators here must match those the setter reads
            ' back.
            Dim sbXML As New System.Text.StringBuilder
            ' None, MfCompatible and All write no FormatType key.
            Select Case FormatType
                Case FormatTypeEnum.Wav
                    ModGeneral.AddStringSection2(sbXML, "FormatType", "WAV", "=", False, " ")
                Case FormatTypeEnum.Ogg
                    ModGeneral.AddStringSection2(sbXML, "FormatType", "OGG", "=", False, " ")
                Case FormatTypeEnum.Mp2
                    ModGeneral.AddStringSection2(sbXML, "FormatType", "MP2", "=", False, " ")
                Case FormatTypeEnum.Mp3
                    ModGeneral.AddStringSection2(sbXML, "FormatType", "MP3", "=", False, " ")
                Case FormatTypeEnum.Opus
                    ModGeneral.AddStringSection2(sbXML, "FormatType", "OPUS", "=", False, " ")
                Case FormatTypeEnum.Flac
                    ModGeneral.AddStringSection2(sbXML, "FormatType", "FLAC", "=", False, " ")
                Case FormatTypeEnum.Snd
                    ModGeneral.AddStringSection2(sbXML, "FormatType", "SND", "=", False, " ")
            End Select

            ModGeneral.AddStringSection2(sbXML, "SampleRate", _SampleRate.ToString("d"), "=", False, " ")
            ModGeneral.AddStringSection2(sbXML, "Channels", _Channels.ToString("d"), "=", False, " ")
            ' BitRate is left out for Wav, and the WAV tag is written only for Wav. BitsPerSample
            ' is never written, so copies made through this text do not carry it.
            If HasBitRate Then ModGeneral.AddStringSection2(sbXML, "BitRate", _BitRate.ToString("d"), "=", False, " ")
            If FormatType = FormatTypeEnum.Wav Then ModGeneral.AddStringSection2(sbXML, "WAVFormatTag", _WavFormatTag.ToString("d"), "=", False, " ")
            Return sbXML.ToString
        End Get
        Set(value As String)
            'change the values of this property using our XML Serialisation and a lot of guessing
            Dim nSampleRate, nChannels, nBitRate As Integer
            Dim sTemp As String
            Dim tempWavFormatTag As WavFormatTagsEnum

            ' Val yields 0 for missing or non-numeric text. Zero or negative results leave the
            ' current value untouched below.
            nSampleRate = CInt(Val(ModGeneral.GetStringSection2(value, "SampleRate", "=", False, " ", True)))
            nChannels = CInt(Val(ModGeneral.GetStringSection2(value, "Channels", "=", False, " ", True)))
            nBitRate = CInt(Val(ModGeneral.GetStringSection2(value, "BitRate", "=", False, " ", True)))

            ' Upper-cased first, so type names match regardless of case.
            sTemp = ModGeneral.GetStringSection2(value, "FormatType", "=", False, " ", True).ToUpper
            Select Case sTemp
                Case "WAV"
                    ' The type is set before the sample rate so the SampleRate setter applies the
                    ' Opus rule to the new type. Going from Opus to MP3 at 44100 would otherwise
                    ' stay at 48kHz.
                    If _FormatType <> FormatTypeEnum.Wav Then FormatType = FormatTypeEnum.Wav
                    tempWavFormatTag = CType(CInt(Val(ModGeneral.GetStringSection2(value, "WAVFormatTag", "=", False, " ", True))), WavFormatTagsEnum)
                    ' The cast does not check membership, so any positive tag number is stored.
                    If tempWavFormatTag > 0 Then WavFormatTag = tempWavFormatTag

                Case "MP2"
                    If _FormatType <> FormatTypeEnum.Mp2 Then FormatType = FormatTypeEnum.Mp2
                Case "MP3"
                    If _FormatType <> FormatTypeEnum.Mp3 Then FormatType = FormatTypeEnum.Mp3
                Case "OPUS"
                    If _FormatType <> FormatTypeEnum.Opus Then FormatType = FormatTypeEnum.Opus
                Case "FLAC"
                    If _FormatType <> FormatTypeEnum.Flac Then FormatType = FormatTypeEnum.Flac
                Case "SND"
                    If _FormatType <> FormatTypeEnum.Snd Then FormatType = FormatTypeEnum.Snd
                Case "OGG"
                    If _FormatType <> FormatTypeEnum.Ogg Then FormatType = FormatTypeEnum.Ogg
                Case Else
                    ' Assigned to the field directly, so no notifications are raised and Edited
                    ' does not change.
                    _FormatType = FormatTypeEnum.None
            End Select

            ' Casting does not check the enum, so a rate such as 32000 is kept as given.
            If nSampleRate > 0 Then SampleRate = CType(nSampleRate, SamplerateEnum)
            If nChannels > 0 Then Channels = CType(nChannels, ChannelsEnum)
            If nBitRate > 0 Then BitRate = nBitRate

        End Set
    End Property


    ''' <summary>
    ''' Legacy support to fill metrics dictionaries
    ''' </summary>
    Public Sub FillMetricsDictionaries(ByVal props As Dictionary(Of String, String),
                                       ByVal metrics As Dictionary(Of String, Double))

        ' Dictionary.Add throws ArgumentException if a key is already present, so pass
        ' dictionaries without these keys.
        If props IsNot Nothing Then props.Add("formatType", FormatType.EnumName)
        If metrics IsNot Nothing Then
            metrics.Add("formatType", CInt(FormatType))
            metrics.Add("sampleRate", CInt(SampleRate))
            metrics.Add("channels", CInt(Channels))
            metrics.Add("bitRate", BitRate)
        End If


    End Sub

    ''' <summary>
    ''' Used to copy another AudioFormat into this object.  This will only override if for the required settings
    ''' </summary>
    ''' <param name="audioFormat">The object to copy</param>
    ''' <returns>True if successful</returns>
    Public Function CopyFrom(ByVal audioFormat As AudioFormat) As Boolean
        If audioFormat Is Nothing Then Return False


        With audioFormat
            ' Copies only what the legacy text holds and goes through the setters, so each
            ' differing value sets Edited and fires notifications. BitsPerSample and UserData are
            ' not copied. Returns True for any non-null source.
            Me.LegacySerialisation = .LegacySerialisation

        End With

        Return True

    End Function

    ''' <summary>
    ''' Makes a copy of this object and returns it.
    ''' </summary>
    Public Function GetCopy() As AudioFormat

        ' A new object starts as Wav, stereo, 44.1kHz, 16-bit. Values missing from the text keep
        ' those defaults; for example, BitRate stays 0 when copying a Wav format.
        Dim temp As New AudioFormat
        temp.LegacySerialisation = Me.LegacySerialisation
        temp.BitsPerSample = Me.BitsPerSample
        Return temp

    End Function

#End Region

    ''' <summary>
    ''' Runs once, before the first use of the type.
    ''' </summary>
    Shared Sub New()
        ___BRDebug.InitDebug()
    End Sub

    ''' <summary>
    ''' Constructor
    ''' </summary>
    Public Sub New()
        ' Fields are assigned directly, so construction raises no events and Edited stays False.
        _FormatType = FormatTypeEnum.Wav
        _Channels = ChannelsEnum.Stereo
        _SampleRate = SamplerateEnum.FQ_44_KHZ
        _BitsPerSample = 16
        _WavFormatTag = WavFormatTagsEnum.PCM
        _Edited = False

    End Sub

    ''' <summary>
    ''' Used to initialise an object from the FormatChooser dialog
    ''' </summary>
    ''' <param name="newFormatType">The format TypeEnum</param>
    ''' <param name="newSampleRate">The SampleRateEnum of the sound.</param>
    ''' <param name="newChannels">The number of Channels</param>
    Public Sub New(ByVal newFormatType As FormatTypeEnum,
                   ByVal newSampleRate As SamplerateEnum,
                   ByVal newChannels As ChannelsEnum)

        ' Does not chain to the parameterless constructor, so other fields start at zero;
        ' BitsPerSample is set to 16 as there. Each setter marks the object Edited, and an Opus type forces
        ' 48kHz whatever rate is passed.
        _BitsPerSample = 16
        FormatType = newFormatType
        SampleRate = newSampleRate
        Channels = newChannels

    End Sub

    ''' <summary>
    ''' Used to initialise an object from the FormatChooser dialog where we have a bit rate in kilobits per second
    ''' </summary>
    ''' <param name="newFormatType">The format TypeEnum</param>
    ''' <param name="newSampleRate">The SampleRateEnum of the sound.</param>
    ''' <param name="newChannels">The number of Channels</param>
    ''' <param name="newBitRate">The bits per second of the audio format.  This value should be in kilobits per Second (i.e. 128, 192, 256 etc)</param>
    Public Sub New(ByVal newFormatType As FormatTypeEnum,
                   ByVal newSampleRate As SamplerateEnum,
                   ByVal newChannels As ChannelsEnum,
                   ByVal newBitRate As BitRateEnum)

        Me.New(newFormatType, newSampleRate, newChannels)
        BitRate = CInt(newBitRate)

    End Sub

    ''' <summary>
    ''' Comapres our object for equality
    ''' </summary>
    ''' <returns>True if equals this oject</returns>
    Public Overrides Function Equals(obj As Object) As Boolean

        Dim otherAudio As AudioFormat = TryCast(obj, AudioFormat)

        If otherAudio Is Nothing Then Return False

        With otherAudio
            If .FormatType <> Me._FormatType Then Return False

            ' WavFormatTag matters only for Wav, and BitsPerSample only for PCM Wav. IMA ADPCM
            ' formats with different bit depths compare equal.
            If .FormatType = FormatTypeEnum.Wav And Not .WavFormatTag = Me._WavFormatTag Then Return False
            If .Channels <> Me._Channels Then Return False

            If .FormatType = FormatTypeEnum.Wav Then
                Select Case .WavFormatTag
                    Case AudioFormat.WavFormatTagsEnum.IMA_ADPCM
                    Case AudioFormat.WavFormatTagsEnum.PCM
                        If .BitsPerSample <> _BitsPerSample Then Return False
                End Select
            End If

            ' Me's HasBitRate equals the other's, since the types were compared first.
            If Me.HasBitRate AndAlso .BitRate <> _BitRate Then Return False
            If .SampleRate <> _SampleRate Then Return False

        End With

        Return True
    End Function

    ''' <summary>
    ''' Compares the AudioFormat against another object.  We may use this to sort a libary
    ''' </summary>
    ''' <remarks>We may use this in future to allow free form sorting.  For now, I just want to know if two Audio format structures are the same</remarks>
    Public Function CompareTo(ByVal other As AudioFormat) As Integer Implements IComparable(Of AudioFormat).CompareTo
        'basically we want to find out if the formats are different
        Return If(Me.Equals(other), 0, 1)

    End Function

End Class
#End Region
