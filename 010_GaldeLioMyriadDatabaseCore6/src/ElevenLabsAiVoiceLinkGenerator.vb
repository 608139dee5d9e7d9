' Generates AI voice links through the ElevenLabs service. It lists the available voices and
' models, and it turns a voice link item's script sections into SSML. It picks one voice, one
' model and one set of voice settings, then asks the service to render speech into a file in the
' temp folder. A Shared cache of per-voice settings and a Shared default-settings object are used
' by every instance, so settings fetched for a voice are fetched at most once per process unless a
' lookup fails. Rendering works in a fixed order: build the SSML, resolve the voice and settings
' fallbacks, start optional progress, and only then call the service.
Imports ElevenLabs.Voices
Imports GaldeLio.Common6
Imports GaldeLio.Common6.UI
Imports GaldeLio.Multimedia6
Imports ElevenLabs
Imports System.IO
Imports GaldeLio.MyriadMediaEngineCore6.MediaEngineCoreMethods
Imports GaldeLio.MyriadDatabaseCore6.AiVoiceLinks
Imports Newtonsoft.Json
Imports ElevenLabs.Models
Imports ElevenLabs.History
Imports System.Threading
Imports System.Net.Http
Imports GaldeLio.MyriadDatabaseCore6.AiVoiceLinks.ElevenLabs
Imports System.Xml.Linq

