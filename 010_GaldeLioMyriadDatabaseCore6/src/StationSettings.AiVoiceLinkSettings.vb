' Holds per-station configuration as nested settings classes inside the partial StationSettings
' class: AI voice and text-generation options, rules for automatic hook selection, and scheduling,
' log-cleanup and warning-report options. Most setters compare the incoming value with the stored
' one and raise PropertyChanged with the property's name only when they differ, so bound views
' refresh without redundant events. A few members assign directly and raise nothing. Derived
' read-only members such as HasVoiceSource and SupportsVoiceRate are recomputed from the selected
' source on every read, and the VoiceSource setter raises their names itself so listeners requery
' them. CanBeHooked combines an item's status with per-type Include flags to decide whether the
' item is eligible.
Imports System.ComponentModel
Imports System.Runtime.Caching
Imports GaldeLio.Common6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.Multimedia6
Imports GaldeLio.SmoothStream6

Partial Public Class StationSettings
    Implements INotifyPropertyChanged

    Partial Public Class AiVoiceLinkSettingsClass
        Implements INotifyPropertyChanged

        ''' <summary>
        ''' Selects the text-to-speech backend. LocalNeuralAI and MicrosoftAzure are aliases that
        ''' share the values 1 and 2 with Local and Azure, so a stored value cannot tell them apart.
        ''' The Equals check in the VoiceSource setter treats each pair as one source, so switching
        ''' from Local to LocalNeuralAI raises no notification.
        ''' </summary>
        <ComponentModel.TypeConverter(GetType(EnumNameTypeConverter))>
        Public Enum VoiceSourceEnum
            Disabled = 0
            Local = 1
            Azure = 2
            ElevenLabs = 3
            Google = 4
            LocalNeuralAI = Local
            MicrosoftAzure = Azure
        End Enum

        ''' <summary>
        ''' Chooses the text-generation backend. Disabled is 0, which is also the value of an unset
        ''' field, and HasGptSource reports it as False.
        ''' </summary>
        Public Enum GptSourceEnum
            Disabled = 0
            AzureOpenAi = 1
            OpenAi = 2
        End Enum

        ''' <summary>
        ''' Raises PropertyChanged with this instance as sender. Bindings look the property up by
        ''' the string passed, so each literal must match its property name exactly, and renaming a
        ''' property means updating its literals too.
        ''' </summary>
        Protected Friend Sub NotifyPropertyChanged(propName As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
        End Sub

        Private _MaxPreviousItemOverlayDuration As TimeSpan
        ''' <summary>
        ''' This setter assigns directly, with no change check and no PropertyChanged, so a bound
        ''' view shows the old duration until it reads the property again.
        ''' </summary>
        Public Property MaxPreviousItemOverlayDuration() As TimeSpan
            Get
                Return _MaxPreviousItemOverlayDuration
            End Get
            Set(ByVal value As TimeSpan)
                _MaxPreviousItemOverlayDuration = value
            End Set
        End Property

        Private _PreBroadcastRenderTime As TimeSpan
        ''' <summary>
        ''' Like MaxPreviousItemOverlayDuration, this assigns without notifying listeners.
        ''' </summary>
        Public Property PreBroadcastRenderTime() As TimeSpan
            Get
                Return _PreBroadcastRenderTime
            End Get
            Set(ByVal value As TimeSpan)
                _PreBroadcastRenderTime = value
            End Set
        End Property

        ''' <summary>
        ''' Double.Equals treats NaN as equal to NaN, so assigning NaN twice notifies only once.
        ''' Code that uses GetAiVoiceLinkDuckedVolumeAsPercent must call it again after this value
        ''' changes, since no event is raised for the percentage.
        ''' </summary>
        Public Property DuckedVolumedB() As Double
            Get
                Return _DuckedVolumedB
            End Get
            Set(ByVal value As Double)
                ' This setter updates the field and raises PropertyChanged only on a real change.
                If Not _DuckedVolumedB.Equals(value) Then
                    _DuckedVolumedB = value
                    NotifyPropertyChanged("DuckedVolumedB")
                End If
            End Set
        End Property

        Public Function GetAiVoiceLinkDuckedVolumeAsPercent() As Single
            ' Converts the stored decibel level through MultimediaApi and rounds the result to a
            ' whole number. Math.Round with zero digits uses banker's rounding, so 37.6 gives 38,
            ' 12.5 gives 12 and 13.5 gives 14. The value is returned as Single.
            GetAiVoiceLinkDuckedVolumeAsPercent = Math.Round(MultimediaApi.ConvertDecibelsToPercentage(_DuckedVolumedB), 0)
        End Function

        Private _IntroEndOffset As TimeSpan
        ''' <summary>
        ''' Assigns without a change check or notification, like the other TimeSpan settings above.
        ''' </summary>
        Public Property IntroEndOffset() As TimeSpan
            Get
                Return _IntroEndOffset
            End Get
            Set(ByVal value As TimeSpan)
                _IntroEndOffset = value
            End Set
        End Property

        ''' <summary>
        ''' String.Equals here is ordinal and case-sensitive, so changing "Radio" to "radio"
        ''' notifies. While the stored value is Nothing the guard always passes, so assigning
        ''' Nothing to an unset name still assigns and raises the event, every time. Assigning
        ''' Nothing over a real name also notifies, because Equals(Nothing) is False. The string
        ''' setters below follow this same pattern.
        ''' </summary>
        Public Property StationName() As String
            Get
                Return _StationName
            End Get
            Set(ByVal value As String)
                If _StationName Is Nothing OrElse Not _StationName.Equals(value) Then
                    _StationName = value
                    NotifyPropertyChanged("StationName")
                End If
            End Set
        End Property

        Public Property StationTagLine() As String
            Get
                Return _StationTagLine
            End Get
            Set(ByVal value As String)
                If _StationTagLine Is Nothing OrElse Not _StationTagLine.Equals(value) Then
                    _StationTagLine = value
                    NotifyPropertyChanged("StationTagLine")
                End If
            End Set
        End Property

        Public Property VoiceSource() As VoiceSourceEnum
            Get
                Return _VoiceSource
            End Get
            Set(ByVal value As VoiceSourceEnum)
                If Not _VoiceSource.Equals(value) Then
                    ' Keeps the old source so the rate adjustment below can tell a move away from
                    ' Google from a move onto it.
                    Dim tempPreviousValue As VoiceSourceEnum = _VoiceSource
                    _VoiceSource = value
                    ' Only the exact pair 5 and 15 is translated, and any other rate is kept. For
                    ' example, Local at rate 5 switched to Google gives 15. Google at 15 switched
                    ' to ElevenLabs gives 5. Google at 20 switched to Local keeps 20.
                    If tempPreviousValue = VoiceSourceEnum.Google Then
                        ' Change the voice rate to a compatible value
                        If VoiceRate = 15 Then
                            ' The rate is assigned through the VoiceRate property, so its own
                            ' PropertyChanged fires here, before the VoiceSource notifications
                            ' below.
                            VoiceRate = 5
                        End If
                    ElseIf value = VoiceSourceEnum.Google Then
                        ' Change the voice rate to a compatible value
                        If VoiceRate = 5 Then
                            VoiceRate = 15
                        End If
                    End If
                    ' Raises the names of the derived read-only members that depend on the source.
                    ' Any new member computed from _VoiceSource needs its name added here so bound
                    ' views refresh it.
                    NotifyPropertyChanged("VoiceSource")
                    NotifyPropertyChanged("HasVoiceSource")
                    NotifyPropertyChanged("SupportsVoiceRate")
                    NotifyPropertyChanged("SupportsVoiceSettings")
                    NotifyPropertyChanged("SupportsMultipleVoiceElements")
                End If
            End Set
        End Property

        Public ReadOnly Property HasVoiceSource As Boolean
            Get
                ' Azure, ElevenLabs, Google and Local all count as a source. Only Disabled (0)
                ' yields False.
                Return VoiceSource <> VoiceSourceEnum.Disabled
            End Get
        End Property

        Public ReadOnly Property SupportsVoiceRate As Boolean
            Get
                ' ElevenLabs is the only source that answers False. Disabled also returns True, so
                ' callers that need a usable rate control should check HasVoiceSource as well.
                Select Case _VoiceSource
                    Case VoiceSourceEnum.ElevenLabs
                        Return False
                End Select
                Return True
            End Get
        End Property

        Public ReadOnly Property MinVoiceRate As Double
            Get
                ' This value is the default best practice values for ElevenLabs
                Select Case _VoiceSource
                    Case VoiceSourceEnum.ElevenLabs
                        Return -30.0
                    ' Azure and Disabled also fall into this case.
                    Case Else
                        Return -50.0 ' This is the default for Google & Local voices
                End Select
            End Get
        End Property

        ''' <summary>
        ''' Pairs with MinVoiceRate: ElevenLabs gives a range of -30 to 20, and every other source
        ''' gives -50 to 50. The VoiceRate setter does not consult either bound, so a stored rate is
        ''' kept even when it lies outside the range.
        ''' </summary>
        Public ReadOnly Property MaxVoiceRate As Double
            Get
                ' This value is the default best practice values for ElevenLabs
                Select Case _VoiceSource
                    Case VoiceSourceEnum.ElevenLabs
                        Return 20.0
                    Case Else
                        Return 50.0 ' This is the default for Google & Local voices
                End Select
            End Get
        End Property

        ''' <summary>
        ''' ElevenLabs is the only source for which this is True. SupportsVoiceRate and
        ''' SupportsMultipleVoiceElements are the reverse: they are False only for ElevenLabs.
        ''' </summary>
        Public ReadOnly Property SupportsVoiceSettings As Boolean
            Get
                Select Case _VoiceSource
                    Case VoiceSourceEnum.ElevenLabs
                        Return True
                End Select
                Return False
            End Get
        End Property

        Public ReadOnly Property SupportsMultipleVoiceElements As Boolean
            Get
                Select Case _VoiceSource
                    Case VoiceSourceEnum.ElevenLabs
                        Return False
                End Select
                Return True
            End Get
        End Property

        Public Property AzureSubscriptionKey() As String
            Get
                Return _AzureSubscriptionKey
            End Get
            Set(ByVal value As String)
                If _AzureSubscriptionKey Is Nothing OrElse Not _AzureSubscriptionKey.Equals(value) Then
                    _AzureSubscriptionKey = value
                    NotifyPropertyChanged("AzureSubscriptionKey")
                End If
            End Set
        End Property

        Public Property AzureRegion() As String
            Get
                Return _AzureRegion
            End Get
            Set(ByVal value As String)
                If _AzureRegion Is Nothing OrElse Not _AzureRegion.Equals(value) Then
                    _AzureRegion = value
                    NotifyPropertyChanged("AzureRegion")
                End If
            End Set
        End Property

        Public Property AzureVoiceReference() As String
            Get
                Return _AzureVoiceReference
            End Get
            Set(ByVal value As String)
                If _AzureVoiceReference Is Nothing OrElse Not _AzureVoiceReference.Equals(value) Then
                    _AzureVoiceReference = value
                    NotifyPropertyChanged("AzureVoiceReference")
                End If
            End Set
        End Property

        Public Property AzureVoiceStyle() As String
            Get
                Return _AzureVoiceStyle
            End Get
            Set(ByVal value As String)
                If _AzureVoiceStyle Is Nothing OrElse Not _AzureVoiceStyle.Equals(value) Then
                    _AzureVoiceStyle = value
                    NotifyPropertyChanged("AzureVoiceStyle")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Compared exactly with Double.Equals. The VoiceSource setter matches the exact values 5
        ''' and 15, so a rate such as 5.0001 is never translated.
        ''' </summary>
        Public Property VoiceRate() As Double
            Get
                Return _VoiceRate
            End Get
            Set(ByVal value As Double)
                If Not _VoiceRate.Equals(value) Then
                    _VoiceRate = value
                    NotifyPropertyChanged("VoiceRate")
                End If
            End Set
        End Property

        Public Property LocalVoiceReference() As String
            Get
                Return _LocalVoiceReference
            End Get
            Set(ByVal value As String)
                If _LocalVoiceReference Is Nothing OrElse Not _LocalVoiceReference.Equals(value) Then
                    _LocalVoiceReference = value
                    NotifyPropertyChanged("LocalVoiceReference")
                End If
            End Set
        End Property

        Public Property ElevenLabsApiKey() As String
            Get
                Return _ElevenLabsApiKey
            End Get
            Set(ByVal value As String)
                If _ElevenLabsApiKey Is Nothing OrElse Not _ElevenLabsApiKey.Equals(value) Then
                    _ElevenLabsApiKey = value
                    NotifyPropertyChanged("ElevenLabsApiKey")
                End If
            End Set
        End Property

        Public Property ElevenLabsVoiceReference() As String
            Get
                Return _ElevenLabsVoiceReference
            End Get
            Set(ByVal value As String)
                If _ElevenLabsVoiceReference Is Nothing OrElse Not _ElevenLabsVoiceReference.Equals(value) Then
                    _ElevenLabsVoiceReference = value
                    NotifyPropertyChanged("ElevenLabsVoiceReference")
                End If
            End Set
        End Property

        Public Property ElevenLabsVoiceModelReference() As String
            Get
                Return _ElevenLabsVoiceModelReference
            End Get
            Set(ByVal value As String)
                If _ElevenLabsVoiceModelReference Is Nothing OrElse Not _ElevenLabsVoiceModelReference.Equals(value) Then
                    _ElevenLabsVoiceModelReference = value
                    NotifyPropertyChanged("ElevenLabsVoiceModelReference")
                End If
            End Set
        End Property

        Public Property ElevenLabsVoiceSettings() As String
            Get
                Return _ElevenLabsVoiceSettings
            End Get
            Set(ByVal value As String)
                If _ElevenLabsVoiceSettings Is Nothing OrElse Not _ElevenLabsVoiceSettings.Equals(value) Then
                    _ElevenLabsVoiceSettings = value
                    NotifyPropertyChanged("ElevenLabsVoiceSettings")
                End If
            End Set
        End Property

        Public Property GoogleVoiceReference() As String
            Get
                Return _GoogleVoiceReference
            End Get
            Set(ByVal value As String)
                If _GoogleVoiceReference Is Nothing OrElse Not _GoogleVoiceReference.Equals(value) Then
                    _GoogleVoiceReference = value
                    NotifyPropertyChanged("GoogleVoiceReference")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Also raises HasGptSource, because that flag is computed from this value on every read.
        ''' </summary>
        Public Property GptSource() As GptSourceEnum
            Get
                Return _GptSource
            End Get
            Set(ByVal value As GptSourceEnum)
                If Not _GptSource.Equals(value) Then
                    _GptSource = value
                    NotifyPropertyChanged("GptSource")
                    NotifyPropertyChanged("HasGptSource")
                End If
            End Set
        End Property

        Public ReadOnly Property HasGptSource As Boolean
            Get
                Return GptSource <> GptSourceEnum.Disabled
            End Get
        End Property

        Public Property DefaultStyleKeywords() As String
            Get
                Return _DefaultStyleKeywords
            End Get
            Set(ByVal value As String)
                If _DefaultStyleKeywords Is Nothing OrElse Not _DefaultStyleKeywords.Equals(value) Then
                    _DefaultStyleKeywords = value
                    NotifyPropertyChanged("DefaultStyleKeywords")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Stored independently of GptTranslationLanguage. Nothing here requires a language to be
        ''' set when this is True.
        ''' </summary>
        Public Property RequestGptTranslation() As Boolean
            Get
                Return _RequestGptTranslation
            End Get
            Set(ByVal value As Boolean)
                If Not _RequestGptTranslation.Equals(value) Then
                    _RequestGptTranslation = value
                    NotifyPropertyChanged("RequestGptTranslation")
                End If
            End Set
        End Property

        Public Property GptTranslationLanguage() As String
            Get
                Return _GptTranslationLanguage
            End Get
            Set(ByVal value As String)
                If _GptTranslationLanguage Is Nothing OrElse Not _GptTranslationLanguage.Equals(value) Then
                    _GptTranslationLanguage = value
                    NotifyPropertyChanged("GptTranslationLanguage")
                End If
            End Set
        End Property

        Public Property AzureOpenAiEndpoint() As String
            Get
                Return _AzureOpenAiEndpoint
            End Get
            Set(ByVal value As String)
                If _AzureOpenAiEndpoint Is Nothing OrElse Not _AzureOpenAiEndpoint.Equals(value) Then
                    _AzureOpenAiEndpoint = value
                    NotifyPropertyChanged("AzureOpenAiEndpoint")
                End If
            End Set
        End Property

        Public Property AzureOpenAiApiKey() As String
            Get
                Return _AzureOpenAiApiKey
            End Get
            Set(ByVal value As String)
                If _AzureOpenAiApiKey Is Nothing OrElse Not _AzureOpenAiApiKey.Equals(value) Then
                    _AzureOpenAiApiKey = value
                    NotifyPropertyChanged("AzureOpenAiApiKey")
                End If
            End Set
        End Property

        Public Property AzureOpenAiDeploymentName() As String
            Get
                Return _AzureOpenAiDeploymentName
            End Get
            Set(ByVal value As String)
                If _AzureOpenAiDeploymentName Is Nothing OrElse Not _AzureOpenAiDeploymentName.Equals(value) Then
                    _AzureOpenAiDeploymentName = value
                    NotifyPropertyChanged("AzureOpenAiDeploymentName")
                End If
            End Set
        End Property

        Public Property OpenAiApiKey() As String
            Get
                Return _OpenAiApiKey
            End Get
            Set(ByVal value As String)
                If _OpenAiApiKey Is Nothing OrElse Not _OpenAiApiKey.Equals(value) Then
                    _OpenAiApiKey = value
                    NotifyPropertyChanged("OpenAiApiKey")
                End If
            End Set
        End Property

        Public Property OpenAiModel() As String
            Get
                Return _OpenAiModel
            End Get
            Set(ByVal value As String)
                If _OpenAiModel Is Nothing OrElse Not _OpenAiModel.Equals(value) Then
                    _OpenAiModel = value
                    NotifyPropertyChanged("OpenAiModel")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Compared with Single.Equals. No range is enforced on the temperature or on the two token
        ''' limits below, so zero or negative values are stored as given.
        ''' </summary>
        Public Property GptTemperature() As Single
            Get
                Return _GptTemperature
            End Get
            Set(ByVal value As Single)
                If Not _GptTemperature.Equals(value) Then
                    _GptTemperature = value
                    NotifyPropertyChanged("GptTemperature")
                End If
            End Set
        End Property

        Public Property GptMaxTokens() As Integer
            Get
                Return _GptMaxTokens
            End Get
            Set(ByVal value As Integer)
                If Not _GptMaxTokens.Equals(value) Then
                    _GptMaxTokens = value
                    NotifyPropertyChanged("GptMaxTokens")
                End If
            End Set
        End Property

        Public Property GptLongResponseMaxTokens() As Integer
            Get
                Return _GptLongResponseMaxTokens
            End Get
            Set(ByVal value As Integer)
                If Not _GptLongResponseMaxTokens.Equals(value) Then
                    _GptLongResponseMaxTokens = value
                    NotifyPropertyChanged("GptLongResponseMaxTokens")
                End If
            End Set
        End Property

        Public Property UseFuturiAudioAI() As Boolean
            Get
                Return _UseFuturiAudioAI
            End Get
            Set(ByVal value As Boolean)
                If Not _UseFuturiAudioAI.Equals(value) Then
                    _UseFuturiAudioAI = value
                    NotifyPropertyChanged("UseFuturiAudioAI")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Unlike the flag above, this setter and the key setter below assign directly, with no
        ''' change check or notification, so bound editors are not told of changes.
        ''' </summary>
        Public Property FuturiAudioAIStationId() As String
            Get
                Return _FuturiAudioAIStationId
            End Get
            Set(ByVal value As String)
                _FuturiAudioAIStationId = value
            End Set
        End Property

        Public Property FuturiAudioAIApiKey() As String
            Get
                Return _FuturiAudioAIApiKey
            End Get
            Set(ByVal value As String)
                _FuturiAudioAIApiKey = value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' Holds the rules for which log items may receive an automatic hook, plus default parameters
    ''' exposed through Defaults. The class raises no change notifications, so code sees edits only
    ''' when it reads the values again.
    ''' </summary>
    Public Class AutoHookSettingsClass
        ''' <summary>
        ''' Created eagerly, and the getter re-creates it if it has been set to Nothing, so readers
        ''' never receive Nothing.
        ''' </summary>
        Private _Defaults As New AutoHookParams
        Public Property Defaults As AutoHookParams
            Get
                If _Defaults Is Nothing Then
                    _Defaults = New AutoHookParams
                End If
                Return _Defaults
            End Get
            Set(value As AutoHookParams)
                _Defaults = value
            End Set
        End Property

        ''' <summary>
        ''' By default only songs are eligible. Links, media items, adverts and news must be
        ''' switched on.
        ''' </summary>
        Public Property IncludeSongs As Boolean = True
        Public Property IncludeLinks As Boolean = False
        Public Property IncludeMediaItems As Boolean = False
        Public Property IncludeAdverts As Boolean = False
        Public Property IncludeNews As Boolean = False

        ''' <summary>
        ''' Requires Good status first, then maps the item type to its Include flag. For example, a
        ''' Song with status Good returns IncludeSongs (True by default). An Advert with status Good
        ''' returns False unless IncludeAdverts is set. Any item whose status is not Good returns
        ''' False, whatever its type.
        ''' </summary>
        Public Function CanBeHooked(itemType As MyriadItemTypes, itemStatus As LogItemStatusEnum) As Boolean
            If itemStatus <> LogItemStatusEnum.Good Then Return False

            Select Case itemType
                Case MyriadItemTypes.Song
                    Return IncludeSongs
                Case MyriadItemTypes.Advert
                    Return IncludeAdverts
                Case MyriadItemTypes.AmpMediaItem
                    Return IncludeMediaItems
                Case MyriadItemTypes.AmpLink
                    Return IncludeLinks
                ' Jingle and Drama have an empty case, so they leave the Select and reach Return
                ' False. They are never eligible, and no flag controls them.
                Case MyriadItemTypes.Jingle, MyriadItemTypes.Drama
                ' News and NewsLink share the single IncludeNews flag.
                Case MyriadItemTypes.News, MyriadItemTypes.NewsLink
                    Return IncludeNews
            End Select
            ' Every item type without its own case is ineligible.
            Return False
        End Function
    End Class

