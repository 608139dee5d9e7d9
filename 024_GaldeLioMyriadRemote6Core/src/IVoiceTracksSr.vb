' Declares the voice track and AI voice link calls a remote client makes for a station. These
' cover listing split stations and placeholders, choosing voices and models, and managing
' replacement words, phrases, templates and system prompts. They also cover producing a link's
' script and then its media. Calls that rework a log item return result classes that carry the
' LogItem back together with its AiVoiceLinkItem. Some calls return a Task and must be awaited.
Imports System.Threading.Tasks
Imports GaldeLio.Common6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadPlayoutCore6
Imports GaldeLio.MyriadPublicData.Core.Contribution
Public Interface IVoiceTracksSr
	Function ReadMultiStationVtEnabledSplitStations(externalReference As String) As Task(Of ObjectResult(Of List(Of StationInfo)))
	''' <summary>
	''' Takes the VT log item, the item it goes before and the split station. It returns the log's
	''' own ReadOrCreateVtPlaceholderResult rather than a generic result.
	''' </summary>
	Function ReadOrCreateVtPlaceholderSplitStationItems(stationId As Integer, vtLogItem As LogItem, insertBeforeLogItem As LogItem, splitStationId As Integer) As MyriadLog.ReadOrCreateVtPlaceholderResult
	Function GetAvailableVoices(stationId As Integer, settings As StationSettings.AiVoiceLinkSettingsClass, forceRefresh As Boolean) As Task(Of ObjectResult(Of List(Of VoicesByLocale)))
	Function GetAvailableVoiceModels(stationId As Integer, settings As StationSettings.AiVoiceLinkSettingsClass, forceRefresh As Boolean) As Task(Of ObjectResult(Of List(Of VoiceModel)))
	Function GetDefaultVoiceSettings(stationId As Integer, settings As StationSettings.AiVoiceLinkSettingsClass, voiceReference As String) As Task(Of StringResult)
	Function ImportGoogleVoiceCredentialsFromStagingArea(stationId As Integer, filename As String) As Task(Of BooleanResult)
	Function GetAvailableAiVoiceLinkTags() As ObjectResult(Of MyriadLog.AvailableAiVoiceLinkTags)
	Function ReadExternalAiVoiceLinkTags(provider As ExternalAiVoiceLinkProviderEnum) As Task(Of ObjectResult(Of Dictionary(Of String, String)))
	Function ReadAiVoiceReplacementWordsDictionary(stationId As Integer) As MyriadLog.AiVoiceReplacementWordsDictionaryResult
	Function WriteAiVoiceReplacementWordsDictionary(stationId As Integer, dictionary As List(Of AiVoiceReplacementWordPair)) As BooleanResult
	Function ReadAiVoiceTemplates(stationId As Integer) As Task(Of ObjectResult(Of List(Of AiVoiceLinkTemplateInformation)))
	Function ReadAiVoiceLinkPhraseCollection(stationId As Integer) As ObjectResult(Of AiVoiceLinkPhrasesCollection)
	Function WriteAiVoiceLinkPhraseCollection(stationId As Integer, item As AiVoiceLinkPhrasesCollection) As BooleanResult
	Function ReadAvailableAiSystemPromptsFromMpd(cultureCode As String) As Task(Of ObjectResult(Of List(Of MPDSystemPrompt)))
	Function WriteAiSystemPrompt(stationId As Integer, systemPrompt As MPDSystemPrompt) As BooleanResult
	Function GenerateAiVoiceLinkScript(stationId As Integer, logItem As LogItem, item As AiVoiceLinkItem, useExistingScript As Boolean, populatePlaceholders As Boolean, reason As MyriadLog.GenerateAiVoiceLinkScriptReason) As Task(Of GenerateAiVoiceLinkScriptResult)
	''' <summary>
	''' Takes a ProgressClass so progress can be reported while the Task runs.
	''' </summary>
	Function GenerateAiVoiceLinkMedia(stationId As Integer, logItem As LogItem, item As AiVoiceLinkItem, progress As ProgressClass) As Task(Of ObjectResult(Of MediaItem))
	''' <summary>
	''' Together with UpdateLogItemFromAiVoiceLink, this converts between a log item and its AI
	''' voice link: one reads the link out, and the other writes a link back and returns the log
	''' item.
	''' </summary>
	Function GetAiVoiceLinkFromLogItem(logItem As LogItem) As ObjectResult(Of AiVoiceLinkItem)
	Function UpdateLogItemFromAiVoiceLink(logItem As LogItem, aiItem As AiVoiceLinkItem) As ObjectResult(Of LogItem)
	Function AutoPlaceAiVoiceLink(stationId As Integer, logItem As LogItem, item As AiVoiceLinkItem, relatedItems As List(Of LogItem)) As Task(Of AutoPlaceAiVoiceLinkResult)

''' <summary>
''' Result of GenerateAiVoiceLinkScript. Its three constructors build an empty result, a result from
''' another ResultBase handed to the base constructor, or a result from an exception.
''' </summary>
Class GenerateAiVoiceLinkScriptResult
	Inherits ResultBase

	Public Sub New()
	End Sub

	Public Sub New(fromResult As ResultBase)
		MyBase.New(fromResult)
	End Sub

	Public Sub New(ex As Exception)
		MyBase.New(ex)
	End Sub
	Public Property LogItem As LogItem
	Public Property AiVoiceLinkItem As AiVoiceLinkItem
End Class

''' <summary>
''' Result of AutoPlaceAiVoiceLink. It uses the same three constructors as
''' GenerateAiVoiceLinkScriptResult and adds RelatedItems, which mirrors the call's relatedItems
''' argument.
''' </summary>
Class AutoPlaceAiVoiceLinkResult
	Inherits ResultBase

	Public Sub New()
	End Sub

	Public Sub New(fromResult As ResultBase)
		MyBase.New(fromResult)
	End Sub

	Public Sub New(ex As Exception)
		MyBase.New(ex)
	End Sub
	Public Property LogItem As LogItem
	Public Property AiVoiceLinkItem As AiVoiceLinkItem
	Public Property RelatedItems As List(Of LogItem)
End Class
End Interface
