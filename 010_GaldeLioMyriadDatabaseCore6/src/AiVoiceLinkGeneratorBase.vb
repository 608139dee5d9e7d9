' Base for generators that turn AI voice link items into speech audio. Subclasses supply the
' default voice, the voice and model catalogues from the service, and the rendering. The base
' caches each catalogue as indented JSON in the station's files folder under CacheFileTitle, and
' reads that file unless a refresh is forced. CreateSsml builds the SSML a subclass can render,
' and fills its RenderResult with the script, the SSML, the voices used and whether a next-item
' bookmark was placed. Lookups by reference or by display name search the grouped catalogue.
Imports GaldeLio.Common6
Imports GaldeLio.Multimedia6
Imports Newtonsoft.Json
Imports System.IO

''' <summary>
''' Base class for the system that will handle AI VoiceLink creation, which will be called from different
''' triggers and with different desired audio formats.
''' </summary>
Public MustInherit Class AiVoiceLinkGeneratorBase
    ' The idea here is to return a "cache file title" for a given station. The cache file will be 
    ' STATIONDIRECTORY\CACHEFILETITLE.json
    ' It contains an embedded list of VoicesByLocale objects. 
    Protected ReadOnly _FileLocations As SharedSettings.FileLocationsClass

    Public MustOverride Function GetDefaultVoice(allVoices As List(Of VoicesByLocale)) As FullVoiceInformation
    Public MustOverride Function GetDefaultVoiceReference() As String

    ''' <summary>
    ''' Linear search over every locale group with an invariant, case-insensitive match; the first
    ''' match wins. A blank reference or a Nothing list gives Nothing.
    ''' </summary>
    Public Shared Function GetVoiceInfoByReference(voiceReference As String, allVoices As List(Of VoicesByLocale)) As FullVoiceInformation
        If String.IsNullOrWhiteSpace(voiceReference) OrElse allVoices Is Nothing Then Return Nothing
        For Each locale As VoicesByLocale In allVoices
            For Each voice As FullVoiceInformation In locale.Voices
                If voice.Reference.Equals(voiceReference, StringComparison.InvariantCultureIgnoreCase) Then Return voice
            Next
        Next

        Return Nothing
    End Function

    ''' <summary>
    ''' A name may take the form "language|display name", which limits the search to one language
    ''' group; without a bar, the first display name that matches in any group is returned.
    ''' </summary>
    Public Shared Function GetVoiceInfoByName(voiceName As String, allVoices As List(Of VoicesByLocale)) As FullVoiceInformation
        If String.IsNullOrWhiteSpace(voiceName) OrElse allVoices Is Nothing Then Return Nothing
        If voiceName.IndexOf("|", StringComparison.InvariantCultureIgnoreCase) >= 0 Then
            Dim startPos As Integer = 0
            Dim language As String = ModGeneral.ParseLine(voiceName, 0, "|", startPos, True, True)
            ' If startPos is still zero, no display name part could be taken after the bar, so
            ' nothing is returned.
            If startPos <= 0 Then Return Nothing
            Dim displayName As String = voiceName.Substring(startPos)
            ' Language here is the group's Language as GroupVoicesByLocale sets it, so empty
            ' languages match only "(Other)". When several locales share a language, only the
            ' first group is searched.
            Dim voicesForLanguage As VoicesByLocale = allVoices.Where(Function(voice) voice.Language.Equals(language, StringComparison.InvariantCultureIgnoreCase)).FirstOrDefault
            If voicesForLanguage Is Nothing Then Return Nothing
            Return voicesForLanguage.Voices.Where(Function(information) information.DisplayName.Equals(displayName, StringComparison.InvariantCultureIgnoreCase)).FirstOrDefault
        End If

        For Each locale As VoicesByLocale In allVoices
            For Each voice As FullVoiceInformation In locale.Voices
                If voice.DisplayName.Equals(voiceName, StringComparison.InvariantCultureIgnoreCase) Then Return voice
            Next
        Next

        Return Nothing
    End Function

    ''' <summary>
    ''' Pauses in milliseconds that AddSilencesToSection writes as attributes, e.g. 325 becomes
    ''' "325ms".
    ''' </summary>
    Protected Const LEADINGSILENCE_EXACT_MS As Integer = 0
    Protected Const SENTENCEBOUNDARY_SILENCE_MS As Integer = 325
    Protected Const COMMA_SILENCE_MS As Integer = 250
    Protected Const TAILINGSILENCE_MS As Integer = 300

    Public Sub New(fileLocations As SharedSettings.FileLocationsClass)
        _FileLocations = fileLocations
    End Sub

    ''' <summary>
    ''' Only the Azure and Google generators get the silence attributes; for any other subclass the
    ''' section is left unchanged.
    ''' </summary>
    Protected Sub AddSilencesToSection(sectionX As XElement)
        If TypeOf Me Is AzureAiVoiceLinkGenerator OrElse TypeOf Me Is GoogleAiVoiceLinkGenerator Then
            sectionX.SetAttributeValue("leadingsilence-exact", ToInvariantString(LEADINGSILENCE_EXACT_MS) & "ms")
            sectionX.SetAttributeValue("commasilence", ToInvariantString(COMMA_SILENCE_MS) & "ms")
            sectionX.SetAttributeValue("sentenceboundarysilence", ToInvariantString(SENTENCEBOUNDARY_SILENCE_MS) & "ms")
            sectionX.SetAttributeValue("tailingsilence", ToInvariantString(TAILINGSILENCE_MS) & "ms")
        End If
    End Sub

    ''' <summary>
    ''' The SSML of the item: a voice element for each section with text, in the section's voice
    ''' (else the last one named, else the default), at the section's rate (else the station's,
    ''' as a percentage either side of normal), in the section's style (else the default style)
    ''' where styles are allowed. "[pause(n)]" in the text becomes a break of n seconds, and a next
    ''' item marker a "nextItem" bookmark, which the result records with the script and SSML.
    ''' </summary>
    Protected Function CreateSsml(item As AiVoiceLinkItem, defaultVoiceReference As String, defaultRate As Double, language As String, defaultStyle As String, allowStyles As Boolean, result As RenderResult) As XElement
        Dim ssmlNs As XNamespace = "http://www.w3.org/2001/10/synthesis"
        Dim msttsNs As XNamespace = "http://www.w3.org/2001/mstts"
        ' A Nothing language falls back to "en-US". The mstts prefix is declared only when styles
        ' are allowed, because only then is express-as emitted.
        Dim speak As New XElement(ssmlNs + "speak", New XAttribute("version", "1.0"), New XAttribute(XNamespace.Xml + "lang", If(language, "en-US")))
        If allowStyles Then speak.Add(New XAttribute(XNamespace.Xmlns + "mstts", msttsNs))
        Dim voiceName As String = defaultVoiceReference
        For Each section In If(item?.Sections, New List(Of AiVoiceLinkSection))
            ' The voice carries over: a section without its own reference keeps the last one
            ' named, so sections A (voice X) and B (none) both speak as X.
            If section.VoiceReference > "" Then voiceName = section.VoiceReference
            Dim voiceElement As New XElement(ssmlNs + "voice")
            If voiceName > "" Then voiceElement.SetAttributeValue("name", voiceName)
            Select Case section.SectionType
                Case AiVoiceLinkSection.SectionTypeEnum.Script
                    ' A script section with empty text adds no voice element at all.
                    If Not section.ScriptText > "" Then Continue For
                    AddSilencesToSection(voiceElement)
                    Dim rate As Double = If(section.Rate, defaultRate)
                    ' The sign is written out for zero and above, so 10 gives "+10%", 0 gives
                    ' "+0%" and -5 gives "-5%".
                    Dim content As New XElement(ssmlNs + "prosody", New XAttribute("rate", If(rate >= 0, "+", "") & ToInvariantString(rate) & "%"))
                    ' The capturing group keeps the seconds in the split result:
                    ' "Hi[pause(1.5)]there" gives {"Hi", "1.5", "there"}, which becomes text, a
                    ' 1.5s break, then text.
                    Dim parts() As String = Text.RegularExpressions.Regex.Split(section.ScriptText, "\[pause\(([0-9.]*)\)\]", Text.RegularExpressions.RegexOptions.IgnoreCase)
                    For index = 0 To parts.Length - 1
                        ' Split keeps the captured seconds at the odd places, between the text.
                        If index Mod 2 = 1 Then
                            ' Val reads an empty capture, as in "[pause()]", as 0, giving "0s".
                            content.Add(New XElement(ssmlNs + "break", New XAttribute("time", ToInvariantString(Val(parts(index))) & "s")))
                        ElseIf parts(index) > "" Then
                            content.Add(New XText(parts(index)))
                        End If
                    Next
                    Dim style As String = If(section.VoiceStyle > "", section.VoiceStyle, defaultStyle)
                    If allowStyles AndAlso style > "" Then
                        voiceElement.Add(New XElement(msttsNs + "express-as", New XAttribute("style", style), content))
                    Else
                        voiceElement.Add(content)
                    End If
                    ' Each voice is recorded once, and only for script sections that produced
                    ' output. result must not be Nothing here or below.
                    If voiceName > "" AndAlso Not result.VoicesUsed.Contains(voiceName) Then result.VoicesUsed.Add(voiceName)
                Case AiVoiceLinkSection.SectionTypeEnum.NextItemMarker
                    result.HasNextItemStartMarker = True
                    ' A marker section's voice element holds only the bookmark. A section of any
                    ' other type adds an empty voice element.
                    voiceElement.Add(New XElement(ssmlNs + "bookmark", New XAttribute("mark", "nextItem")))
            End Select
            speak.Add(voiceElement)
        Next
        result.FinalScript = item?.GetScriptText
        result.FinalSsml = speak.ToString
        Return speak
    End Function

    ''' <summary>
    ''' Voices grouped by locale and language, the groups in language order and the voices in each
    ''' by display name; an empty language shows as "(Other)".
    ''' </summary>
    Protected Shared Function GroupVoicesByLocale(voices As List(Of FullVoiceInformation)) As List(Of VoicesByLocale)
        ' Groups are keyed on locale plus language and ordered by language before "(Other)" is
        ' applied, so groups with an empty language sort first.
        Return (From voc In voices Order By voc.Language, voc.DisplayName Group By locale = voc.Locale, language = voc.Language Into localeVoices = Group Order By language Select New VoicesByLocale With {.Locale = locale, .Language = If(language > "", language, "(Other)"), .Voices = localeVoices.ToList}).ToList()
    End Function

    ''' <summary>
    ''' The language of a voice whose name starts with its locale, e.g. "en-GB" for
    ''' "en-GB-RyanNeural"; "en-US" when the name holds none.
    ''' </summary>
    Protected Shared Function GetVoiceLanguage(voiceReference As String) As String
        ' A name needs at least three hyphen parts: "en-GB-RyanNeural" gives "en-GB", while "Ryan"
        ' or Nothing gives "en-US".
        Return If(voiceReference?.Split("-"c).Length >= 3, String.Join("-", voiceReference.Split("-"c).Take(2)), "en-US")
    End Function

    ''' <summary>
    ''' A new temporary file name with the extension given, for rendered speech.
    ''' </summary>
    Protected Shared Function GetTemporaryAudioFileName(extension As String) As String
        ' The "N" format gives 32 hex digits without hyphens; the extension must include its dot.
        Return Path.Combine(Path.GetTempPath(), Guid.NewGuid.ToString("N") & extension)
    End Function

    Public Shared Function GetInformationUrl() As String
        Return "https://vendor.example/AIVoiceLinks"
    End Function

    ''' <summary>
    ''' A blank title turns off the JSON cache for both voices and models.
    ''' </summary>
    Protected MustOverride ReadOnly Property CacheFileTitle As String

    Protected MustOverride Function DoGetAvailableVoicesWorkAsync() As Task(Of ObjectResult(Of List(Of VoicesByLocale)))
    Protected MustOverride Function DoGetAvailableVoiceModelsWorkAsync() As Task(Of ObjectResult(Of List(Of VoiceModel)))
    Public MustOverride Function RenderAiVoiceLinkAsync(database As GaldeLio.MyriadDatabaseCore6.MyriadDatabase, stationId As Integer, item As AiVoiceLinkItem, audioFormat As AudioFormat, progress As ProgressItem) As Task(Of RenderResult)

    ''' <summary>
    ''' The Friend properties are filled by CreateSsml, so they are set only when a subclass calls
    ''' it during rendering.
    ''' </summary>
    Public Class RenderResult
        Inherits BooleanResult
        Public Property HasNextItemStartMarker As Boolean
        Public Property NextItemStartPosition As TimeSpan
        Public Property DestinationFileName As String
        Friend Property FinalScript As String
        Friend Property FinalSsml As String
        Friend Property VoicesUsed As New List(Of String)
        Public Sub New()
        End Sub
        Public Sub New(failMessage As String, ex As Exception)
            MyBase.New(failMessage, ex)
        End Sub
    End Class

    ''' <summary>
    ''' Services without model support fail at once, before any cache lookup. Otherwise the
    ''' "-Models.json" file is used when it parses to a non-empty list; read or parse errors, or an
    ''' empty list, fall through to the service. Only non-empty service results are written back,
    ''' and write errors are ignored.
    ''' </summary>
    Public Async Function GetAvailableVoiceModelsAsync(forceRefresh As Boolean, databaseName As String, stationId As Integer) As Task(Of ObjectResult(Of List(Of VoiceModel)))
        If Not SupportsVoiceModels Then Return New ObjectResult(Of List(Of VoiceModel)) With {
            .FailMessage = My.Resources.DatabaseResources.ThisVoiceServiceDoesNotSupportVoiceModelsText
        }
        Dim fileName As String = vbNullString
        If _FileLocations IsNot Nothing AndAlso CacheFileTitle > "" Then
            fileName = Path.Combine(_FileLocations.GetStationFilesPath(databaseName, stationId), CacheFileTitle & "-Models.json")
        End If
        Dim individualResult As ObjectResult(Of List(Of VoiceModel)) = Nothing
        If fileName > "" AndAlso Not forceRefresh AndAlso CheckFileExists(fileName) Then
            ' Try loading it from the JSON file.
            Dim content As String
            Try
                content = File.ReadAllText(fileName)
                Dim models As List(Of VoiceModel) = JsonConvert.DeserializeObject(Of List(Of VoiceModel))(content)
                If models IsNot Nothing AndAlso models.Count > 0 Then Return New ObjectResult(Of List(Of VoiceModel))(models)
            Catch ex As Exception
            End Try
        End If
        individualResult = Await DoGetAvailableVoiceModelsWorkAsync
        If fileName > "" Then
            If individualResult?.Result IsNot Nothing AndAlso individualResult?.Result.Count > 0 Then
                Try
                    File.WriteAllText(fileName, JsonConvert.SerializeObject(individualResult.Result, Formatting.Indented))
                Catch ex As Exception
                End Try
            End If
        End If
        Return individualResult
    End Function

    ''' <summary>
    ''' Same cache flow as for models, with "&lt;title&gt;.json": a cached non-empty list is
    ''' returned without calling the service, and forceRefresh skips the read but still rewrites the
    ''' file when the service returns voices.
    ''' </summary>
    Public Async Function GetAvailableVoicesAsync(forceRefresh As Boolean, databaseName As String, stationId As Integer) As Task(Of ObjectResult(Of List(Of VoicesByLocale)))
        Dim fileName As String = vbNullString
        If _FileLocations IsNot Nothing AndAlso CacheFileTitle > "" Then
            fileName = Path.Combine(_FileLocations.GetStationFilesPath(databaseName, stationId), CacheFileTitle & ".json")
        End If
        Dim individualResult As ObjectResult(Of List(Of VoicesByLocale)) = Nothing
        If fileName > "" AndAlso Not forceRefresh AndAlso CheckFileExists(fileName) Then
            ' Try loading it from the JSON file.
            Dim content As String
            Try
                content = File.ReadAllText(fileName)
                Dim voices As List(Of VoicesByLocale) = JsonConvert.DeserializeObject(Of List(Of VoicesByLocale))(content)
                If voices IsNot Nothing AndAlso voices.Count > 0 Then Return New ObjectResult(Of List(Of VoicesByLocale))(voices)
            Catch ex As Exception
            End Try
        End If
        individualResult = Await DoGetAvailableVoicesWorkAsync()
        If fileName > "" Then
            If individualResult?.Result IsNot Nothing AndAlso individualResult?.Result.Count > 0 Then
                Try
                    File.WriteAllText(fileName, JsonConvert.SerializeObject(individualResult.Result, Formatting.Indented))
                Catch ex As Exception
                End Try
            End If
        End If
        Return individualResult
    End Function

    ''' <summary>
    ''' False unless a subclass overrides it, and while False GetAvailableVoiceModelsAsync always
    ''' fails.
    ''' </summary>
    Public Overridable ReadOnly Property SupportsVoiceModels As Boolean = False

End Class