''' <summary>
''' Scheduling Settings added in high water version 6.91.0902
''' </summary>
''' <remarks></remarks>
    Partial Public Class SchedulingSettings
        Implements INotifyPropertyChanged

#Region "Auto-schedule setting"

        ''' <summary>
        ''' SchedulingSettings declares its own event, so it raises notifications separately from
        ''' the outer StationSettings instance.
        ''' </summary>
        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
        Protected Friend Sub NotifyPropertyChanged(propName As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
        End Sub

        ''' <summary>
        ''' Defaults to LogRunsOut. AutoScheduleCustomDays (3 by default) and
        ''' AutoScheduleHoursAheadMinsPastHour (40 by default) are stored separately, and no
        ''' cross-check ties them to this choice.
        ''' </summary>
        Private _AutoScheduleHoursAhead As AutoScheduleHoursEnum = AutoScheduleHoursEnum.LogRunsOut
        Public Property AutoScheduleHoursAhead As AutoScheduleHoursEnum
            Get
                Return _AutoScheduleHoursAhead
            End Get
            Set(value As AutoScheduleHoursEnum)
                If Not _AutoScheduleHoursAhead.Equals(value) Then
                    _AutoScheduleHoursAhead = value
                    NotifyPropertyChanged("AutoScheduleHoursAhead")
                End If
            End Set
        End Property

        Private _AutoScheduleCustomDays As Integer = 3
        Public Property AutoScheduleCustomDays As Integer
            Get
                Return _AutoScheduleCustomDays
            End Get
            Set(value As Integer)
                If Not _AutoScheduleCustomDays.Equals(value) Then
                    _AutoScheduleCustomDays = value
                    NotifyPropertyChanged("AutoScheduleCustomDays")
                End If
            End Set
        End Property

        Private _EnableVirtualCategories As Boolean
        Public Property EnableVirtualCategories As Boolean
            Get
                Return _EnableVirtualCategories
            End Get
            Set(value As Boolean)
                If Not _EnableVirtualCategories.Equals(value) Then
                    _EnableVirtualCategories = value
                    NotifyPropertyChanged("EnableVirtualCategories")
                End If
            End Set
        End Property

        Private _DelayAdvertLogMerge As Boolean
        Public Property DelayAdvertLogMerge As Boolean
            Get
                Return _DelayAdvertLogMerge
            End Get
            Set(value As Boolean)
                If Not _DelayAdvertLogMerge.Equals(value) Then
                    _DelayAdvertLogMerge = value
                    NotifyPropertyChanged("DelayAdvertLogMerge")
                End If
            End Set
        End Property

        ''' <summary>
        ''' An integer that defaults to 40 and has no bounds check, so any value, including one
        ''' outside 0 to 59, is stored unchanged.
        ''' </summary>
        Private _AutoScheduleHoursAheadMinsPastHour As Integer = 40
        Public Property AutoScheduleHoursAheadMinsPastHour As Integer
            Get
                Return _AutoScheduleHoursAheadMinsPastHour
            End Get
            Set(value As Integer)
                If Not _AutoScheduleHoursAheadMinsPastHour.Equals(value) Then
                    _AutoScheduleHoursAheadMinsPastHour = value
                    NotifyPropertyChanged("AutoScheduleHoursAheadMinsPastHour")
                End If
            End Set
        End Property

#End Region

#Region "Log Setup: Auto-remove log entries"

        ''' <summary>
        ''' Log-entry removal is on by default, with a 90-day age in RemoveLogEntriesAfterDays.
        ''' </summary>
        Private _RemoveLogEntriesIsEnabled As Boolean = True
        Public Property RemoveLogEntriesIsEnabled As Boolean
            Get
                Return _RemoveLogEntriesIsEnabled
            End Get
            Set(value As Boolean)
                If Not _RemoveLogEntriesIsEnabled.Equals(value) Then
                    _RemoveLogEntriesIsEnabled = value
                    NotifyPropertyChanged("RemoveLogEntriesIsEnabled")
                End If
            End Set
        End Property

        Private _RemoveLogEntriesAfterDays As Integer = 90
        ''' <summary>
        ''' Unlike its neighbours, this setter assigns without comparing or notifying, so a bound
        ''' editor is not told when the day count changes. Zero and negative counts are stored as
        ''' given.
        ''' </summary>
        Public Property RemoveLogEntriesAfterDays As Integer
            Get
                Return _RemoveLogEntriesAfterDays
            End Get
            Set(value As Integer)
                _RemoveLogEntriesAfterDays = value
            End Set
        End Property

#End Region

#Region "Log Setup: Auto-remove log entries"

        ''' <summary>
        ''' An auto-property initialised to 60 minutes. It raises no PropertyChanged when changed.
        ''' </summary>
        Public Property ReportLogUnderrunningThreshold As TimeSpan = TimeSpan.FromMinutes(60)

#End Region

#Region "Report Warnings and Errors"

        ''' <summary>
        ''' Both auto-report flags default to False and are independent: one applies after main-log
        ''' imports, the other after advert-log imports.
        ''' </summary>
        Private _AutoWarningsReportAfterMainLogImport As Boolean = False
        Public Property AutoWarningsReportAfterMainLogImport As Boolean
            Get
                Return _AutoWarningsReportAfterMainLogImport
            End Get
            Set(value As Boolean)
                If Not _AutoWarningsReportAfterMainLogImport.Equals(value) Then
                    _AutoWarningsReportAfterMainLogImport = value
                    NotifyPropertyChanged("AutoWarningsReportAfterMainLogImport")
                End If
            End Set
        End Property

        Private _AutoWarningsReportAfterAdvertLogImport As Boolean = False
        Public Property AutoWarningsReportAfterAdvertLogImport As Boolean
            Get
                Return _AutoWarningsReportAfterAdvertLogImport
            End Get
            Set(value As Boolean)
                If Not _AutoWarningsReportAfterAdvertLogImport.Equals(value) Then
                    _AutoWarningsReportAfterAdvertLogImport = value
                    NotifyPropertyChanged("AutoWarningsReportAfterAdvertLogImport")
                End If
            End Set
        End Property

        ''' <summary>
        ''' The before and after flags are separate, so both, either or neither may be set.
        ''' </summary>
        Private _SoftDeleteLinksBeforeBreaks As Boolean
        Public Property SoftDeleteLinksBeforeBreaks As Boolean
            Get
                Return _SoftDeleteLinksBeforeBreaks
            End Get
            Set(value As Boolean)
                If Not _SoftDeleteLinksBeforeBreaks.Equals(value) Then
                    _SoftDeleteLinksBeforeBreaks = value
                    NotifyPropertyChanged("SoftDeleteLinksBeforeBreaks")
                End If
            End Set
        End Property

        Private _SoftDeleteLinksAfterBreaks As Boolean
        Public Property SoftDeleteLinksAfterBreaks As Boolean
            Get
                Return _SoftDeleteLinksAfterBreaks
            End Get
            Set(value As Boolean)
                If Not _SoftDeleteLinksAfterBreaks.Equals(value) Then
                    _SoftDeleteLinksAfterBreaks = value
                    NotifyPropertyChanged("SoftDeleteLinksAfterBreaks")
                End If
            End Set
        End Property

        ''' <summary>
        ''' ItemSep and ItemSepYestTom both default to 2 hours. The artist and album thresholds
        ''' default to TimeSpan.FromHours(1.5), which is 1 hour 30 minutes. TimeSpan.Equals compares
        ''' ticks, so assigning 90 minutes to a 1.5-hour value raises no event.
        ''' </summary>
        Private _ItemSepWarningThreshold As TimeSpan = TimeSpan.FromHours(2)
        Public Property ItemSepWarningThreshold As TimeSpan
            Get
                Return _ItemSepWarningThreshold
            End Get
            Set(value As TimeSpan)
                If Not _ItemSepWarningThreshold.Equals(value) Then
                    _ItemSepWarningThreshold = value
                    NotifyPropertyChanged("ItemSepWarningThreshold")
                End If
            End Set
        End Property

        Private _ItemSepYestTomWarningThreshold As TimeSpan = TimeSpan.FromHours(2)
        Public Property ItemSepYestTomWarningThreshold As TimeSpan
            Get
                Return _ItemSepYestTomWarningThreshold
            End Get
            Set(value As TimeSpan)
                If Not _ItemSepYestTomWarningThreshold.Equals(value) Then
                    _ItemSepYestTomWarningThreshold = value
                    NotifyPropertyChanged("ItemSepYestTomWarningThreshold")
                End If
            End Set
        End Property

        Private _ArtistSepWarningThreshold As TimeSpan = TimeSpan.FromHours(1.5)
        Public Property ArtistSepWarningThreshold As TimeSpan
            Get
                Return _ArtistSepWarningThreshold
            End Get
            Set(value As TimeSpan)
                If Not _ArtistSepWarningThreshold.Equals(value) Then
                    _ArtistSepWarningThreshold = value
                    NotifyPropertyChanged("ArtistSepWarningThreshold")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Stored independently of AlbumSepWarningThreshold, which keeps its value while this flag
        ''' is False.
        ''' </summary>
        Private _UseAlbumSepWarningThreshold As Boolean
        Public Property UseAlbumSepWarningThreshold As Boolean
            Get
                Return _UseAlbumSepWarningThreshold
            End Get
            Set(value As Boolean)
                If Not _UseAlbumSepWarningThreshold.Equals(value) Then
                    _UseAlbumSepWarningThreshold = value
                    NotifyPropertyChanged("UseAlbumSepWarningThreshold")
                End If
            End Set
        End Property

        Private _AlbumSepWarningThreshold As TimeSpan = TimeSpan.FromHours(1.5)
        Public Property AlbumSepWarningThreshold As TimeSpan
            Get
                Return _AlbumSepWarningThreshold
            End Get
            Set(value As TimeSpan)
                If Not _AlbumSepWarningThreshold.Equals(value) Then
                    _AlbumSepWarningThreshold = value
                    NotifyPropertyChanged("AlbumSepWarningThreshold")
                End If
            End Set
        End Property

        Private _KeepTestedItemsList As Boolean
        ''' <summary>
        ''' KeepTestedItemsList and KeepEntireTestedItemsList are independent flags, and neither
        ''' setter changes the other.
        ''' </summary>
        Public Property KeepTestedItemsList As Boolean
            Get
                Return _KeepTestedItemsList
            End Get
            Set(value As Boolean)
                If Not _KeepTestedItemsList.Equals(value) Then
                    _KeepTestedItemsList = value
                    NotifyPropertyChanged("KeepTestedItemsList")
                End If
            End Set
        End Property

        Private _KeepEntireTestedItemsList As Boolean
        Public Property KeepEntireTestedItemsList As Boolean
            Get
                Return _KeepEntireTestedItemsList
            End Get
            Set(value As Boolean)
                If Not _KeepEntireTestedItemsList.Equals(value) Then
                    _KeepEntireTestedItemsList = value
                    NotifyPropertyChanged("KeepEntireTestedItemsList")
                End If
            End Set
        End Property

        Private _RemoveTestedItemsAfterDays As Integer = 10
        ''' <summary>
        ''' Defaults to 10 days. Like RemoveLogEntriesAfterDays, it assigns without a change check
        ''' or notification.
        ''' </summary>
        Public Property RemoveTestedItemsAfterDays As Integer
            Get
                Return _RemoveTestedItemsAfterDays
            End Get
            Set(value As Integer)
                _RemoveTestedItemsAfterDays = value
            End Set
        End Property

#End Region

#Region "Advert Scheduling General Settings"

        ''' <summary>
        ''' Defaults to False, the value of an unset Boolean field.
        ''' </summary>
        Private _ScheduleAdverts As Boolean
        Public Property ScheduleAdverts() As Boolean
            Get
                Return _ScheduleAdverts
            End Get
            Set(ByVal value As Boolean)
                If Not _ScheduleAdverts.Equals(value) Then
                    _ScheduleAdverts = value
                    NotifyPropertyChanged("ScheduleAdverts")
                End If
            End Set
        End Property

        Private _LimitMaxAdvertsInBreak As Boolean

        ''' <summary>
        ''' Defaults to a cap of 10 adverts. The _LimitMaxAdvertsInBreak flag above defaults to
        ''' False.
        ''' </summary>
        Private _MaxAdvertsInBreak As Integer = 10

        Private _LimitMaxAdvertBreakDuration As Boolean

        ''' <summary>
        ''' TimeSpan.Parse reads "00:03:00" as hours:minutes:seconds, giving 3 minutes. It runs once
        ''' for each new instance.
        ''' </summary>
        Private _MaxAdvertBreakDuration As TimeSpan = TimeSpan.Parse("00:03:00")

        Private _AdvertsForceFullSchedule As Boolean

        Private _AdvertsDiagnosticMode As Boolean

        ''' <summary>
        ''' Defaults to True, unlike the other Boolean fields in this region.
        ''' </summary>
        Private _ImportSplitBreakDurationFromLogFiles As Boolean = True

        ''' <summary>
        ''' 120 seconds is 2 minutes, one minute less than the 3-minute default of
        ''' _MaxAdvertBreakDuration.
        ''' </summary>
        Private _EstimatedAdvertBreakDuration As TimeSpan = TimeSpan.FromSeconds(120)

#End Region

#Region "Advert Research Settings"

        ''' <summary>
        ''' Defaults to True.
        ''' </summary>
        Private _ResearchShowBRVotes As Boolean = True

#End Region

    End Class

End Class
