' Holds the generation settings stored for one voice link, which AiVoiceLinkItem serializes as
' JSON into a LogItem string slot. Each property carries a short JSON key and
' DefaultValueHandling.IgnoreAndPopulate. A value equal to its default is left out when written,
' and a missing key is filled with that default when read. The default comes from the DefaultValue
' attribute where one is given, otherwise it is the type's zero, False or Nothing. Each field
' initializer matches that default, so a new object and an empty JSON object "{}" end up with the
' same values.
Imports System.ComponentModel
Imports Newtonsoft.Json


Public Class AiVoiceLinkParams
    Implements INotifyPropertyChanged

    Public Sub New()
        MyBase.New()
    End Sub


    ''' <summary>
    ''' Raised by each setter through NotifyPropertyChanged with the property name as a string, so
    ''' renaming a property also means changing the string passed in its setter.
    ''' </summary>
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Protected Friend, so subclasses and other code in this assembly can raise the event, not
    ''' only the setters here.
    ''' </summary>
    Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

    ''' <summary>
    ''' No converter is applied, so Newtonsoft writes the enum as its number under "src". Internal
    ''' (0) is the default and is left out of the JSON. The stored numbers must stay fixed for older
    ''' JSON to read back as the same member.
    ''' </summary>
    Public Enum AiVoiceLinkSourceTypeEnum
        Internal = 0
        Futuri = 1001
    End Enum

    'do not change any of these names. they are short for json parameters to reduce corruption size

    Private _UseManualScript As Boolean
    ''' <summary>
    ''' Written as "manual" only when True; JSON without the key reads back as False.
    ''' </summary>
    <JsonProperty("manual", DefaultValueHandling:=DefaultValueHandling.IgnoreAndPopulate)>
    Public Property UseManualScript() As Boolean
        Get
            Return _UseManualScript
        End Get
        Set(value As Boolean)
            If Not _UseManualScript.Equals(value) Then
                _UseManualScript = value
                NotifyPropertyChanged("UseManualScript")
            End If
        End Set
    End Property

    Private _UseGptScript As Boolean
    ''' <summary>
    ''' Written as "Gpt" with a capital G, unlike the other lowercase keys. Like "manual", it
    ''' appears only when True.
    ''' </summary>
    <JsonProperty("Gpt", DefaultValueHandling:=DefaultValueHandling.IgnoreAndPopulate)>
    Public Property UseGptScript() As Boolean
        Get
            Return _UseGptScript
        End Get
        Set(value As Boolean)
            If Not _UseGptScript.Equals(value) Then
                _UseGptScript = value
                NotifyPropertyChanged("UseGptScript")
            End If
        End Set
    End Property


    Private _Source As AiVoiceLinkSourceTypeEnum
    <JsonProperty("src", DefaultValueHandling:=DefaultValueHandling.IgnoreAndPopulate)>
    Public Property Source() As AiVoiceLinkSourceTypeEnum
        Get
            Return _Source
        End Get
        Set(value As AiVoiceLinkSourceTypeEnum)
            If Not _Source.Equals(value) Then
                _Source = value
                NotifyPropertyChanged("Source")
            End If
        End Set
    End Property

    Private _StyleKeywords As String = ""
    ''' <summary>
    ''' "" matches the initializer and is omitted. Nothing differs from the default, so it is
    ''' written as "styk":null.
    ''' </summary>
    <JsonProperty("styk", DefaultValueHandling:=DefaultValueHandling.IgnoreAndPopulate)>
    <DefaultValue("")>
    Public Property StyleKeywords() As String
        Get
            Return _StyleKeywords
        End Get
        Set(value As String)
            ' String setters compare with String.Equals, which is ordinal and case-sensitive, so a
            ' change of case alone notifies. While the stored value is Nothing, any assignment
            ' notifies.
            If _StyleKeywords Is Nothing OrElse Not _StyleKeywords.Equals(value) Then
                _StyleKeywords = value
                NotifyPropertyChanged("StyleKeywords")
            End If
        End Set
    End Property

    Private _UseOverrideMaxTokens As Boolean
    ''' <summary>
    ''' Pairs with OverrideMaxTokens under "mxt". The two are stored separately, so a token count is
    ''' kept even while this switch is False.
    ''' </summary>
    <JsonProperty("umxt", DefaultValueHandling:=DefaultValueHandling.IgnoreAndPopulate)>
    Public Property UseOverrideMaxTokens() As Boolean
        Get
            Return _UseOverrideMaxTokens
        End Get
        Set(value As Boolean)
            If Not _UseOverrideMaxTokens.Equals(value) Then
                _UseOverrideMaxTokens = value
                NotifyPropertyChanged("UseOverrideMaxTokens")
            End If
        End Set
    End Property

    Private _OverrideMaxTokens As Integer
    ''' <summary>
    ''' Only the number is stored; nothing in this class checks its range or ties it to
    ''' UseOverrideMaxTokens.
    ''' </summary>
    <JsonProperty("mxt", DefaultValueHandling:=DefaultValueHandling.IgnoreAndPopulate)>
    Public Property OverrideMaxTokens() As Integer
        Get
            Return _OverrideMaxTokens
        End Get
        Set(value As Integer)
            If Not _OverrideMaxTokens.Equals(value) Then
                _OverrideMaxTokens = value
                NotifyPropertyChanged("OverrideMaxTokens")
            End If
        End Set
    End Property

    Private _IncludeStationNameProbability As Integer = 2
    ''' <summary>
    ''' Example: at 2 no "stnm" key is written, while at 0 the JSON holds "stnm":0, and older JSON
    ''' without the key reads back as 2. Changing the DefaultValue here changes what every stored
    ''' record lacking the key loads as.
    ''' </summary>
    <JsonProperty("stnm", DefaultValueHandling:=DefaultValueHandling.IgnoreAndPopulate)>
    <DefaultValue(2)>
    Public Property IncludeStationNameProbability() As Integer
        Get
            Return _IncludeStationNameProbability
        End Get
        Set(value As Integer)
            If Not _IncludeStationNameProbability.Equals(value) Then
                _IncludeStationNameProbability = value
                NotifyPropertyChanged("IncludeStationNameProbability")
            End If
        End Set
    End Property

    Private _IncludeStationTaglineProbability As Integer = 1
    <JsonProperty("stll", DefaultValueHandling:=DefaultValueHandling.IgnoreAndPopulate)>
    <DefaultValue(1)>
    Public Property IncludeStationTaglineProbability() As Integer
        Get
            Return _IncludeStationTaglineProbability
        End Get
        Set(value As Integer)
            If Not _IncludeStationTaglineProbability.Equals(value) Then
                _IncludeStationTaglineProbability = value
                NotifyPropertyChanged("IncludeStationTaglineProbability")
            End If
        End Set
    End Property

    Private _IncludeTimeProbability As Integer
    ''' <summary>
    ''' No DefaultValue attribute, so 0 is both the initializer and the value omitted from the JSON.
    ''' </summary>
    <JsonProperty("stml", DefaultValueHandling:=DefaultValueHandling.IgnoreAndPopulate)>
    Public Property IncludeTimeProbability() As Integer
        Get
            Return _IncludeTimeProbability
        End Get
        Set(value As Integer)
            If Not _IncludeTimeProbability.Equals(value) Then
                _IncludeTimeProbability = value
                NotifyPropertyChanged("IncludeTimeProbability")
            End If
        End Set
    End Property

    Private _WeatherProbability As Integer
    <JsonProperty("weat", DefaultValueHandling:=DefaultValueHandling.IgnoreAndPopulate)>
    Public Property WeatherProbability() As Integer
        Get
            Return _WeatherProbability
        End Get
        Set(value As Integer)
            If Not _WeatherProbability.Equals(value) Then
                _WeatherProbability = value
                NotifyPropertyChanged("WeatherProbability")
            End If
        End Set
    End Property

    Private _PreviousSongProbability As Integer = 2
    ''' <summary>
    ''' Defaults to 2, like NextSongProbability and IncludeStationNameProbability, so only values
    ''' other than 2 are written under "psoi".
    ''' </summary>
    <JsonProperty("psoi", DefaultValueHandling:=DefaultValueHandling.IgnoreAndPopulate)>
    <DefaultValue(2)>
    Public Property PreviousSongProbability() As Integer
        Get
            Return _PreviousSongProbability
        End Get
        Set(value As Integer)
            If Not _PreviousSongProbability.Equals(value) Then
                _PreviousSongProbability = value
                NotifyPropertyChanged("PreviousSongProbability")
            End If
        End Set
    End Property

    Private _PreviousSongListenerRequest As Boolean
    ''' <summary>
    ''' Written as "pslr" only when True.
    ''' </summary>
    <JsonProperty("pslr", DefaultValueHandling:=DefaultValueHandling.IgnoreAndPopulate)>
    <DefaultValue(False)>
    Public Property PreviousSongListenerRequest() As Boolean
        Get
            Return _PreviousSongListenerRequest
        End Get
        Set(value As Boolean)
            If Not _PreviousSongListenerRequest.Equals(value) Then
                _PreviousSongListenerRequest = value
                NotifyPropertyChanged("PreviousSongListenerRequest")
            End If
        End Set
    End Property

    ''' <summary>
    ''' The explicit 0 initializer matches the implicit default that IgnoreAndPopulate uses, since
    ''' no DefaultValue attribute is given.
    ''' </summary>
    Private _PreviousSongFactsProbability As Integer = 0
    <JsonProperty("psof", DefaultValueHandling:=DefaultValueHandling.IgnoreAndPopulate)>
    Public Property PreviousSongFactsProbability() As Integer
        Get
            Return _PreviousSongFactsProbability
        End Get
        Set(value As Integer)
            If Not _PreviousSongFactsProbability.Equals(value) Then
                _PreviousSongFactsProbability = value
                NotifyPropertyChanged("PreviousSongFactsProbability")
            End If
        End Set
    End Property

    Private _PreviousSongYearProbability As Integer = 1
    <JsonProperty("psoy", DefaultValueHandling:=DefaultValueHandling.IgnoreAndPopulate)>
    <DefaultValue(1)>
    Public Property PreviousSongYearProbability() As Integer
        Get
            Return _PreviousSongYearProbability
        End Get
        Set(value As Integer)
            If Not _PreviousSongYearProbability.Equals(value) Then
                _PreviousSongYearProbability = value
                NotifyPropertyChanged("PreviousSongYearProbability")
            End If
        End Set
    End Property

    Private _NextSongProbability As Integer = 2
    ''' <summary>
    ''' Same default of 2 as the previous-song setting, written under "nsoi" only when it differs.
    ''' </summary>
    <JsonProperty("nsoi", DefaultValueHandling:=DefaultValueHandling.IgnoreAndPopulate)>
    <DefaultValue(2)>
    Public Property NextSongProbability() As Integer
        Get
            Return _NextSongProbability
        End Get
        Set(value As Integer)
            If Not _NextSongProbability.Equals(value) Then
                _NextSongProbability = value
                NotifyPropertyChanged("NextSongProbability")
            End If
        End Set
    End Property


    Private _NextSongListenerRequest As Boolean
    ''' <summary>
    ''' The next-song counterpart of "pslr", written as "nslr" only when True.
    ''' </summary>
    <JsonProperty("nslr", DefaultValueHandling:=DefaultValueHandling.IgnoreAndPopulate)>
    <DefaultValue(False)>
    Public Property NextSongListenerRequest() As Boolean
        Get
            Return _NextSongListenerRequest
        End Get
        Set(value As Boolean)
            If Not _NextSongListenerRequest.Equals(value) Then
                _NextSongListenerRequest = value
                NotifyPropertyChanged("NextSongListenerRequest")
            End If
        End Set
    End Property

    ''' <summary>
    ''' The defaults here are the reverse of the previous-song settings: facts start at 1 and year
    ''' at 0.
    ''' </summary>
    Private _NextSongFactsProbability As Integer = 1
    <JsonProperty("nsof", DefaultValueHandling:=DefaultValueHandling.IgnoreAndPopulate)>
    <DefaultValue(1)>
    Public Property NextSongFactsProbability() As Integer
        Get
            Return _NextSongFactsProbability
        End Get
        Set(value As Integer)
            If Not _NextSongFactsProbability.Equals(value) Then
                _NextSongFactsProbability = value
                NotifyPropertyChanged("NextSongFactsProbability")
            End If
        End Set
    End Property

    Private _NextSongYearProbability As Integer = 0
    <JsonProperty("nsoy", DefaultValueHandling:=DefaultValueHandling.IgnoreAndPopulate)>
    Public Property NextSongYearProbability() As Integer
        Get
            Return _NextSongYearProbability
        End Get
        Set(value As Integer)
            If Not _NextSongYearProbability.Equals(value) Then
                _NextSongYearProbability = value
                NotifyPropertyChanged("NextSongYearProbability")
            End If
        End Set
    End Property

    Private _VoiceReference As String
    ''' <summary>
    ''' Nothing is the default, so an unset voice is not written. An empty string differs from
    ''' Nothing and is written as "vref":"".
    ''' </summary>
    <JsonProperty("vref", DefaultValueHandling:=DefaultValueHandling.IgnoreAndPopulate)>
    Public Property VoiceReference() As String
        Get
            Return _VoiceReference
        End Get
        Set(value As String)
            If _VoiceReference Is Nothing OrElse Not _VoiceReference.Equals(value) Then
                _VoiceReference = value
                NotifyPropertyChanged("VoiceReference")
            End If
        End Set
    End Property

    Private _VoiceStyle As String
    ''' <summary>
    ''' Like VoiceReference, Nothing is omitted, and it is also what JSON without "vsty" reads back
    ''' as.
    ''' </summary>
    <JsonProperty("vsty", DefaultValueHandling:=DefaultValueHandling.IgnoreAndPopulate)>
    Public Property VoiceStyle() As String
        Get
            Return _VoiceStyle
        End Get
        Set(value As String)
            If _VoiceStyle Is Nothing OrElse Not _VoiceStyle.Equals(value) Then
                _VoiceStyle = value
                NotifyPropertyChanged("VoiceStyle")
            End If
        End Set
    End Property

    Private _VoiceRate As Nullable(Of Double)
    ''' <summary>
    ''' Null is the default and is omitted from the JSON. While the stored rate is null, any
    ''' assignment counts as a change, null included. Otherwise Nullable Equals compares the two
    ''' values.
    ''' </summary>
    <JsonProperty("vrte", DefaultValueHandling:=DefaultValueHandling.IgnoreAndPopulate)>
    Public Property VoiceRate() As Nullable(Of Double)
        Get
            Return _VoiceRate
        End Get
        Set(value As Nullable(Of Double))
            If Not _VoiceRate.HasValue OrElse Not _VoiceRate.Equals(value) Then
                _VoiceRate = value
                NotifyPropertyChanged("VoiceRate")
            End If
        End Set
    End Property

    Private _VoiceSettings As String
    ''' <summary>
    ''' Kept as a plain string under "vset"; any structure inside it is not parsed by this class.
    ''' </summary>
    <JsonProperty("vset", DefaultValueHandling:=DefaultValueHandling.IgnoreAndPopulate)>
    Public Property VoiceSettings() As String
        Get
            Return _VoiceSettings
        End Get
        Set(value As String)
            If _VoiceSettings Is Nothing OrElse Not _VoiceSettings.Equals(value) Then
                _VoiceSettings = value
                NotifyPropertyChanged("VoiceSettings")
            End If
        End Set
    End Property


End Class
