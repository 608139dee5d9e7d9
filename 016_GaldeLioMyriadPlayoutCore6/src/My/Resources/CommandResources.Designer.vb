Option Strict On
Option Explicit On

Imports System

Namespace My.Resources
    
    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "18.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Public Class CommandResources
        
        Private Shared resourceMan As Global.System.Resources.ResourceManager
        
        Private Shared resourceCulture As Global.System.Globalization.CultureInfo
        
        <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")>  _
        Friend Sub New()
            MyBase.New
        End Sub
        
        '''<summary>
        '''  Returns the cached ResourceManager instance used by this class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("GaldeLio.MyriadPlayoutCore6.CommandResources", GetType(CommandResources).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property
        
        '''<summary>
        '''  Overrides the current thread's CurrentUICulture property for all
        '''  resource lookups using this strongly typed resource class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Shared Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = value
            End Set
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to AI/GPT settings are not configured for specified station.
        '''</summary>
        Public Shared ReadOnly Property AiGptSettingsAreNotConfiguredForSpecifiedStationText() As String
            Get
                Return ResourceManager.GetString("AiGptSettingsAreNotConfiguredForSpecifiedStationText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AiInformationAboutNextSongText() As String
            Get
                Return ResourceManager.GetString("AiInformationAboutNextSongText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to AI Voice Link settings are not configured for specified station.
        '''</summary>
        Public Shared ReadOnly Property AiVoiceLinkSettingsAreNotConfiguredForSpecifiedStationText() As String
            Get
                Return ResourceManager.GetString("AiVoiceLinkSettingsAreNotConfiguredForSpecifiedStationText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Cannot use startloghour after endloghour.
        '''</summary>
        Public Shared ReadOnly Property CannotUseStartLoghourAfterEndLoghourText() As String
            Get
                Return ResourceManager.GetString("CannotUseStartLoghourAfterEndLoghourText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Could not find the voice provider..
        '''</summary>
        Public Shared ReadOnly Property CouldNotFindVoiceProviderText() As String
            Get
                Return ResourceManager.GetString("CouldNotFindVoiceProviderText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Could not parse Preview Mode.
        '''</summary>
        Public Shared ReadOnly Property CouldNotParsePreviewModeText() As String
            Get
                Return ResourceManager.GetString("CouldNotParsePreviewModeText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Create AI script using the above information..
        '''</summary>
        Public Shared ReadOnly Property CreateAiScriptUsingAboveInformationText() As String
            Get
                Return ResourceManager.GetString("CreateAiScriptUsingAboveInformationText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Exception: {0}.
        '''</summary>
        Public Shared ReadOnly Property ExceptionColon0Text() As String
            Get
                Return ResourceManager.GetString("ExceptionColon0Text", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Failed JSON deserialized to empty object. Text was {0}.
        '''</summary>
        Public Shared ReadOnly Property FailedJsonDeserializedToEmptyObjectText() As String
            Get
                Return ResourceManager.GetString("FailedJsonDeserializedToEmptyObjectText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Failed LegacyCommand did not have any parameters..
        '''</summary>
        Public Shared ReadOnly Property FailedLegacyCommandDidNotHaveAnyParametersText() As String
            Get
                Return ResourceManager.GetString("FailedLegacyCommandDidNotHaveAnyParametersText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Failed.  Legacy command did not have Favourite with valid index..
        '''</summary>
        Public Shared ReadOnly Property FailedLegacyCommandDidNotHaveFavouriteIndexText() As String
            Get
                Return ResourceManager.GetString("FailedLegacyCommandDidNotHaveFavouriteIndexText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Failed. MediaItem was read as a list.  Could not resolve the item to play: {0}.
        '''</summary>
        Public Shared ReadOnly Property FailedMediaitemWasReadAsListCouldNotResolveItemToPlayColon0Text() As String
            Get
                Return ResourceManager.GetString("FailedMediaitemWasReadAsListCouldNotResolveItemToPlayColon0Text", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Failed to create AI media: {0}.
        '''</summary>
        Public Shared ReadOnly Property FailedToCreateAiMedia0Text() As String
            Get
                Return ResourceManager.GetString("FailedToCreateAiMedia0Text", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Failed to create AI script: {0}.
        '''</summary>
        Public Shared ReadOnly Property FailedToCreateAiScriptColonText() As String
            Get
                Return ResourceManager.GetString("FailedToCreateAiScriptColonText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Failed to deserialize json: {0}.
        '''</summary>
        Public Shared ReadOnly Property FailedToDeserializeJsonColonText() As String
            Get
                Return ResourceManager.GetString("FailedToDeserializeJsonColonText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Failed to execute command: {0} failed..
        '''</summary>
        Public Shared ReadOnly Property FailedToExecuteCommand0FailedText() As String
            Get
                Return ResourceManager.GetString("FailedToExecuteCommand0FailedText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Failed to play during: .
        '''</summary>
        Public Shared ReadOnly Property FailedToPlayDuringText() As String
            Get
                Return ResourceManager.GetString("FailedToPlayDuringText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Failed to process new NowPlaying string: {0}.
        '''</summary>
        Public Shared ReadOnly Property FailedToProcessNewNowPlayingStringColonText() As String
            Get
                Return ResourceManager.GetString("FailedToProcessNewNowPlayingStringColonText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Failed to serialize results: {0}.
        '''</summary>
        Public Shared ReadOnly Property FailedToSerializeResultsColonText() As String
            Get
                Return ResourceManager.GetString("FailedToSerializeResultsColonText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to GPT did not return script..
        '''</summary>
        Public Shared ReadOnly Property GptDidNotReturnScriptText() As String
            Get
                Return ResourceManager.GetString("GptDidNotReturnScriptText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Interval was not valid value, Value was: {0}.
        '''</summary>
        Public Shared ReadOnly Property IntervalWasNotValidValueColonText() As String
            Get
                Return ResourceManager.GetString("IntervalWasNotValidValueColonText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Invalid command: {0}.
        '''</summary>
        Public Shared ReadOnly Property InvalidCommandColonText() As String
            Get
                Return ResourceManager.GetString("InvalidCommandColonText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Invalid Destmediaid.
        '''</summary>
        Public Shared ReadOnly Property InvalidDestmediaidText() As String
            Get
                Return ResourceManager.GetString("InvalidDestmediaidText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Invalid hardware line state. Valid values are: clearall, duckmain, duckrmove, duckout, unduck, powerprime, turnoffpower, pulse.
        '''</summary>
        Public Shared ReadOnly Property InvalidHardwareLineStateValidValuesAreColonText() As String
            Get
                Return ResourceManager.GetString("InvalidHardwareLineStateValidValuesAreColonText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Invalid hardware pulse duration.
        '''</summary>
        Public Shared ReadOnly Property InvalidHardwarePulseDurationText() As String
            Get
                Return ResourceManager.GetString("InvalidHardwarePulseDurationText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Invalid hookmode.
        '''</summary>
        Public Shared ReadOnly Property InvalidHookmodeText() As String
            Get
                Return ResourceManager.GetString("InvalidHookmodeText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Invalid IC Command: {0}.
        '''</summary>
        Public Shared ReadOnly Property InvalidIcCommandColonText() As String
            Get
                Return ResourceManager.GetString("InvalidIcCommandColonText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Invalid loopmode. Must be Once, Loop or SingleStep.
        '''</summary>
        Public Shared ReadOnly Property InvalidLoopmodeText() As String
            Get
                Return ResourceManager.GetString("InvalidLoopmodeText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to      Invalid number. Seconds must be a number greater than zero: {0}.
        '''</summary>
        Public Shared ReadOnly Property InvalidNumberSecondsMustBeMoreThanZeroColonText() As String
            Get
                Return ResourceManager.GetString("InvalidNumberSecondsMustBeMoreThanZeroColonText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Invalid chaintype.  Must be &quot;Stop&quot; or &quot;Auto&quot; or left blank for auto..
        '''</summary>
        Public Shared ReadOnly Property InvalidParameterChaintypeMustBeStopOrAutoSuppliedColonText() As String
            Get
                Return ResourceManager.GetString("InvalidParameterChaintypeMustBeStopOrAutoSuppliedColonText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Invalid parameter: &quot;endloghour&quot; not a valid log hour. Text was: {0}.
        '''</summary>
        Public Shared ReadOnly Property InvalidParameterEndloghourNotValidLogHourText() As String
            Get
                Return ResourceManager.GetString("InvalidParameterEndloghourNotValidLogHourText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Invalid parameter: &quot;loghour&quot; not a valid log hour. Text was: {0}.
        '''</summary>
        Public Shared ReadOnly Property InvalidParameterLoghourNotValidLogHourText() As String
            Get
                Return ResourceManager.GetString("InvalidParameterLoghourNotValidLogHourText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Invalid parameter: &quot;newstate&quot; must be True or False. Text was: {0}.
        '''</summary>
        Public Shared ReadOnly Property InvalidParameterNewstateMustBeTrueOrFalseText() As String
            Get
                Return ResourceManager.GetString("InvalidParameterNewstateMustBeTrueOrFalseText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Invalid parameter: &quot;startloghour&quot; not a valid log hour. Text was: {0}.
        '''</summary>
        Public Shared ReadOnly Property InvalidParameterStartloghourNotValidLogHour0Text() As String
            Get
                Return ResourceManager.GetString("InvalidParameterStartloghourNotValidLogHour0Text", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Invalid player.
        '''</summary>
        Public Shared ReadOnly Property InvalidPlayerText() As String
            Get
                Return ResourceManager.GetString("InvalidPlayerText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Invalid Sourcemediaid.
        '''</summary>
        Public Shared ReadOnly Property InvalidSourcemediaidText() As String
            Get
                Return ResourceManager.GetString("InvalidSourcemediaidText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Invalid verb: {0}.
        '''</summary>
        Public Shared ReadOnly Property InvalidVerbColonText() As String
            Get
                Return ResourceManager.GetString("InvalidVerbColonText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Item chain type cannot me toggled..
        '''</summary>
        Public Shared ReadOnly Property ItemChainTypeCannotBeToggledText() As String
            Get
                Return ResourceManager.GetString("ItemChainTypeCannotBeToggledText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Item index not valid.  Current valid values are 1 to {0}.
        '''</summary>
        Public Shared ReadOnly Property ItemIndexNotValidCurrentValidValues1To0Text() As String
            Get
                Return ResourceManager.GetString("ItemIndexNotValidCurrentValidValues1To0Text", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Layout manager not available in this application: {0}.
        '''</summary>
        Public Shared ReadOnly Property LayoutManagerNotAvailableInThisApplicationColonText() As String
            Get
                Return ResourceManager.GetString("LayoutManagerNotAvailableInThisApplicationColonText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Legacy command did not have command line: {0}.
        '''</summary>
        Public Shared ReadOnly Property LegacyCommandNoCommandLineText() As String
            Get
                Return ResourceManager.GetString("LegacyCommandNoCommandLineText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to LogHour could not found. LogHour object was missing.
        '''</summary>
        Public Shared ReadOnly Property LogHourCouldNotFoundText() As String
            Get
                Return ResourceManager.GetString("LogHourCouldNotFoundText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Mediaitem info view. No viewing is available..
        '''</summary>
        Public Shared ReadOnly Property MediaItemInfoViewNoViewAvailableText() As String
            Get
                Return ResourceManager.GetString("MediaItemInfoViewNoViewAvailableText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Mediaitem not found: {0}.
        '''</summary>
        Public Shared ReadOnly Property MediaitemNotFoundColon0Text() As String
            Get
                Return ResourceManager.GetString("MediaitemNotFoundColon0Text", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to MediaItem is not a rotating list.
        '''</summary>
        Public Shared ReadOnly Property MediaItemNotRotatingListText() As String
            Get
                Return ResourceManager.GetString("MediaItemNotRotatingListText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Mediaitem number must be from 1 to at least {0}.
        '''</summary>
        Public Shared ReadOnly Property MediaItemNumberMustBeFrom1To0Text() As String
            Get
                Return ResourceManager.GetString("MediaItemNumberMustBeFrom1To0Text", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Missing parameter(s).  Requires: custommessagenumber, title, longtext..
        '''</summary>
        Public Shared ReadOnly Property MissingParametersRequiresCustommessagenumberTitleLongtextText() As String
            Get
                Return ResourceManager.GetString("MissingParametersRequiresCustommessagenumberTitleLongtextText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Missing parameter(s).  Requires: filename.
        '''</summary>
        Public Shared ReadOnly Property MissingParametersRequiresFilenameText() As String
            Get
                Return ResourceManager.GetString("MissingParametersRequiresFilenameText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Mixer No mixer interface.
        '''</summary>
        Public Shared ReadOnly Property MixerNoMixerInterfaceText() As String
            Get
                Return ResourceManager.GetString("MixerNoMixerInterfaceText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to No Current Favourites Set..
        '''</summary>
        Public Shared ReadOnly Property NoCurrentFavouritesSetText() As String
            Get
                Return ResourceManager.GetString("NoCurrentFavouritesSetText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Station does not have a HardwareManager module defined..
        '''</summary>
        Public Shared ReadOnly Property NoHardwareManagerAvailableText() As String
            Get
                Return ResourceManager.GetString("NoHardwareManagerAvailableText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to No Log available..
        '''</summary>
        Public Shared ReadOnly Property NoLogAvailableText() As String
            Get
                Return ResourceManager.GetString("NoLogAvailableText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to No LogView available..
        '''</summary>
        Public Shared ReadOnly Property NoLogViewAvailableText() As String
            Get
                Return ResourceManager.GetString("NoLogViewAvailableText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to No MediaEngine available..
        '''</summary>
        Public Shared ReadOnly Property NoMediaEngineAvailableText() As String
            Get
                Return ResourceManager.GetString("NoMediaEngineAvailableText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to No Mixer Manager available..
        '''</summary>
        Public Shared ReadOnly Property NoMixerManagerAvailableText() As String
            Get
                Return ResourceManager.GetString("NoMixerManagerAvailableText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Pad view. No viewing is available..
        '''</summary>
        Public Shared ReadOnly Property NoPadViewAvailableText() As String
            Get
                Return ResourceManager.GetString("NoPadViewAvailableText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to No parameters.  Require: channelidentifier, newstate..
        '''</summary>
        Public Shared ReadOnly Property NoParametersRequireChannelidentifierNewstateText() As String
            Get
                Return ResourceManager.GetString("NoParametersRequireChannelidentifierNewstateText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to No parameters.  Require: channelidentifier.
        '''</summary>
        Public Shared ReadOnly Property NoParametersRequireChannelidentifierText() As String
            Get
                Return ResourceManager.GetString("NoParametersRequireChannelidentifierText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to No parameters.  Require: dateformat..
        '''</summary>
        Public Shared ReadOnly Property NoParametersRequireDateformatText() As String
            Get
                Return ResourceManager.GetString("NoParametersRequireDateformatText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to No parameters.  Require: devicenumber, linenumber, duration..
        '''</summary>
        Public Shared ReadOnly Property NoParametersRequireDevicenumberLinenumberDurationText() As String
            Get
                Return ResourceManager.GetString("NoParametersRequireDevicenumberLinenumberDurationText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to No parameters.  Require: devicenumber, linenumber, linestate..
        '''</summary>
        Public Shared ReadOnly Property NoParametersRequireDevicenumberLinenumberLinestateText() As String
            Get
                Return ResourceManager.GetString("NoParametersRequireDevicenumberLinenumberLinestateText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to No parameters.  Require: devicenumber, linenumber..
        '''</summary>
        Public Shared ReadOnly Property NoParametersRequireDevicenumberLinenumberText() As String
            Get
                Return ResourceManager.GetString("NoParametersRequireDevicenumberLinenumberText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to No parameters.  Require: interval, number, dateformat..
        '''</summary>
        Public Shared ReadOnly Property NoParametersRequireIntervalNumberDateformatText() As String
            Get
                Return ResourceManager.GetString("NoParametersRequireIntervalNumberDateformatText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to No parameters.  Require: messagetext..
        '''</summary>
        Public Shared ReadOnly Property NoParametersRequireMessagetextText() As String
            Get
                Return ResourceManager.GetString("NoParametersRequireMessagetextText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to No parameters.  Require: playernumber, newstate..
        '''</summary>
        Public Shared ReadOnly Property NoParametersRequirePlayernumberNewstateText() As String
            Get
                Return ResourceManager.GetString("NoParametersRequirePlayernumberNewstateText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to No parameters.  Require: playernumber..
        '''</summary>
        Public Shared ReadOnly Property NoParametersRequirePlayernumberText() As String
            Get
                Return ResourceManager.GetString("NoParametersRequirePlayernumberText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to No parameters.  Require: stationid, jsonstring..
        '''</summary>
        Public Shared ReadOnly Property NoParametersRequireStationidJsonstringText() As String
            Get
                Return ResourceManager.GetString("NoParametersRequireStationidJsonstringText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to No parameters.  Require: stationid, mediaid, itemtitle, artistname, itemtype..
        '''</summary>
        Public Shared ReadOnly Property NoParametersRequireStationidMediaidItemtitleArtistnameItemtypeText() As String
            Get
                Return ResourceManager.GetString("NoParametersRequireStationidMediaidItemtitleArtistnameItemtypeText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to No parameters.  Require: stationid, encodernumber..
        '''</summary>
        Public Shared ReadOnly Property NoParametersStationidEncodernumberText() As String
            Get
                Return ResourceManager.GetString("NoParametersStationidEncodernumberText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to No parameters.  Require: stationid, loghour, chaintype..
        '''</summary>
        Public Shared ReadOnly Property NoParametersStationIdLoghourChaintypeText() As String
            Get
                Return ResourceManager.GetString("NoParametersStationIdLoghourChaintypeText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to No parameters.  Require: stationid, loghour..
        '''</summary>
        Public Shared ReadOnly Property NoParametersStationIdLoghourText() As String
            Get
                Return ResourceManager.GetString("NoParametersStationIdLoghourText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to No parameters.  Require: stationid, startloghour, endloghour..
        '''</summary>
        Public Shared ReadOnly Property NoParametersStationIdStartLogHourEndLogHourText() As String
            Get
                Return ResourceManager.GetString("NoParametersStationIdStartLogHourEndLogHourText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to No parameters supplied to readlogdisplayitemsforhours.  Requires at least 1 parameter, the hour..
        '''</summary>
        Public Shared ReadOnly Property NoParametersSuppliedToReadlogdisplayitemsforhourswithparamsText() As String
            Get
                Return ResourceManager.GetString("NoParametersSuppliedToReadlogdisplayitemsforhourswithparamsText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to No parameters specified..
        '''</summary>
        Public Shared ReadOnly Property NoParamsSpecifiedErrorText() As String
            Get
                Return ResourceManager.GetString("NoParamsSpecifiedErrorText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to No player specified.
        '''</summary>
        Public Shared ReadOnly Property NoPlayerSpecifiedText() As String
            Get
                Return ResourceManager.GetString("NoPlayerSpecifiedText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to The station has no QAE available..
        '''</summary>
        Public Shared ReadOnly Property NoQaeAvailableText() As String
            Get
                Return ResourceManager.GetString("NoQaeAvailableText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Not supported in this edition of Myriad.
        '''</summary>
        Public Shared ReadOnly Property NotSupportedInThisEditionMyriadText() As String
            Get
                Return ResourceManager.GetString("NotSupportedInThisEditionMyriadText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Not a valid QAE itemindex&gt;available item count..
        '''</summary>
        Public Shared ReadOnly Property NotValidQaeItemindexText() As String
            Get
                Return ResourceManager.GetString("NotValidQaeItemindexText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to No verb.
        '''</summary>
        Public Shared ReadOnly Property NoVerbText() As String
            Get
                Return ResourceManager.GetString("NoVerbText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Number was not valid value. Value was: {0}.
        '''</summary>
        Public Shared ReadOnly Property NumberWasNotValidValueText() As String
            Get
                Return ResourceManager.GetString("NumberWasNotValidValueText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Parameters required.  ipaddress, encodedcommand.
        '''</summary>
        Public Shared ReadOnly Property ParametersRequiredIpaddressEncodedcommandText() As String
            Get
                Return ResourceManager.GetString("ParametersRequiredIpaddressEncodedcommandText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Parameters required.  ipaddress, ipport, encodedmessage.
        '''</summary>
        Public Shared ReadOnly Property ParametersRequiredIpaddressIpportEncodedmessageText() As String
            Get
                Return ResourceManager.GetString("ParametersRequiredIpaddressIpportEncodedmessageText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Parameters required.  Mediaid.
        '''</summary>
        Public Shared ReadOnly Property ParametersRequiredMediaIdText() As String
            Get
                Return ResourceManager.GetString("ParametersRequiredMediaIdText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Parameters required.  playerindex, previewmode, (request / force / clear)..
        '''</summary>
        Public Shared ReadOnly Property ParametersRequiredPlayerindexPreviewmodeRequestForceClearText() As String
            Get
                Return ResourceManager.GetString("ParametersRequiredPlayerindexPreviewmodeRequestForceClearText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Parameters required.  Stationid, breakdate.
        '''</summary>
        Public Shared ReadOnly Property ParametersRequiredStationIdBreakDateText() As String
            Get
                Return ResourceManager.GetString("ParametersRequiredStationIdBreakDateText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Parameters required.  stationid, datetime..
        '''</summary>
        Public Shared ReadOnly Property ParametersRequiredStationidDatetimeText() As String
            Get
                Return ResourceManager.GetString("ParametersRequiredStationidDatetimeText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Parameters required. stationid, destinationlocationid.
        '''</summary>
        Public Shared ReadOnly Property ParametersRequiredStationidDestinationlocationidText() As String
            Get
                Return ResourceManager.GetString("ParametersRequiredStationidDestinationlocationidText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Parameters required.  stationid, ending.
        '''</summary>
        Public Shared ReadOnly Property ParametersRequiredStationidEndingText() As String
            Get
                Return ResourceManager.GetString("ParametersRequiredStationidEndingText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Parameters required. stationid, fadedurationmsec..
        '''</summary>
        Public Shared ReadOnly Property ParametersRequiredStationidFadedurationmsecText() As String
            Get
                Return ResourceManager.GetString("ParametersRequiredStationidFadedurationmsecText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Parameters required.  stationid, fadeduration..
        '''</summary>
        Public Shared ReadOnly Property ParametersRequiredStationidFadedurationText() As String
            Get
                Return ResourceManager.GetString("ParametersRequiredStationidFadedurationText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Parameters required.  stationid, groupId.
        '''</summary>
        Public Shared ReadOnly Property ParametersRequiredStationIdGroupIdText() As String
            Get
                Return ResourceManager.GetString("ParametersRequiredStationIdGroupIdText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Parameters required.  stationid, hookmode. (Valid values are Next, Later).
        '''</summary>
        Public Shared ReadOnly Property ParametersRequiredStationidHookmodeText() As String
            Get
                Return ResourceManager.GetString("ParametersRequiredStationidHookmodeText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Parameters required.  stationid, isducked, duckedtopercentage.
        '''</summary>
        Public Shared ReadOnly Property ParametersRequiredStationidIsduckedDuckedtopercentageText() As String
            Get
                Return ResourceManager.GetString("ParametersRequiredStationidIsduckedDuckedtopercentageText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Parameters required.  stationid, itemindex, ending..
        '''</summary>
        Public Shared ReadOnly Property ParametersRequiredStationidItemindexEndingText() As String
            Get
                Return ResourceManager.GetString("ParametersRequiredStationidItemindexEndingText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Parameters required.  stationid, itemindex.
        '''</summary>
        Public Shared ReadOnly Property ParametersRequiredStationidItemindexText() As String
            Get
                Return ResourceManager.GetString("ParametersRequiredStationidItemindexText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Parameters required.  stationid, loopmode.
        '''</summary>
        Public Shared ReadOnly Property ParametersRequiredStationidLoopmodeText() As String
            Get
                Return ResourceManager.GetString("ParametersRequiredStationidLoopmodeText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Parameters required.  stationid, mediaid, itemnumber..
        '''</summary>
        Public Shared ReadOnly Property ParametersRequiredStationidMediaIdItemNumberText() As String
            Get
                Return ResourceManager.GetString("ParametersRequiredStationidMediaIdItemNumberText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Parameters required.  stationid, mediaid, notetype, notetext.
        '''</summary>
        Public Shared ReadOnly Property ParametersRequiredStationidMediaidNotetypeNotetextText() As String
            Get
                Return ResourceManager.GetString("ParametersRequiredStationidMediaidNotetypeNotetextText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Parameters required.  stationid, mediaid, notetype. (Valid values are Ddf, Ilm, Playjam).
        '''</summary>
        Public Shared ReadOnly Property ParametersRequiredStationidMediaidNotetypeText() As String
            Get
                Return ResourceManager.GetString("ParametersRequiredStationidMediaidNotetypeText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Parameters required.  stationid, playerindex, mediaid.
        '''</summary>
        Public Shared ReadOnly Property ParametersRequiredStationIdPlayerIndexMediaIdText() As String
            Get
                Return ResourceManager.GetString("ParametersRequiredStationIdPlayerIndexMediaIdText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Parameters required.  stationid, playerindex, previewmode, (request / force / clear)..
        '''</summary>
        Public Shared ReadOnly Property ParametersRequiredStationidPlayerindexPreviewmodeRequestForceClearText() As String
            Get
                Return ResourceManager.GetString("ParametersRequiredStationidPlayerindexPreviewmodeRequestForceClearText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Parameters required.  stationid, playerindex, volumepercentage..
        '''</summary>
        Public Shared ReadOnly Property ParametersRequiredStationidPlayerindexVolumepercentageText() As String
            Get
                Return ResourceManager.GetString("ParametersRequiredStationidPlayerindexVolumepercentageText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Parameters required.  stationid, recorderindex, itemtitle, artistname..
        '''</summary>
        Public Shared ReadOnly Property ParametersRequiredStationidRecorderindexItemtitleArtistnameText() As String
            Get
                Return ResourceManager.GetString("ParametersRequiredStationidRecorderindexItemtitleArtistnameText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Parameters required.  stationid, recorderindex, mediaid, startmode..
        '''</summary>
        Public Shared ReadOnly Property ParametersRequiredStationidRecorderindexMediaidStartmodeText() As String
            Get
                Return ResourceManager.GetString("ParametersRequiredStationidRecorderindexMediaidStartmodeText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Parameters required.  stationid, recorderindex..
        '''</summary>
        Public Shared ReadOnly Property ParametersRequiredStationidRecorderindexText() As String
            Get
                Return ResourceManager.GetString("ParametersRequiredStationidRecorderindexText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Parameters required.  stationid, scriptmediaid..
        '''</summary>
        Public Shared ReadOnly Property ParametersRequiredStationidScriptMediaidText() As String
            Get
                Return ResourceManager.GetString("ParametersRequiredStationidScriptMediaidText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Parameters required.  stationid, script..
        '''</summary>
        Public Shared ReadOnly Property ParametersRequiredStationidScriptText() As String
            Get
                Return ResourceManager.GetString("ParametersRequiredStationidScriptText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Parameters required.  stationid, sourcemediaid, destmediaid.
        '''</summary>
        Public Shared ReadOnly Property ParametersRequiredStationidSourcemediaidDestmediaidText() As String
            Get
                Return ResourceManager.GetString("ParametersRequiredStationidSourcemediaidDestmediaidText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Parameters required.  Stationid..
        '''</summary>
        Public Shared ReadOnly Property ParametersRequiredStationIdText() As String
            Get
                Return ResourceManager.GetString("ParametersRequiredStationIdText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Parameters required.  url, filename, username, password(optional).
        '''</summary>
        Public Shared ReadOnly Property ParametersRequiredUrlFilenameUsernameOptionalPasswordOptionalText() As String
            Get
                Return ResourceManager.GetString("ParametersRequiredUrlFilenameUsernameOptionalPasswordOptionalText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Parameters required.  Url..
        '''</summary>
        Public Shared ReadOnly Property ParametersRequiredUrlText() As String
            Get
                Return ResourceManager.GetString("ParametersRequiredUrlText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Params required.  stationid, playerindex, mediaid, fadedurmsec..
        '''</summary>
        Public Shared ReadOnly Property ParamsRequiredStationIdPlayerIndexMediaIdFadeDurMsecText() As String
            Get
                Return ResourceManager.GetString("ParamsRequiredStationIdPlayerIndexMediaIdFadeDurMsecText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Params required.  stationid, playerindex, mediaid, fadedurmsec, volpercent.
        '''</summary>
        Public Shared ReadOnly Property ParamsRequiredStationIdPlayerIndexMediaIdFadeDurMsecVolPercText() As String
            Get
                Return ResourceManager.GetString("ParamsRequiredStationIdPlayerIndexMediaIdFadeDurMsecVolPercText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Params was not supplied..
        '''</summary>
        Public Shared ReadOnly Property ParamsWereNotSuppliedText() As String
            Get
                Return ResourceManager.GetString("ParamsWereNotSuppliedText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Player command of type mediaItem could not be started by associated controller or command ended up null.
        '''</summary>
        Public Shared ReadOnly Property PlayerCommandTypeMediaItemCouldNotBeStartedText() As String
            Get
                Return ResourceManager.GetString("PlayerCommandTypeMediaItemCouldNotBeStartedText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Player completed loop..
        '''</summary>
        Public Shared ReadOnly Property PlayerCompletedLoopText() As String
            Get
                Return ResourceManager.GetString("PlayerCompletedLoopText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Player could not understand volume percentage to set.
        '''</summary>
        Public Shared ReadOnly Property PlayerCouldNotUnderstandVolumePercentageText() As String
            Get
                Return ResourceManager.GetString("PlayerCouldNotUnderstandVolumePercentageText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Player is empty.
        '''</summary>
        Public Shared ReadOnly Property PlayerEmptyText() As String
            Get
                Return ResourceManager.GetString("PlayerEmptyText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Player. Failed to close item: {0}.
        '''</summary>
        Public Shared ReadOnly Property PlayerFailedToCloseItemColonText() As String
            Get
                Return ResourceManager.GetString("PlayerFailedToCloseItemColonText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Player. Failed to close. {0}.
        '''</summary>
        Public Shared ReadOnly Property PlayerFailedToCloseText() As String
            Get
                Return ResourceManager.GetString("PlayerFailedToCloseText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Player. Failed to Cue Item: {0}.
        '''</summary>
        Public Shared ReadOnly Property PlayerFailedToCueItemColonText() As String
            Get
                Return ResourceManager.GetString("PlayerFailedToCueItemColonText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Player. Failed to Fade Out Item: {0}.
        '''</summary>
        Public Shared ReadOnly Property PlayerFailedToFadeOutItemColonText() As String
            Get
                Return ResourceManager.GetString("PlayerFailedToFadeOutItemColonText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Player failed to fade. {0}.
        '''</summary>
        Public Shared ReadOnly Property PlayerFailedToFadeoutText() As String
            Get
                Return ResourceManager.GetString("PlayerFailedToFadeoutText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Player. Failed to fade to Item: {0}.
        '''</summary>
        Public Shared ReadOnly Property PlayerFailedToFadetoitemColonText() As String
            Get
                Return ResourceManager.GetString("PlayerFailedToFadetoitemColonText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Player. Failed to fade to. {0}.
        '''</summary>
        Public Shared ReadOnly Property PlayerFailedToFadeToText() As String
            Get
                Return ResourceManager.GetString("PlayerFailedToFadeToText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Player. Failed to pause item: {0}.
        '''</summary>
        Public Shared ReadOnly Property PlayerFailedToPauseItemColonText() As String
            Get
                Return ResourceManager.GetString("PlayerFailedToPauseItemColonText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Player. Failed to pause. {0}.
        '''</summary>
        Public Shared ReadOnly Property PlayerFailedToPauseText() As String
            Get
                Return ResourceManager.GetString("PlayerFailedToPauseText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Player. Failed to play item: {0}.
        '''</summary>
        Public Shared ReadOnly Property PlayerFailedToPlayitemColonText() As String
            Get
                Return ResourceManager.GetString("PlayerFailedToPlayitemColonText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Player. Failed to play. Item was Pause Item: {0}.
        '''</summary>
        Public Shared ReadOnly Property PlayerFailedToPlayPauseItemColonText() As String
            Get
                Return ResourceManager.GetString("PlayerFailedToPlayPauseItemColonText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Player. Failed to play. Item was Pause. {0}.
        '''</summary>
        Public Shared ReadOnly Property PlayerFailedToPlayPauseText() As String
            Get
                Return ResourceManager.GetString("PlayerFailedToPlayPauseText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Player. Failed to play. {0}.
        '''</summary>
        Public Shared ReadOnly Property PlayerFailedToPlayText() As String
            Get
                Return ResourceManager.GetString("PlayerFailedToPlayText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Player. Failed to re-cue. {0}.
        '''</summary>
        Public Shared ReadOnly Property PlayerFailedToRecueText() As String
            Get
                Return ResourceManager.GetString("PlayerFailedToRecueText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Player. Invalid command for Command Type MediaItems: {0}.
        '''</summary>
        Public Shared ReadOnly Property PlayerInvalidCommandForCommandTypeMediaItemsColonText() As String
            Get
                Return ResourceManager.GetString("PlayerInvalidCommandForCommandTypeMediaItemsColonText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Player. Invalid player index: {0}.
        '''</summary>
        Public Shared ReadOnly Property PlayerInvalidPlayerIndexColonText() As String
            Get
                Return ResourceManager.GetString("PlayerInvalidPlayerIndexColonText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Player. No available players..
        '''</summary>
        Public Shared ReadOnly Property PlayerNoAvailablePlayersText() As String
            Get
                Return ResourceManager.GetString("PlayerNoAvailablePlayersText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Player. No work to do. Not in player..
        '''</summary>
        Public Shared ReadOnly Property PlayerNoWorkToDoNotInPlayerText() As String
            Get
                Return ResourceManager.GetString("PlayerNoWorkToDoNotInPlayerText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Parameters required.  Stationid, playerindex..
        '''</summary>
        Public Shared ReadOnly Property PlayerParametersRequiredStationidPlayerindexText() As String
            Get
                Return ResourceManager.GetString("PlayerParametersRequiredStationidPlayerindexText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Params required.  stationid, playerindex, mediaid, fadedurmsec, volpercent.
        '''</summary>
        Public Shared ReadOnly Property PlayerParamsRequiredStationIdPlayerIndexFadeDurMsecVolPercText() As String
            Get
                Return ResourceManager.GetString("PlayerParamsRequiredStationIdPlayerIndexFadeDurMsecVolPercText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Player, volumepercentage must be 0 to 100.
        '''</summary>
        Public Shared ReadOnly Property PlayerVolumepercentageMustBe0To100Text() As String
            Get
                Return ResourceManager.GetString("PlayerVolumepercentageMustBe0To100Text", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to QAE currently empty.
        '''</summary>
        Public Shared ReadOnly Property QaeCurrentlyEmptyText() As String
            Get
                Return ResourceManager.GetString("QaeCurrentlyEmptyText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Destination location is not configured for smart transfer.
        '''</summary>
        Public Shared ReadOnly Property QaeDestinationLocationNotConfiguredForSmartTransferText() As String
            Get
                Return ResourceManager.GetString("QaeDestinationLocationNotConfiguredForSmartTransferText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Destination location is not found.
        '''</summary>
        Public Shared ReadOnly Property QaeDestinationLocationNotFoundText() As String
            Get
                Return ResourceManager.GetString("QaeDestinationLocationNotFoundText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to QAE does not have OnAir control.
        '''</summary>
        Public Shared ReadOnly Property QaeDoesNotHaveOnAirControlText() As String
            Get
                Return ResourceManager.GetString("QaeDoesNotHaveOnAirControlText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Qae. Invalid chain.  Valid values are: &quot;Auto&quot;, &quot;Stop&quot;, &quot;UpNext&quot;..
        '''</summary>
        Public Shared ReadOnly Property QaeInvalidChainValidValuesAreColonText() As String
            Get
                Return ResourceManager.GetString("QaeInvalidChainValidValuesAreColonText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Qae. Invalid QAE mode.  Valid values are: &quot;Automatic&quot;, &quot;SemiAutomatic&quot;, or &quot;Manual&quot;..
        '''</summary>
        Public Shared ReadOnly Property QaeInvalidQaeModeValidValuesAreColonText() As String
            Get
                Return ResourceManager.GetString("QaeInvalidQaeModeValidValuesAreColonText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Qae. Item chain type cannot be changed..
        '''</summary>
        Public Shared ReadOnly Property QaeItemChainTypeCannotBeChangedText() As String
            Get
                Return ResourceManager.GetString("QaeItemChainTypeCannotBeChangedText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Qae. Item not dumpable..
        '''</summary>
        Public Shared ReadOnly Property QaeItemNotDumpableText() As String
            Get
                Return ResourceManager.GetString("QaeItemNotDumpableText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Qae. Item not toggleable..
        '''</summary>
        Public Shared ReadOnly Property QaeItemNotToggleableText() As String
            Get
                Return ResourceManager.GetString("QaeItemNotToggleableText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Qae. Log playback not running.
        '''</summary>
        Public Shared ReadOnly Property QaeLogPlaybackNotRunningText() As String
            Get
                Return ResourceManager.GetString("QaeLogPlaybackNotRunningText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to QAE does not have a current item..
        '''</summary>
        Public Shared ReadOnly Property QaeNoCurrentItemText() As String
            Get
                Return ResourceManager.GetString("QaeNoCurrentItemText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to QAE does not have a later item..
        '''</summary>
        Public Shared ReadOnly Property QaeNoLaterItemText() As String
            Get
                Return ResourceManager.GetString("QaeNoLaterItemText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Qae. No next item to fade to or play.
        '''</summary>
        Public Shared ReadOnly Property QaeNoNextItemText() As String
            Get
                Return ResourceManager.GetString("QaeNoNextItemText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to QAE not running.
        '''</summary>
        Public Shared ReadOnly Property QaeNotRunningText() As String
            Get
                Return ResourceManager.GetString("QaeNotRunningText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Not a valid fade duration.  Must be greater than zero..
        '''</summary>
        Public Shared ReadOnly Property QaeNotValidFadeDurationMustBeGreaterThanZeroText() As String
            Get
                Return ResourceManager.GetString("QaeNotValidFadeDurationMustBeGreaterThanZeroText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Recorder failed to start recording..
        '''</summary>
        Public Shared ReadOnly Property RecorderFailedToRecordText() As String
            Get
                Return ResourceManager.GetString("RecorderFailedToRecordText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Invalid RecorderIndex: {0}.
        '''</summary>
        Public Shared ReadOnly Property RecorderInvalidRecorderindexColonText() As String
            Get
                Return ResourceManager.GetString("RecorderInvalidRecorderindexColonText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Invalid StartMode.  Valid values are &quot;IdentifierNotHealth&quot; etc..
        '''</summary>
        Public Shared ReadOnly Property RecorderInvalidStartModeValidValuesColonText() As String
            Get
                Return ResourceManager.GetString("RecorderInvalidStartModeValidValuesColonText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Recorder no available recorders.
        '''</summary>
        Public Shared ReadOnly Property RecorderNoAvailableRecordersText() As String
            Get
                Return ResourceManager.GetString("RecorderNoAvailableRecordersText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Recorder not recording.
        '''</summary>
        Public Shared ReadOnly Property RecorderNotRecordingText() As String
            Get
                Return ResourceManager.GetString("RecorderNotRecordingText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Remote. Failed send message to {0}:{1}.
        '''</summary>
        Public Shared ReadOnly Property RemoteFailedSendMessageTo01Text() As String
            Get
                Return ResourceManager.GetString("RemoteFailedSendMessageTo01Text", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Remote. Ip address was not specified..
        '''</summary>
        Public Shared ReadOnly Property RemoteIpAddressWasNotSpecifiedText() As String
            Get
                Return ResourceManager.GetString("RemoteIpAddressWasNotSpecifiedText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Remote. Ip port invalid..
        '''</summary>
        Public Shared ReadOnly Property RemoteIpPortInvalidText() As String
            Get
                Return ResourceManager.GetString("RemoteIpPortInvalidText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Remote. Requested url: {0}.
        '''</summary>
        Public Shared ReadOnly Property RemoteRequestedUrl0Text() As String
            Get
                Return ResourceManager.GetString("RemoteRequestedUrl0Text", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Remote. Sent message to {0}:{1} to {2}.
        '''</summary>
        Public Shared ReadOnly Property RemoteSentMessage0To12Text() As String
            Get
                Return ResourceManager.GetString("RemoteSentMessage0To12Text", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Remote. Sent message to {0}:{1}.
        '''</summary>
        Public Shared ReadOnly Property RemoteSentMessageTo01Text() As String
            Get
                Return ResourceManager.GetString("RemoteSentMessageTo01Text", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Remote. Url was not specified..
        '''</summary>
        Public Shared ReadOnly Property RemoteUrlWasNotSpecifiedText() As String
            Get
                Return ResourceManager.GetString("RemoteUrlWasNotSpecifiedText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to No segue editors are available..
        '''</summary>
        Public Shared ReadOnly Property SegueEditorNoneAvailableText() As String
            Get
                Return ResourceManager.GetString("SegueEditorNoneAvailableText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to An error occurred while sending the script to GPT to be rewritten.
        '''</summary>
        Public Shared ReadOnly Property SendingScriptToGptToBeRewrittenErrorText() As String
            Get
                Return ResourceManager.GetString("SendingScriptToGptToBeRewrittenErrorText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Split. DateTime not valid..
        '''</summary>
        Public Shared ReadOnly Property SplitDateTimeNotValidText() As String
            Get
                Return ResourceManager.GetString("SplitDateTimeNotValidText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Split. Does not have control of Myriad Network..
        '''</summary>
        Public Shared ReadOnly Property SplitDoesNotHaveControlMyriadNetworkText() As String
            Get
                Return ResourceManager.GetString("SplitDoesNotHaveControlMyriadNetworkText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to There is no current valid advert break to split to..
        '''</summary>
        Public Shared ReadOnly Property SplitNoCurrentValidAdvertBreakText() As String
            Get
                Return ResourceManager.GetString("SplitNoCurrentValidAdvertBreakText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Split. Not compatible with Network SE..
        '''</summary>
        Public Shared ReadOnly Property SplitNotCompatibleWithNetworkSeText() As String
            Get
                Return ResourceManager.GetString("SplitNotCompatibleWithNetworkSeText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Split. Requires stationid, breakdate, datetime..
        '''</summary>
        Public Shared ReadOnly Property SplitParametersRequiredStationIdBreakDatetimeText() As String
            Get
                Return ResourceManager.GetString("SplitParametersRequiredStationIdBreakDatetimeText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Split. Station does not have NetworkController..
        '''</summary>
        Public Shared ReadOnly Property SplitStationDoesNotHaveNetworkControllerText() As String
            Get
                Return ResourceManager.GetString("SplitStationDoesNotHaveNetworkControllerText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Station already open..
        '''</summary>
        Public Shared ReadOnly Property StationAlreadyOpenText() As String
            Get
                Return ResourceManager.GetString("StationAlreadyOpenText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Station cannot be found..
        '''</summary>
        Public Shared ReadOnly Property StationCannotBeFoundText() As String
            Get
                Return ResourceManager.GetString("StationCannotBeFoundText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Station cannot open/close stations in multi-station mode..
        '''</summary>
        Public Shared ReadOnly Property StationCannotOpenCloseStationsInMultiStationModeText() As String
            Get
                Return ResourceManager.GetString("StationCannotOpenCloseStationsInMultiStationModeText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Station cannot return StationId in multi-station mode..
        '''</summary>
        Public Shared ReadOnly Property StationCannotReturnStationIdInMultiStationModeText() As String
            Get
                Return ResourceManager.GetString("StationCannotReturnStationIdInMultiStationModeText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Station does not have MediaEngine..
        '''</summary>
        Public Shared ReadOnly Property StationDoesNotHaveMediaEngineText() As String
            Get
                Return ResourceManager.GetString("StationDoesNotHaveMediaEngineText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Station does not have a OnAirController enabled..
        '''</summary>
        Public Shared ReadOnly Property StationDoesNotHaveOnairControllerText() As String
            Get
                Return ResourceManager.GetString("StationDoesNotHaveOnairControllerText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to StationId not valid or station not open..
        '''</summary>
        Public Shared ReadOnly Property StationIdNotValidOrStationNotOpenText() As String
            Get
                Return ResourceManager.GetString("StationIdNotValidOrStationNotOpenText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Station. Invalid StationId..
        '''</summary>
        Public Shared ReadOnly Property StationInvalidStationIdText() As String
            Get
                Return ResourceManager.GetString("StationInvalidStationIdText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Station. Invalid stationid.  Valid values are: StationString, StationInt, Current..
        '''</summary>
        Public Shared ReadOnly Property StationInvalidStationIdValidValuesColonText() As String
            Get
                Return ResourceManager.GetString("StationInvalidStationIdValidValuesColonText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Station is already open.  Maximum number of stations are already open..
        '''</summary>
        Public Shared ReadOnly Property StationMaximumNumberStationsAreAlreadyOpenText() As String
            Get
                Return ResourceManager.GetString("StationMaximumNumberStationsAreAlreadyOpenText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Station no station open.
        '''</summary>
        Public Shared ReadOnly Property StationNoStationOpenText() As String
            Get
                Return ResourceManager.GetString("StationNoStationOpenText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Station nothing to do, no station open..
        '''</summary>
        Public Shared ReadOnly Property StationNothingToDoNoStationOpenText() As String
            Get
                Return ResourceManager.GetString("StationNothingToDoNoStationOpenText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Station does not have a OnAirController..
        '''</summary>
        Public Shared ReadOnly Property StationNotOnAirControllerText() As String
            Get
                Return ResourceManager.GetString("StationNotOnAirControllerText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to System. Invalid login name..
        '''</summary>
        Public Shared ReadOnly Property SystemInvalidLoginNameText() As String
            Get
                Return ResourceManager.GetString("SystemInvalidLoginNameText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to System. Requires: loginname..
        '''</summary>
        Public Shared ReadOnly Property SystemParametersRequiredLoginNameText() As String
            Get
                Return ResourceManager.GetString("SystemParametersRequiredLoginNameText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Task has no parameter string..
        '''</summary>
        Public Shared ReadOnly Property TaskHasNoParamsStringText() As String
            Get
                Return ResourceManager.GetString("TaskHasNoParamsStringText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to This command is not supported in MyriadCloud.
        '''</summary>
        Public Shared ReadOnly Property ThisCommandNotSupportedInMyriadCloudText() As String
            Get
                Return ResourceManager.GetString("ThisCommandNotSupportedInMyriadCloudText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Unknown command..
        '''</summary>
        Public Shared ReadOnly Property UnknownCommandText() As String
            Get
                Return ResourceManager.GetString("UnknownCommandText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Unknown command verb: {0}.
        '''</summary>
        Public Shared ReadOnly Property UnknownCommandVerbColon0Text() As String
            Get
                Return ResourceManager.GetString("UnknownCommandVerbColon0Text", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Unknown LogItem command: {0}.
        '''</summary>
        Public Shared ReadOnly Property UnknownLogItemCommandColon0Text() As String
            Get
                Return ResourceManager.GetString("UnknownLogItemCommandColon0Text", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Unknown LogView command: {0}.
        '''</summary>
        Public Shared ReadOnly Property UnknownLogViewCommandColon0Text() As String
            Get
                Return ResourceManager.GetString("UnknownLogViewCommandColon0Text", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Value commands are CASE SENSITIVE..
        '''</summary>
        Public Shared ReadOnly Property ValueCommandsCaseSensitiveErrorText() As String
            Get
                Return ResourceManager.GetString("ValueCommandsCaseSensitiveErrorText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Waited for {0} seconds. Actual wait was {1}ms.
        '''</summary>
        Public Shared ReadOnly Property WaitedFor0SecondsActualWaitWas1MsText() As String
            Get
                Return ResourceManager.GetString("WaitedFor0SecondsActualWaitWas1MsText", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