''' <summary>
''' A <see cref="AiVoiceLinkGeneratorBase"/> which uses ElevenLabs to generate voice links using AI-generated voices
''' </summary>
''' <remarks></remarks>
Public Class ElevenLabsAiVoiceLinkGenerator
    Inherits AiVoiceLinkGeneratorBase

    ''' <summary>
    ''' Station settings that supply the API key, the default voice reference, the preferred model
    ''' id and the fallback voice settings as JSON.
    ''' </summary>
    Private ReadOnly _AiVoiceSettings As StationSettings.AiVoiceLinkSettingsClass

    ''' <summary>
    ''' Built once in the constructor from the station's API key and used by every instance call;
    ''' the Shared settings lookup builds its own client because it has no instance.
    ''' </summary>
    Private ReadOnly _Client As ElevenLabsClient

    ''' <summary>
    ''' Keyed by voice reference and shared by all instances; entries pass through
    ''' CloneObject.CloneEx both when stored and when handed out.
    ''' </summary>
    Private Shared ReadOnly VoiceSettingsCache As New Concurrent.ConcurrentDictionary(Of String, ElevenLabsVoiceSettings)

    Private _CacheFileTitle As String = "ElevenLabsVoices"

    ''' <summary>
    ''' Passed to the base class through this override; this class never changes the value.
    ''' </summary>
    Protected Overrides ReadOnly Property CacheFileTitle As String
        Get
            Return _CacheFileTitle
        End Get
    End Property
    Public Sub New(avSettings As StationSettings.AiVoiceLinkSettingsClass, fileLocations As SharedSettings.FileLocationsClass)
        MyBase.New(fileLocations)
        _AiVoiceSettings = avSettings
        _Client = New ElevenLabsClient(avSettings.ElevenLabsApiKey)
    End Sub
    Public Overrides Function GetDefaultVoice(allVoices As List(Of VoicesByLocale)) As FullVoiceInformation
        ' If the station settings are Nothing, a Nothing reference is passed on to the base
        ' lookup.
        Return GetVoiceInfoByReference(_AiVoiceSettings?.ElevenLabsVoiceReference, allVoices)
    End Function

    Public Overrides Function GetDefaultVoiceReference() As String
        Return _AiVoiceSettings?.ElevenLabsVoiceReference
    End Function


    Private _SupportsVoiceModels As Boolean = True
    ''' <summary>
    ''' Returns True in this class because nothing here ever changes the backing field.
    ''' </summary>
    Public Overrides ReadOnly Property SupportsVoiceModels As Boolean
        Get
            Return _SupportsVoiceModels
        End Get
    End Property

    ''' <summary>
    ''' Returns Nothing instead of an ObjectResult when the service reports no models, so callers
    ''' must handle a null result as well as a failed one.
    ''' </summary>
    Protected Overrides Async Function DoGetAvailableVoiceModelsWorkAsync() As Task(Of ObjectResult(Of List(Of VoiceModel)))
        Try
            Dim models = Await _Client.ModelsEndpoint.GetModelsAsync
            If models Is Nothing OrElse models.Count = 0 Then
                Return Nothing
            End If
            Dim allModels As New List(Of VoiceModel)

            For Each item In models
                ' Each model returned by the service is wrapped in one VoiceModel, in the order
                ' the service returns them.
                Dim mdl As New VoiceModel(item)
                allModels.Add(mdl)
            Next

            Return New ObjectResult(Of List(Of VoiceModel))(allModels)
        Catch ex As Exception
            Dim msg = BRDebug.ReportError("reading the list of available voice models from ElevenLabs", ex, True, False)
            Return New ObjectResult(Of List(Of VoiceModel))(msg, ex)
        End Try
    End Function

    ''' <summary>
    ''' Generates the voice link via ElevenLabs and renders it to a .wav file, performing the necessary progress
    ''' and cancellation logic in the process.
    ''' </summary>
    ''' <param name="database"></param>
    ''' <param name="stationId"></param>
    ''' <param name="item"></param>
    ''' <param name="audioFormat"></param>
    ''' <param name="progress"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Async Function RenderAiVoiceLinkAsync(database As MyriadDatabase, stationId As Integer, item As AiVoiceLinkItem, audioFormat As AudioFormat, progress As ProgressItem) As Task(Of RenderResult)

#Disable Warning BC42105 ' 'Function' doesn't return a value on all code paths
#Disable Warning BC42105 ' Function 'ProgressTask' doesn't return a value on all code paths.

        'voice:

        Dim activeVoiceName As String = ""

        Dim voiceSettings As ElevenLabsVoiceSettings = Nothing

        ' Result stays False unless a file name comes back from the service at the end of the
        ' method.
        Dim voiceLinkResult As New GaldeLio.MyriadDatabaseCore6.AiVoiceLinkGeneratorBase.RenderResult
        'get the output from formatting the script
        Dim ssml = <speak xmlns="http://www.w3.org/2001/10/synthesis" xmlns:mstts="http://www.w3.org/2001/mstts" xmlns:emo="http://www.w3.org/2009/10/emotionml" version="1.0" xml:lang="en-US"></speak>

        Try
            Dim elements As New List(Of XElement)
            ' Sections are handled in order. The first section that has a non-blank voice
            ' reference fixes the voice used for the whole render.
            For Each section In item.Sections
                Dim voiceName = If(Not String.IsNullOrWhiteSpace(section.VoiceReference), section.VoiceReference, activeVoiceName)
                ' Before any voice reference has been seen, activeVoiceName is still blank, so a
                ' section with no reference of its own gets an empty name attribute.
                Dim voiceElement = <voice name=<%= voiceName %>></voice>
                Select Case section.SectionType
                    Case AiVoiceLinkSection.SectionTypeEnum.VoiceSection
                        ' Only the first non-blank reference is kept. Later references affect only
                        ' their own voice element, while the service call uses activeVoiceName
                        ' alone.
                        If String.IsNullOrWhiteSpace(activeVoiceName) AndAlso section.VoiceReference > "" Then
                            'this voice becomes the initial voice name
                            activeVoiceName = section.VoiceReference
                        End If
                        ' Later sections override earlier ones, so the last settings JSON that
                        ' deserializes applies to the whole render. JSON that fails to parse is
                        ' only written to the debug output.
                        If section.VoiceSettings > "" Then
                            Try
                                'set any new settings
                                Dim deserialized = JsonConvert.DeserializeObject(Of ElevenLabsVoiceSettings)(section.VoiceSettings)

                                If deserialized IsNot Nothing Then
                                    voiceSettings = deserialized
                                End If


                            Catch ex As Exception
                                Debug.WriteLine("failed to deserialize voice settings: " & section.VoiceSettings)
                            End Try

                        End If

                        ' Sections with no script text add no element, so a section that only
                        ' changes settings adds nothing to the SSML.
                        If section.ScriptText > "" Then
                            voiceElement.SetValue(section.ScriptText)
                            elements.Add(voiceElement)
                        End If
                    ' Sets the marker flag on the result and adds an otherwise empty voice element
                    ' that holds a nextItem bookmark.
                    Case AiVoiceLinkSection.SectionTypeEnum.NextItemMarker
                        voiceLinkResult.HasNextItemStartMarker = True
                        'we don't need to do this -anymore- as the system will actually go to the next item when the current one finishes,
                        '(just like the AiVoiceLinkProcessor does).
                        Dim bmElement = <bookmark xmlns="http://www.w3.org/2001/10/synthesis" mark="nextItem"/>
                        voiceElement.Add(bmElement)
                        elements.Add(voiceElement)
                    Case Else

                End Select
            Next
            ' Replaces whatever the speak root held with the collected voice elements. This runs
            ' only if no section threw, because any exception returns a failed result first.
            ssml.ReplaceNodes(elements)

        Catch ex As Exception
            Dim msg = BRDebug.ReportError("processing the script to create the AI Voice Link", ex, True, False)
            Return New RenderResult(msg, ex)

        End Try

        ' With no voice reference in any section, the station's default ElevenLabs voice is used.
        If String.IsNullOrWhiteSpace(activeVoiceName) Then
            activeVoiceName = _AiVoiceSettings.ElevenLabsVoiceReference
        End If


        ' Voice settings are resolved in this order: section JSON, then station JSON (parse errors
        ' are ignored silently), then the cached or remote settings for the active voice. If that
        ' last lookup fails, voiceSettings stays Nothing and the voice's own settings are used
        ' unchanged.
        If voiceSettings Is Nothing AndAlso _AiVoiceSettings.ElevenLabsVoiceSettings > "" Then
            Try
                voiceSettings = JsonConvert.DeserializeObject(Of ElevenLabsVoiceSettings)(_AiVoiceSettings.ElevenLabsVoiceSettings)

            Catch ex As Exception

            End Try

        End If
        If voiceSettings Is Nothing Then
            Dim aiVoicesettings = Await GetVoiceSettingsAsync(activeVoiceName, _AiVoiceSettings)

            voiceSettings = aiVoicesettings?.Result

        End If

        'Now begin rendering the ElevenLabs result

        'The fact that a <progress> value exists tells us that the UI has requested a progress
        'monitor and so we run it separately to the core stuff, handling cancellation along
        'the way in this Task.Run.
        Dim ctProgress As New CancellationTokenSource
        ' The progress task is started and never awaited. Its exceptions are swallowed, and it is
        ' stopped through ctProgress once the service call ends.
        If progress IsNot Nothing Then
            Task.Run(Async Function()
                         Try
                             Await DoFakeProgressAsync(progress, 100, ctProgress.Token)
                         Catch ex As Exception

                         End Try
                     End Function)
        End If

        Dim fileName As String
        Try
            Dim voice = Await _Client.VoicesEndpoint.GetVoiceAsync(activeVoiceName, True)

            Dim models = Await _Client.ModelsEndpoint.GetModelsAsync
            Dim multilingual As Model = Nothing
            If models IsNot Nothing Then
                ' The station's model reference is matched against model ids without regard to
                ' case. If nothing matches, the code takes multilingual v1 when the voice lists it
                ' as a high-quality base model, and monolingual v1 otherwise.
                multilingual = models.FirstOrDefault(Function(m) m.Id.Equals(_AiVoiceSettings.ElevenLabsVoiceModelReference, StringComparison.InvariantCultureIgnoreCase))
            End If
            If multilingual Is Nothing Then
                If voice.HighQualityBaseModelIds IsNot Nothing AndAlso voice.HighQualityBaseModelIds.Contains(Model.MultiLingualV1.Id) Then
                    multilingual = Model.MultiLingualV1
                Else
                    multilingual = Model.MonoLingualV1
                End If
            End If


            If voice IsNot Nothing Then
                voiceLinkResult.VoicesUsed.Add(voice.Name)
            End If

            ' The voice's own settings object is the base for the request. Its values are
            ' overwritten below only when settings were resolved above.
            Dim voiceSettingsObject = voice.Settings

            'final formatting of SSML
            voiceLinkResult.FinalScript = item?.GetScriptText
            ' FinalSsml keeps the XML markup. The next step uses ssml.Value, which joins the text
            ' of all descendants, so voice names and bookmarks are not part of the text sent.
            voiceLinkResult.FinalSsml = ssml.ToString

            'render the SSML to a .wav file
            Dim processedSsml = ssml.Value

            Const BreakText As String = "[pause("
            ' A "[pause" with no following "(" passes this test, but the search below finds
            ' nothing and the loop is skipped.
            If processedSsml.IndexOf("[pause", StringComparison.InvariantCultureIgnoreCase) >= 0 Then
                Dim index = processedSsml.IndexOf(BreakText, StringComparison.InvariantCultureIgnoreCase)

                While index >= 0
                    Dim curPos As Integer = 0

                    Dim completePhrase = ParseLine(processedSsml, index + 1, "]", curPos, True, True) & "]"
                    Debug.WriteLine("Complete phrase: " & completePhrase)
                    ' If the parsed phrase does not occur verbatim, the search moves past this
                    ' position so the loop cannot spin forever on the same marker.
                    If processedSsml.IndexOf(completePhrase, StringComparison.InvariantCultureIgnoreCase) < 0 Then
                        index = processedSsml.IndexOf(BreakText, index + 1, StringComparison.InvariantCultureIgnoreCase)
                        Continue While
                    End If

                    ' Val reads the leading number and stops at the first character that is not
                    ' part of a number. For "[pause(1.5)]" it reads "1.5)]" as 1.5, which gives
                    ' <break time="1.5s"/>.
                    Dim lengthValue = Val(completePhrase.Substring("[pause(".Length))

                    Dim newPhrase = $"<break time=""{ToInvariantString(lengthValue)}s""/>"

                    'replace the pause parameter with an SSML version of it
                    processedSsml = Replace(processedSsml, completePhrase, newPhrase, 1, -1, CompareMethod.Text)

                    index = processedSsml.IndexOf(BreakText, StringComparison.InvariantCultureIgnoreCase)
                End While

            End If

            ' Similarity, stability and style exaggeration are stored as 0–100 and the service
            ' expects 0–1, so a stability of 75 becomes 0.75. Speed and speaker boost are copied
            ' as they are.
            If voiceSettings IsNot Nothing Then
                voiceSettingsObject.Speed = voiceSettings.Speed
                voiceSettingsObject.SpeakerBoost = voiceSettings.SpeakerBoost
                voiceSettingsObject.SimilarityBoost = voiceSettings.SimilarityBoost / 100
                voiceSettingsObject.Stability = voiceSettings.Stability / 100
                voiceSettingsObject.Style = voiceSettings.StyleExaggeration / 100
            End If

            ' The rendered audio is written under the system temp path, and the returned file name
            ' becomes the result's destination.
            fileName = Await _Client.TextToSpeechEndpoint.TextToSpeechAsync(processedSsml, voice, voiceSettingsObject, multilingual, Path.GetTempPath, True)

            If Not ctProgress.Token.IsCancellationRequested Then
                ctProgress.Cancel(False)
            End If

        Catch ex As Exception
            Dim msg = BRDebug.ReportError("submitting the speech to the ElevenLabs service", ex, True, False)
            Return New RenderResult(msg, ex)

        Finally
            ' The Finally block stops the progress task on the error path too. The check avoids
            ' cancelling a source that is already cancelled.
            If Not ctProgress.Token.IsCancellationRequested Then
                ctProgress.Cancel(False)
            End If
        End Try

        ' An empty file name leaves Result False with no error message attached.
        If fileName > "" Then
            voiceLinkResult.DestinationFileName = fileName
            voiceLinkResult.Result = True

        End If
        Return voiceLinkResult

#Enable Warning BC42105 ' 'Function' doesn't return a value on all code paths
#Enable Warning BC42105 ' Function 'ProgressTask' doesn't return a value on all code paths.

    End Function

    ''' <summary>
    ''' Holds the settings fetched for a blank voice reference and is shared by all instances.
    ''' </summary>
    Private Shared _DefaultVoiceSettings As ElevenLabsVoiceSettings

    ''' <summary>
    ''' Gets the evaluated set of voice settings for the specified voice reference (using the voice name as currently provided).
    ''' </summary>
    ''' <param name="voiceReference"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Async Function GetVoiceSettingsAsync(voiceReference As String, avSettings As StationSettings.AiVoiceLinkSettingsClass) As Task(Of ObjectResult(Of ElevenLabsVoiceSettings))
        ' A non-blank reference looks up the per-voice cache and a blank one uses the shared
        ' default. A miss in either falls through to a fresh request to the service.
        If voiceReference > "" Then
            Dim cachedSettings As ElevenLabsVoiceSettings = Nothing
            If VoiceSettingsCache.TryGetValue(voiceReference, cachedSettings) Then
                Return New ObjectResult(Of ElevenLabsVoiceSettings)(CloneObject.CloneEx(cachedSettings))

            End If
        Else
            If _DefaultVoiceSettings IsNot Nothing Then
                Return New ObjectResult(Of ElevenLabsVoiceSettings)(CloneObject.CloneEx(_DefaultVoiceSettings))

            End If
        End If

        Try
            Dim eClient As New ElevenLabsClient(avSettings.ElevenLabsApiKey)
            Dim vSettings As ElevenLabs.Voices.VoiceSettings

            If voiceReference > "" Then
                vSettings = Await eClient.VoicesEndpoint.GetVoiceSettingsAsync(voiceReference)

            Else
                vSettings = Await eClient.VoicesEndpoint.GetDefaultVoiceSettingsAsync()

            End If

            If vSettings IsNot Nothing Then
                Dim bSettings As New ElevenLabsVoiceSettings
                bSettings.SetToElevenLabsSettings(vSettings)
                If voiceReference > "" Then
                    ' TryAdd keeps whichever entry arrived first if two lookups for the same voice
                    ' race.
                    VoiceSettingsCache.TryAdd(voiceReference, CloneObject.CloneEx(bSettings))
                Else
                    _DefaultVoiceSettings = CloneObject.CloneEx(bSettings)
                End If

                Return New ObjectResult(Of ElevenLabsVoiceSettings)(bSettings)

            End If

        Catch ex As Exception
            Dim msg = BRDebug.ReportError("reading the default voice settings from ElevenLabs ", ex, True, False)
            Return New ObjectResult(Of ElevenLabsVoiceSettings)(msg, ex)

        End Try

        'if we got to here, then something's FUBAR; anyway just return the default voice settings
        Return New ObjectResult(Of ElevenLabsVoiceSettings)(New ElevenLabsVoiceSettings)

    End Function
    Protected Overrides Async Function DoGetAvailableVoicesWorkAsync() As Task(Of ObjectResult(Of List(Of VoicesByLocale)))
        Try

            Dim voices = Await _Client.VoicesEndpoint.GetAllVoicesAsync()
            If voices Is Nothing OrElse voices.Count = 0 Then
                ' Returns Nothing instead of an ObjectResult when the service lists no voices.
                Return Nothing
            End If
            Dim allVoices As New List(Of FullVoiceInformation)

            For Each item In voices
                Dim voci As New FullVoiceInformation(item)
                allVoices.Add(voci)
            Next

            ' Voices are sorted by language and display name, then grouped by locale and language,
            ' and the groups are ordered by language. Grouping keeps the sorted order inside each
            ' group, and a blank language is shown as "(Other)".
            Dim groupedVoices = (From voc In allVoices Order By voc.Language, voc.DisplayName Group By locale = voc.Locale, language = voc.Language Into localeVoices = Group Order By language Select New VoicesByLocale With {.Locale = locale, .Language = If(language > "", language, "(Other)"), .Voices = localeVoices.ToList}).ToList()

            Return New ObjectResult(Of List(Of VoicesByLocale))(groupedVoices)

        Catch ex As Exception
            Dim msg = BRDebug.ReportError("reading the list of available voices from ElevenLabs", ex, True, False)
            Return New ObjectResult(Of List(Of VoicesByLocale))(msg, ex)


        End Try

    End Function
End Class
