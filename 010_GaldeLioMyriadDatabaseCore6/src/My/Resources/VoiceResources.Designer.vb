Option Strict On
Option Explicit On

Imports System

Namespace My.Resources
    
    '''<summary>
    '''  Переираемый класс ресурса, предназначенный для поиска локализованных строк и т.п.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "18.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Public Class VoiceResources
        
        Private Shared resourceMan As Global.System.Resources.ResourceManager
        
        Private Shared resourceCulture As Global.System.Globalization.CultureInfo
        
        <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")>  _
        Friend Sub New()
            MyBase.New
        End Sub
        
        '''<summary>
        '''  Возвращает кэшированный экземпляр ResourceManager, использованный этим классом.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("GaldeLio.MyriadDatabaseCore6.VoiceResources", GetType(VoiceResources).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property
        
        '''<summary>
        '''  Перезаписывает свойство CurrentUICulture текущего потока для всех
        '''  обращений к ресурсу с помощью этого класса ресурса.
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
        '''  Ищет локализованную строку, похожую на Add A VoiceLink.
        '''</summary>
        Public Shared ReadOnly Property AddAVoiceLinkSectionText() As String
            Get
                Return ResourceManager.GetString("AddAVoiceLinkSectionText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Ищет локализованную строку, похожую на Additional AI VoiceLink Generators:.
        '''</summary>
        Public Shared ReadOnly Property AdditionalAiVoiceLinkGeneratorsColonText() As String
            Get
                Return ResourceManager.GetString("AdditionalAiVoiceLinkGeneratorsColonText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Ищет локализованную строку, похожую на Add Start Next Item.
        '''</summary>
        Public Shared ReadOnly Property AddStartNextItemItemText() As String
            Get
                Return ResourceManager.GetString("AddStartNextItemItemText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Ищет локализованную строку, похожую на AI VoiceLink creation placement options:.
        '''</summary>
        Public Shared ReadOnly Property AiVoiceLinkCreationPlacementOptionsColonText() As String
            Get
                Return ResourceManager.GetString("AiVoiceLinkCreationPlacementOptionsColonText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Ищет локализованную строку, похожую на Report for:.
        '''</summary>
        Public Shared ReadOnly Property AiVoiceLinkCreationReportForColonValueText() As String
            Get
                Return ResourceManager.GetString("AiVoiceLinkCreationReportForColonValueText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Ищет локализованную строку, похожую на AI VoiceLink Creation Report.
        '''</summary>
        Public Shared ReadOnly Property AiVoiceLinkCreationReportText() As String
            Get
                Return ResourceManager.GetString("AiVoiceLinkCreationReportText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Ищет локализованную строку, похожую на ( from default styles: {0} ).
        '''</summary>
        Public Shared ReadOnly Property AIVoiceLinkDefaultStylesParenthesesStringFormatText() As String
            Get
                Return ResourceManager.GetString("AIVoiceLinkDefaultStylesParenthesesStringFormatText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Ищет локализованную строку, похожую на Generate AIVoiceLink failed notification sent to SSD browser for station {0} hour {1}.
        '''</summary>
        Public Shared ReadOnly Property AiVoiceLinkGenerateMediaFailedNotificationText() As String
            Get
                Return ResourceManager.GetString("AiVoiceLinkGenerateMediaFailedNotificationText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Ищет локализованную строку, похожую на Generate AIVoiceLink success notification sent to SSD browser for station {0} hour {1}.
        '''</summary>
        Public Shared ReadOnly Property AiVoiceLinkGenerateMediaSuccessNotificationText() As String
            Get
                Return ResourceManager.GetString("AiVoiceLinkGenerateMediaSuccessNotificationText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Ищет локализованную строку, похожую на Generate AIVoiceLink Script failed notification sent to SSD browser for station {0} hour {1}.
        '''</summary>
        Public Shared ReadOnly Property AiVoiceLinkGenerateScriptFailedNotificationText() As String
            Get
                Return ResourceManager.GetString("AiVoiceLinkGenerateScriptFailedNotificationText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Ищет локализованную строку, похожую на Generate AIVoiceLink Script success notification sent to SSD browser for station {0} hour {1}.
        '''</summary>
        Public Shared ReadOnly Property AiVoiceLinkGenerateScriptSuccessNotificationText() As String
            Get
                Return ResourceManager.GetString("AiVoiceLinkGenerateScriptSuccessNotificationText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Ищет локализованную строку, похожую на AI VoiceLink options:.
        '''</summary>
        Public Shared ReadOnly Property AiVoiceLinkOptionsColonText() As String
            Get
                Return ResourceManager.GetString("AiVoiceLinkOptionsColonText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Ищет локализованную строку, похожую на AI VoiceLinks are an optional extra that require station enabler code for Myriad Playout Pro (or higher).
        '''</summary>
        Public Shared ReadOnly Property AiVoiceLinksAreAnOptionalExtraThatRequireStationEnablerCodeForMyriadPlayoutProOrHigherText() As String
            Get
                Return ResourceManager.GetString("AiVoiceLinksAreAnOptionalExtraThatRequireStationEnablerCodeForMyriadPlayoutProOrHigher" &
                        "Text", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Ищет локализованную строку, похожую на AI Voice Links are not available.
        '''</summary>
        Public Shared ReadOnly Property AiVoiceLinksAreNotAvailableText() As String
            Get
                Return ResourceManager.GetString("AiVoiceLinksAreNotAvailableText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Ищет локализованную строку, похожую на AI VoiceLink Script Options:.
        '''</summary>
        Public Shared ReadOnly Property AiVoiceLinkScriptOptionsColonText() As String
            Get
                Return ResourceManager.GetString("AiVoiceLinkScriptOptionsColonText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Ищет локализованную строку, похожую на Do you want more information on &apos;AI VoiceLinks&apos; an optional extra that requires Station Enabler licence code for Myriad Playout Pro (or higher)?.
        '''</summary>
        Public Shared ReadOnly Property AiVoiceLinksOptionalExtraMoreInfoQuestionText() As String
            Get
                Return ResourceManager.GetString("AiVoiceLinksOptionalExtraMoreInfoQuestionText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Ищет локализованную строку, похожую на AI VoiceLinks.
        '''</summary>
        Public Shared ReadOnly Property AiVoiceLinksText() As String
            Get
                Return ResourceManager.GetString("AiVoiceLinksText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Ищет локализованную строку, похожую на Approximate max number of words (Link includes Weather and Songfacts):.
        '''</summary>
        Public Shared ReadOnly Property ApproximateMaxNumberLinkIncludesWeatherSongfactsColonText() As String
            Get
                Return ResourceManager.GetString("ApproximateMaxNumberLinkIncludesWeatherSongfactsColonText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Ищет локализованную строку, похожую на Are you sure you want to reset AIVoiceLink to Auto-Generated (lose current script)?.
        '''</summary>
        Public Shared ReadOnly Property AreYouSureYouWantToResetAIVoiceLinkToAutogeneratedLoseCurrentScriptQuestion() As String
            Get
                Return ResourceManager.GetString("AreYouSureYouWantToResetAIVoiceLinkToAutogeneratedLoseCurrentScriptQuestion", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Ищет локализованную строку, похожую на Ask GPT to Create Script in this specific language:.
        '''</summary>
        Public Shared ReadOnly Property AskGptToCreateScriptInThisSpecificLanguageColonText() As String
            Get
                Return ResourceManager.GetString("AskGptToCreateScriptInThisSpecificLanguageColonText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Ищет локализованную строку, похожую на Available actions:.
        '''</summary>
        Public Shared ReadOnly Property AvailableActionsColonText() As String
            Get
                Return ResourceManager.GetString("AvailableActionsColonText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Ищет локализованную строку, похожую на Copy default Keywords so you can alter for this specific VoiceLink.
        '''</summary>
        Public Shared ReadOnly Property CopyDefaultKeywordsSoYouCanAlterForThisSpecificVoiceLinkText() As String
            Get
                Return ResourceManager.GetString("CopyDefaultKeywordsSoYouCanAlterForThisSpecificVoiceLinkText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Ищет локализованную строку, похожую на Create an enhanced script by using AI (GPT) (Note: Generating a script is required before re-writing):.
        '''</summary>
        Public Shared ReadOnly Property CreateAnEnhancedScriptByUsingAIGPTColonText() As String
            Get
                Return ResourceManager.GetString("CreateAnEnhancedScriptByUsingAIGPTColonText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Ищет локализованную строку, похожую на Create a new empty script.
        '''</summary>
        Public Shared ReadOnly Property CreateANewEmptyScriptText() As String
            Get
                Return ResourceManager.GetString("CreateANewEmptyScriptText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Ищет локализованную строку, похожую на Create a script based on these settings.
        '''</summary>
        Public Shared ReadOnly Property CreateAScriptBasedOnTheseSettingsText() As String
            Get
                Return ResourceManager.GetString("CreateAScriptBasedOnTheseSettingsText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Ищет локализованную строку, похожую на Custom rate:.
        '''</summary>
        Public Shared ReadOnly Property CustomRateColonText() As String
            Get
                Return ResourceManager.GetString("CustomRateColonText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Ищет локализованную строку, похожую на Delete Existing Audio.
        '''</summary>
        Public Shared ReadOnly Property DeleteExistingAudioText() As String
            Get
                Return ResourceManager.GetString("DeleteExistingAudioText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Ищет локализованную строку, похожую на Displaying AI VoiceLink Creation Report.
        '''</summary>
        Public Shared ReadOnly Property DisplayingAiVoiceLinkCreationReportText() As String
            Get
                Return ResourceManager.GetString("DisplayingAiVoiceLinkCreationReportText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Ищет локализованную строку, похожую на Download list voices from Google.
        '''</summary>
        Public Shared ReadOnly Property DownloadListVoicesFromGoogleText() As String
            Get
                Return ResourceManager.GetString("DownloadListVoicesFromGoogleText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Ищет локализованную строку, похожую на Do you want the script to be fully generated before the Audio is created?.
        '''</summary>
        Public Shared ReadOnly Property DoYouWantTheScriptToBeFullyGeneratedBeforeTheAudioIsCreatedQuestion() As String
            Get
                Return ResourceManager.GetString("DoYouWantTheScriptToBeFullyGeneratedBeforeTheAudioIsCreatedQuestion", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Ищет локализованную строку, похожую на Do you want the VoiceLink Audio to be generated now?.
        '''</summary>
        Public Shared ReadOnly Property DoYouWantTheVoiceLinkAudioToBeGeneratedNowQuestion() As String
            Get
                Return ResourceManager.GetString("DoYouWantTheVoiceLinkAudioToBeGeneratedNowQuestion", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Ищет локализованную строку, похожую на Do you want to use the existing script but just fill in the information?.
        '''</summary>
        Public Shared ReadOnly Property DoYouWantToUseTheExistingScriptAndJustFillInTheInformationQuestion() As String
            Get
                Return ResourceManager.GetString("DoYouWantToUseTheExistingScriptAndJustFillInTheInformationQuestion", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Ищет локализованную строку, похожую на Edit AI VoiceLink.
        '''</summary>
        Public Shared ReadOnly Property EditAiVoiceLinkText() As String
            Get
                Return ResourceManager.GetString("EditAiVoiceLinkText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Ищет локализованную строку, похожую на Edit Phrases.
        '''</summary>
        Public Shared ReadOnly Property EditPhrasesText() As String
            Get
                Return ResourceManager.GetString("EditPhrasesText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Ищет локализованную строку, похожую на Edit voice phrases.
        '''</summary>
        Public Shared ReadOnly Property EditVoicePhrasesText() As String
            Get
                Return ResourceManager.GetString("EditVoicePhrasesText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Ищет локализованную строку, похожую на Enable Futuri Audio AI features:(optional extra).
        '''</summary>
        Public Shared ReadOnly Property EnableFuturiAudioAiFeaturesColonText() As String
            Get
                Return ResourceManager.GetString("EnableFuturiAudioAiFeaturesColonText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Ищет локализованную строку, похожую на Enter Start &amp; End Date(s) to check user history for AI VoiceLink creation:.
        '''</summary>
        Public Shared ReadOnly Property EnterStartEndDatesToCheckUserHistoryForAiVoiceLinkCreationText() As String
            Get
                Return ResourceManager.GetString("EnterStartEndDatesToCheckUserHistoryForAiVoiceLinkCreationText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Ищет локализованную строку, похожую на Generate AI VoiceLink.
        '''</summary>
        Public Shared ReadOnly Property GenerateAiVoiceLinkText() As String
            Get
                Return ResourceManager.GetString("GenerateAiVoiceLinkText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Ищет локализованную строку, похожую на Generate Audio.
        '''</summary>
        Public Shared ReadOnly Property GenerateAudioText() As String
            Get
                Return ResourceManager.GetString("GenerateAudioText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Ищет локализованную строку, похожую на Generate.
        '''</summary>
        Public Shared ReadOnly Property GenerateText() As String
            Get
                Return ResourceManager.GetString("GenerateText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Ищет локализованную строку, похожую на This hour already in progress for Station &apos;{0}&apos; for overlapping hours.
        '''</summary>
        Public Shared ReadOnly Property GeneratingThisHourAlreadyInProgressForStation0ForOverlappingHoursText() As String
            Get
                Return ResourceManager.GetString("GeneratingThisHourAlreadyInProgressForStation0ForOverlappingHoursText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Ищет локализованную строку, похожую на VoiceLink already in progress for Station &apos;{0}&apos; for {1}.
        '''</summary>
        Public Shared ReadOnly Property GeneratingThisLinkAlreadyInProgressForStation0For1Text() As String
            Get
                Return ResourceManager.GetString("GeneratingThisLinkAlreadyInProgressForStation0For1Text", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Ищет локализованную строку, похожую на Generating VoiceLink Script....
        '''</summary>
        Public Shared ReadOnly Property GeneratingVoiceLinkScriptText() As String
            Get
                Return ResourceManager.GetString("GeneratingVoiceLinkScriptText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Ищет локализованную строку, похожую на Generating Voicelink....
        '''</summary>
        Public Shared ReadOnly Property GeneratingVoiceLinkText() As String
            Get
                Return ResourceManager.GetString("GeneratingVoiceLinkText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Ищет локализованную строку, похожую на Include next song year:.
        '''</summary>
        Public Shared ReadOnly Property IncludeNextSongYearColonText() As String
            Get
                Return ResourceManager.GetString("IncludeNextSongYearColonText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Ищет локализованную строку, похожую на Include previous song year:.
        '''</summary>
        Public Shared ReadOnly Property IncludePreviousSongYearColonText() As String
            Get
                Return ResourceManager.GetString("IncludePreviousSongYearColonText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Ищет локализованную строку, похожую на Include songfacts for the next song artist:.
        '''</summary>
        Public Shared ReadOnly Property IncludeSongfactsForTheNextSongArtistColonText() As String
            Get
                Return ResourceManager.GetString("IncludeSongfactsForTheNextSongArtistColonText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Ищет локализованную строку, похожую на Include songfacts for the previous song artist:.
        '''</summary>
        Public Shared ReadOnly Property IncludeSongfactsForThePreviousSongArtistColonText() As String
            Get
                Return ResourceManager.GetString("IncludeSongfactsForThePreviousSongArtistColonText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Ищет локализованную строку, похожую на Include the current time:.
        '''</summary>
        Public Shared ReadOnly Property IncludeTheCurrentTimeColonText() As String
            Get
                Return ResourceManager.GetString("IncludeTheCurrentTimeColonText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Ищет локализованную строку, похожую на Include the current weather report:.
        '''</summary>
        Public Shared ReadOnly Property IncludeTheCurrentWeatherReportColonText() As String
            Get
                Return ResourceManager.GetString("IncludeTheCurrentWeatherReportColonText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Ищет локализованную строку, похожую на Indicates that this phrase starts with either the station name or tagline.
        '''</summary>
        Public Shared ReadOnly Property IndicatesThatThisPhraseStartsWithEitherTheStationNameOrTaglineTooltip() As String
            Get
                Return ResourceManager.GetString("IndicatesThatThisPhraseStartsWithEitherTheStationNameOrTaglineTooltip", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Ищет локализованную строку, похожую на Info from Songfacts cannot be rewritten by AI (remove the quote and then add it back in).
        '''</summary>
        Public Shared ReadOnly Property InfoFromSongfactsCannotBeRewrittenByAIRemoveTheQuoteAndThenAddItBackInText() As String
            Get
                Return ResourceManager.GetString("InfoFromSongfactsCannotBeRewrittenByAIRemoveTheQuoteAndThenAddItBackInText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Ищет локализованную строку, похожую на Insert a BREAKNOTE from the AIthe Futuri Audio AI / Aiservice..
        '''</summary>
        Public Shared ReadOnly Property InsertABreaknoteFromTheFuturiAudioAiServiceTooltip() As String
            Get
                Return ResourceManager.GetString("InsertABreaknoteFromTheFuturiAudioAiServiceTooltip", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Ищет локализованную строку, похожую на Insert a placeholder for a live read script file.
        '''</summary>
        Public Shared ReadOnly Property InsertAPlaceholderForALiveReadScriptFileTooltip() As String
            Get
                Return ResourceManager.GetString("InsertAPlaceholderForALiveReadScriptFileTooltip", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Ищет локализованную строку, похожую на Language:.
        '''</summary>
        Public Shared ReadOnly Property LanguageColonText() As String
            Get
                Return ResourceManager.GetString("LanguageColonText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Ищет локализованную строку, похожую на You must enter a script before it can be re-written using AI.
        '''</summary>
        Public Shared ReadOnly Property MustEnterAScriptBeforeItCanBeReWrittenUsingAIText() As String
            Get
                Return ResourceManager.GetString("MustEnterAScriptBeforeItCanBeReWrittenUsingAIText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Ищет локализованную строку, похожую на Myriad has created an AI VoiceLink in {0} hour for {1}.
        '''</summary>
        Public Shared ReadOnly Property MyriadHasCreatedAnAiVoiceLinkIn0HourFor1Text() As String
            Get
                Return ResourceManager.GetString("MyriadHasCreatedAnAiVoiceLinkIn0HourFor1Text", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Ищет локализованную строку, похожую на Myriad has created an AI VoiceLink script in {0} hour for {1}.
        '''</summary>
        Public Shared ReadOnly Property MyriadHasCreatedAnAiVoiceLinkScriptIn0HourFor1Text() As String
            Get
                Return ResourceManager.GetString("MyriadHasCreatedAnAiVoiceLinkScriptIn0HourFor1Text", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Ищет локализованную строку, похожую на Myriad has failed to create an AI VoiceLink in {0} hour for {1}.
        '''</summary>
        Public Shared ReadOnly Property MyriadHasFailedToCreateAnAiVoiceLinkIn0HourFor1Text() As String
            Get
                Return ResourceManager.GetString("MyriadHasFailedToCreateAnAiVoiceLinkIn0HourFor1Text", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Ищет локализованную строку, похожую на Myriad has failed to create an AI VoiceLink script in {0} hour for {1}.
        '''</summary>
        Public Shared ReadOnly Property MyriadHasFailedToCreateAnAiVoiceLinkScriptIn0HourFor1Text() As String
            Get
                Return ResourceManager.GetString("MyriadHasFailedToCreateAnAiVoiceLinkScriptIn0HourFor1Text", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Ищет локализованную строку, похожую на Myriad uses list phrases to build AI VoiceLinks.  These consist of separate phrases for Station and Previous and Next item..
        '''</summary>
        Public Shared ReadOnly Property MyriadUsesListPhrasesToBuildAiVoiceLinksTheseConsistSeparatePhrasesForStationPreviousItemNextItemText() As String
            Get
                Return ResourceManager.GetString("MyriadUsesListPhrasesToBuildAiVoiceLinksTheseConsistSeparatePhrasesForStationPreviousIte" &
                        "mNextItemText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Ищет локализованную строку, похожую на Next Item&apos;s Phrases (Optional).
        '''</summary>
        Public Shared ReadOnly Property NextItemsPhrasesText() As String
            Get
                Return ResourceManager.GetString("NextItemsPhrasesText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Ищет локализованную строку, похожую на No AI VoiceLink voice settings have been found..
        '''</summary>
        Public Shared ReadOnly Property NoAiVoiceLinkSettingsFoundText() As String
            Get
                Return ResourceManager.GetString("NoAiVoiceLinkSettingsFoundText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Ищет локализованную строку, похожую на No Audio AI BREAKNOTE information was provided.
        '''</summary>
        Public Shared ReadOnly Property NoAudioAiBreaknoteInformationWasProvidedText() As String
            Get
                Return ResourceManager.GetString("NoAudioAiBreaknoteInformationWasProvidedText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Ищет локализованную строку, похожую на Phrase script:.
        '''</summary>
        Public Shared ReadOnly Property PhraseScriptText() As String
            Get
                Return ResourceManager.GetString("PhraseScriptText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Ищет локализованную строку, похожую на Populate script.
        '''</summary>
        Public Shared ReadOnly Property PopulateScriptText() As String
            Get
                Return ResourceManager.GetString("PopulateScriptText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Ищет локализованную строку, похожую на Presentation style keywords for AI (GPT) script:.
        '''</summary>
        Public Shared ReadOnly Property PresentationStyleKeywordsForAIGPTScriptColonText() As String
            Get
                Return ResourceManager.GetString("PresentationStyleKeywordsForAIGPTScriptColonText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Ищет локализованную строку, похожую на Previous Item&apos;s Phrases (Optional).
        '''</summary>
        Public Shared ReadOnly Property PreviousItemPhrasesText() As String
            Get
                Return ResourceManager.GetString("PreviousItemPhrasesText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Ищет локализованную строку, похожую на Reading AI VoiceLink information from user history to create report.
        '''</summary>
        Public Shared ReadOnly Property ReadingAiVoiceLinkInformationFromUserHistoryToCreateReportText() As String
            Get
                Return ResourceManager.GetString("ReadingAiVoiceLinkInformationFromUserHistoryToCreateReportText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Ищет локализованную строку, похожую на Received GenerateAiVoiceLink message for Station &apos;{0}&apos; to generate AIVoiceLink for &lt;{1}&gt;.
        '''</summary>
        Public Shared ReadOnly Property ReceivedGenerateAiVoiceLinkMessageForStationToGenerateAiVoiceLinkForLogItemText() As String
            Get
                Return ResourceManager.GetString("ReceivedGenerateAiVoiceLinkMessageForStationToGenerateAiVoiceLinkForLogItemText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Ищет локализованную строку, похожую на Received GenerateAiVoiceLink message for Station &apos;{0}&apos; to generate AIVoiceLink from {1} to {2}.
        '''</summary>
        Public Shared ReadOnly Property ReceivedGenerateAiVoiceLinkMessageForStationToGenerateAiVoiceLinkFromUtcToUtcText() As String
            Get
                Return ResourceManager.GetString("ReceivedGenerateAiVoiceLinkMessageForStationToGenerateAiVoiceLinkFromUtcToUtcText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Ищет локализованную строку, похожую на Reset to Auto-Generated.
        '''</summary>
        Public Shared ReadOnly Property ResetToAutoGeneratedText() As String
            Get
                Return ResourceManager.GetString("ResetToAutoGeneratedText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Ищет локализованную строку, похожую на Re-write using AI (GPT).
        '''</summary>
        Public Shared ReadOnly Property RewriteUsingAIGPTText() As String
            Get
                Return ResourceManager.GetString("RewriteUsingAIGPTText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Ищет локализованную строку, похожую на Script needs to be fully generated before it can be rewritten.  Do this now?.
        '''</summary>
        Public Shared ReadOnly Property ScriptNeedsToBeFullyGeneratedBeforeItCanBeRewrittenDoThisNowQuestion() As String
            Get
                Return ResourceManager.GetString("ScriptNeedsToBeFullyGeneratedBeforeItCanBeRewrittenDoThisNowQuestion", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Ищет локализованную строку, похожую на Selected Voice:.
        '''</summary>
        Public Shared ReadOnly Property SelectedVoiceText() As String
            Get
                Return ResourceManager.GetString("SelectedVoiceText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Ищет локализованную строку, похожую на Sending the request to the AI service to re-write the script at Futuri ....
        '''</summary>
        Public Shared ReadOnly Property SendingTheRequestToTheAIServiceToReWriteTheScriptText() As String
            Get
                Return ResourceManager.GetString("SendingTheRequestToTheAIServiceToReWriteTheScriptText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Ищет локализованную строку, похожую на Separate AI generation already in progress for Station &apos;{0}&apos; for overlapping hours.
        '''</summary>
        Public Shared ReadOnly Property SeparateAiGenerationAlreadyInProgressForStation0ForOverlappingHoursText() As String
            Get
                Return ResourceManager.GetString("SeparateAiGenerationAlreadyInProgressForStation0ForOverlappingHoursText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Ищет локализованную строку, похожую на Set the approximate max number of words to generate:.
        '''</summary>
        Public Shared ReadOnly Property SetTheApproximateMaxNumberOfWordsToGenerateColonText() As String
            Get
                Return ResourceManager.GetString("SetTheApproximateMaxNumberOfWordsToGenerateColonText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Ищет локализованную строку, похожую на Starts With Station.
        '''</summary>
        Public Shared ReadOnly Property StartsWithStationText() As String
            Get
                Return ResourceManager.GetString("StartsWithStationText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Ищет локализованную строку, похожую на Station phrases (optional):.
        '''</summary>
        Public Shared ReadOnly Property StationPhrasesColonText() As String
            Get
                Return ResourceManager.GetString("StationPhrasesColonText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Ищет локализованную строку, похожую на Station Phrases (Optional).
        '''</summary>
        Public Shared ReadOnly Property StationPhrasesText() As String
            Get
                Return ResourceManager.GetString("StationPhrasesText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Ищет локализованную строку, похожую на Style:.
        '''</summary>
        Public Shared ReadOnly Property StyleColonText() As String
            Get
                Return ResourceManager.GetString("StyleColonText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Ищет локализованную строку, похожую на There is already a Start/Next item in this VoiceLink.
        '''</summary>
        Public Shared ReadOnly Property ThereIsAlreadyAStartNextItemInThisVoiceLinkText() As String
            Get
                Return ResourceManager.GetString("ThereIsAlreadyAStartNextItemInThisVoiceLinkText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Ищет локализованную строку, похожую на This Station is not enabled to use Futuri Audio AI.
        '''</summary>
        Public Shared ReadOnly Property ThisStationNotEnabledToUseFuturiAudioAiText() As String
            Get
                Return ResourceManager.GetString("ThisStationNotEnabledToUseFuturiAudioAiText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Ищет локализованную строку, похожую на Undo rewrite.
        '''</summary>
        Public Shared ReadOnly Property UndoRewriteText() As String
            Get
                Return ResourceManager.GetString("UndoRewriteText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Ищет локализованную строку, похожую на Voice:.
        '''</summary>
        Public Shared ReadOnly Property VoiceColonText() As String
            Get
                Return ResourceManager.GetString("VoiceColonText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Ищет локализованную строку, похожую на Voice name:.
        '''</summary>
        Public Shared ReadOnly Property VoiceNameColonText() As String
            Get
                Return ResourceManager.GetString("VoiceNameColonText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Ищет локализованную строку, похожую на Voice options:.
        '''</summary>
        Public Shared ReadOnly Property VoiceOptionsColonText() As String
            Get
                Return ResourceManager.GetString("VoiceOptionsColonText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Ищет локализованную строку, похожую на Voice Settings.
        '''</summary>
        Public Shared ReadOnly Property VoiceSettingsText() As String
            Get
                Return ResourceManager.GetString("VoiceSettingsText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Ищет локализованную строку, похожую на Voice similarity:.
        '''</summary>
        Public Shared ReadOnly Property VoiceSimilarityColonText() As String
            Get
                Return ResourceManager.GetString("VoiceSimilarityColonText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Ищет локализованную строку, похожую на Voice speed:.
        '''</summary>
        Public Shared ReadOnly Property VoiceSpeedColonText() As String
            Get
                Return ResourceManager.GetString("VoiceSpeedColonText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Ищет локализованную строку, похожую на Voice stability:.
        '''</summary>
        Public Shared ReadOnly Property VoiceStabilityColonText() As String
            Get
                Return ResourceManager.GetString("VoiceStabilityColonText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Ищет локализованную строку, похожую на Voice Track Processing.
        '''</summary>
        Public Shared ReadOnly Property VoiceTrackProcessingText() As String
            Get
                Return ResourceManager.GetString("VoiceTrackProcessingText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Ищет локализованную строку, похожую на Words or phrases to add to the list:.
        '''</summary>
        Public Shared ReadOnly Property WordsOrPhrasesToAddToTheListColonText() As String
            Get
                Return ResourceManager.GetString("WordsOrPhrasesToAddToTheListColonText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Ищет локализованную строку, похожую на You must enter a phrase script for each Next Item phrase.
        '''</summary>
        Public Shared ReadOnly Property YouMustEnterAPhraseScriptForEachNextItemPhraseText() As String
            Get
                Return ResourceManager.GetString("YouMustEnterAPhraseScriptForEachNextItemPhraseText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Ищет локализованную строку, похожую на You must enter a phrase script for each Previous Item phrase.
        '''</summary>
        Public Shared ReadOnly Property YouMustEnterAPhraseScriptForEachPreviousItemPhraseText() As String
            Get
                Return ResourceManager.GetString("YouMustEnterAPhraseScriptForEachPreviousItemPhraseText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Ищет локализованную строку, похожую на You must enter a phrase script for each Station phrase.
        '''</summary>
        Public Shared ReadOnly Property YouMustEnterAPhraseScriptForEachStationPhraseText() As String
            Get
                Return ResourceManager.GetString("YouMustEnterAPhraseScriptForEachStationPhraseText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Ищет локализованную строку, похожую на You need to either enter a script for the VoiceLink or reset to Auto-Generated.
        '''</summary>
        Public Shared ReadOnly Property YouNeedToEitherEnterAScriptForTheVoiceLinkOrResetToAutoGeneratedText() As String
            Get
                Return ResourceManager.GetString("YouNeedToEitherEnterAScriptForTheVoiceLinkOrResetToAutoGeneratedText", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
