Option Strict On
Option Explicit On


Namespace My.Resources
    
    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "18.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Public Class MediaResources
        
        Private Shared resourceMan As Global.System.Resources.ResourceManager
        
        Private Shared resourceCulture As Global.System.Globalization.CultureInfo
        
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
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("GaldeLio.MyriadMediaEngineCore6.MediaResources", GetType(MediaResources).Assembly)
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
        
        Public Shared ReadOnly Property AddingDurationOfTitleText() As String
            Get
                Return ResourceManager.GetString("AddingDurationOfTitleText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddingItemTitleToTheMixedAudioText() As String
            Get
                Return ResourceManager.GetString("AddingItemTitleToTheMixedAudioText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddSelectionAsLoopText() As String
            Get
                Return ResourceManager.GetString("AddSelectionAsLoopText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddSelectionAsLoopToolTip() As String
            Get
                Return ResourceManager.GetString("AddSelectionAsLoopToolTip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AdvancedTabCaption() As String
            Get
                Return ResourceManager.GetString("AdvancedTabCaption", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AllocationOfSoundDevicesToPlayersColonText() As String
            Get
                Return ResourceManager.GetString("AllocationOfSoundDevicesToPlayersColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AlwaysSendAllItemsPlayedInThisPlayerToOcpText() As String
            Get
                Return ResourceManager.GetString("AlwaysSendAllItemsPlayedInThisPlayerToOcpText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AppWasCreatedUsingUnlicensedVersionGaldeLioMediaEngineText() As String
            Get
                Return ResourceManager.GetString("AppWasCreatedUsingUnlicensedVersionGaldeLioMediaEngineText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AreYouSureYouWantToCloseMediaEngineHostPromptText() As String
            Get
                Return ResourceManager.GetString("AreYouSureYouWantToCloseMediaEngineHostPromptText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AssignNowText() As String
            Get
                Return ResourceManager.GetString("AssignNowText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AtLeastOneMediaItemInAPlayerText() As String
            Get
                Return ResourceManager.GetString("AtLeastOneMediaItemInAPlayerText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AttemptingToConnectToEventsStreamInMediaEngineHostText() As String
            Get
                Return ResourceManager.GetString("AttemptingToConnectToEventsStreamInMediaEngineHostText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AttemptingToSetMaxPlayersLessThanMinPlayersText() As String
            Get
                Return ResourceManager.GetString("AttemptingToSetMaxPlayersLessThanMinPlayersText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AttributeTypeText() As String
            Get
                Return ResourceManager.GetString("AttributeTypeText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AudioBufferSizeColonText() As String
            Get
                Return ResourceManager.GetString("AudioBufferSizeColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AudioSettingsInitialisationText() As String
            Get
                Return ResourceManager.GetString("AudioSettingsInitialisationText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AutoExtroText() As String
            Get
                Return ResourceManager.GetString("AutoExtroText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AutoExtroToolTip() As String
            Get
                Return ResourceManager.GetString("AutoExtroToolTip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AutoHookPlayItemsHookText() As String
            Get
                Return ResourceManager.GetString("AutoHookPlayItemsHookText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AutohookSettingsText() As String
            Get
                Return ResourceManager.GetString("AutohookSettingsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AutomaticallyAssignSuitableDevicesToPlayersText() As String
            Get
                Return ResourceManager.GetString("AutomaticallyAssignSuitableDevicesToPlayersText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AutoPlayerPlaybackText() As String
            Get
                Return ResourceManager.GetString("AutoPlayerPlaybackText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property BGDarkText() As String
            Get
                Return ResourceManager.GetString("BGDarkText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property BurnoutColonText() As String
            Get
                Return ResourceManager.GetString("BurnoutColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property BurnoutNameText() As String
            Get
                Return ResourceManager.GetString("BurnoutNameText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property BurnoutText() As String
            Get
                Return ResourceManager.GetString("BurnoutText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CallingRemotePlayerEngine0ToAddFadeInstructionStartAt1Over2ReferenceText() As String
            Get
                Return ResourceManager.GetString("CallingRemotePlayerEngine0ToAddFadeInstructionStartAt1Over2ReferenceText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CallingRemotePlayerEngine0ToAddFadetoInstructionStartAt1Over2ReferenceText() As String
            Get
                Return ResourceManager.GetString("CallingRemotePlayerEngine0ToAddFadetoInstructionStartAt1Over2ReferenceText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CallingRemotePlayerEngine0ToAddVolumeChangeColonText() As String
            Get
                Return ResourceManager.GetString("CallingRemotePlayerEngine0ToAddVolumeChangeColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CallingRemotePlayerEngine0ToClearListText() As String
            Get
                Return ResourceManager.GetString("CallingRemotePlayerEngine0ToClearListText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CallingRemotePlayerEngine0ToCloseText() As String
            Get
                Return ResourceManager.GetString("CallingRemotePlayerEngine0ToCloseText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CallingRemotePlayerEngine0ToCueAnItemSegment12Text() As String
            Get
                Return ResourceManager.GetString("CallingRemotePlayerEngine0ToCueAnItemSegment12Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CallingRemotePlayerEngine0ToCueAnItemText() As String
            Get
                Return ResourceManager.GetString("CallingRemotePlayerEngine0ToCueAnItemText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CallingRemotePlayerEngine0ToCueListText() As String
            Get
                Return ResourceManager.GetString("CallingRemotePlayerEngine0ToCueListText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CallingRemotePlayerEngine0ToExitCurrentLoopText() As String
            Get
                Return ResourceManager.GetString("CallingRemotePlayerEngine0ToExitCurrentLoopText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CallingRemotePlayerEngine0ToGetVolumeChangeReferencesText() As String
            Get
                Return ResourceManager.GetString("CallingRemotePlayerEngine0ToGetVolumeChangeReferencesText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CallingRemotePlayerEngine0ToGetVolumeChangesText() As String
            Get
                Return ResourceManager.GetString("CallingRemotePlayerEngine0ToGetVolumeChangesText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CallingRemotePlayerEngine0ToMuteOutputText() As String
            Get
                Return ResourceManager.GetString("CallingRemotePlayerEngine0ToMuteOutputText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CallingRemotePlayerEngine0ToPauseText() As String
            Get
                Return ResourceManager.GetString("CallingRemotePlayerEngine0ToPauseText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CallingRemotePlayerEngine0ToPlayAnItemSegment12Text() As String
            Get
                Return ResourceManager.GetString("CallingRemotePlayerEngine0ToPlayAnItemSegment12Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CallingRemotePlayerEngine0ToPlayAnItemText() As String
            Get
                Return ResourceManager.GetString("CallingRemotePlayerEngine0ToPlayAnItemText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CallingRemotePlayerEngine0ToPlayText() As String
            Get
                Return ResourceManager.GetString("CallingRemotePlayerEngine0ToPlayText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CallingRemotePlayerEngine0ToRecueText() As String
            Get
                Return ResourceManager.GetString("CallingRemotePlayerEngine0ToRecueText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CallingRemotePlayerEngine0ToRemovePositionNotificationColonText() As String
            Get
                Return ResourceManager.GetString("CallingRemotePlayerEngine0ToRemovePositionNotificationColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CallingRemotePlayerEngine0ToRequestToStartNextItemText() As String
            Get
                Return ResourceManager.GetString("CallingRemotePlayerEngine0ToRequestToStartNextItemText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CallingRemotePlayerEngine0ToSeekactualpercentasyncText() As String
            Get
                Return ResourceManager.GetString("CallingRemotePlayerEngine0ToSeekactualpercentasyncText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CallingRemotePlayerEngine0ToSeekactualpositionText() As String
            Get
                Return ResourceManager.GetString("CallingRemotePlayerEngine0ToSeekactualpositionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CallingRemotePlayerEngine0ToSeekAnItemToText() As String
            Get
                Return ResourceManager.GetString("CallingRemotePlayerEngine0ToSeekAnItemToText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CallingRemotePlayerEngine0ToSeekpercentasyncText() As String
            Get
                Return ResourceManager.GetString("CallingRemotePlayerEngine0ToSeekpercentasyncText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CallingRemotePlayerEngine0ToSeekpositionText() As String
            Get
                Return ResourceManager.GetString("CallingRemotePlayerEngine0ToSeekpositionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CallingRemotePlayerEngine0ToSetcurrentvolume1Text() As String
            Get
                Return ResourceManager.GetString("CallingRemotePlayerEngine0ToSetcurrentvolume1Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CallingRemotePlayerEngine0ToSetdefaultvolume1Text() As String
            Get
                Return ResourceManager.GetString("CallingRemotePlayerEngine0ToSetdefaultvolume1Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CallingRemotePlayerEngine0ToSetpreviewmodeColonText() As String
            Get
                Return ResourceManager.GetString("CallingRemotePlayerEngine0ToSetpreviewmodeColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CallingRemotePlayerEngine0ToSetvolumescalefactor1Text() As String
            Get
                Return ResourceManager.GetString("CallingRemotePlayerEngine0ToSetvolumescalefactor1Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CallingRemotePlayerEngine0ToUnmuteOutputText() As String
            Get
                Return ResourceManager.GetString("CallingRemotePlayerEngine0ToUnmuteOutputText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CategorySummariesForStationText() As String
            Get
                Return ResourceManager.GetString("CategorySummariesForStationText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ChangeMyriadDatabaseText() As String
            Get
                Return ResourceManager.GetString("ChangeMyriadDatabaseText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ChangeToAutoFadeModeMenuText() As String
            Get
                Return ResourceManager.GetString("ChangeToAutoFadeModeMenuText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ChangeToLiveModeMenuText() As String
            Get
                Return ResourceManager.GetString("ChangeToLiveModeMenuText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ClearViewToolTip() As String
            Get
                Return ResourceManager.GetString("ClearViewToolTip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ClosePlayerMenuValueText() As String
            Get
                Return ResourceManager.GetString("ClosePlayerMenuValueText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CommandPurposeColonText() As String
            Get
                Return ResourceManager.GetString("CommandPurposeColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CommaTotalLengthStringFormatText() As String
            Get
                Return ResourceManager.GetString("CommaTotalLengthStringFormatText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ConfiguredOnMediaEngineHostParenthesesText() As String
            Get
                Return ResourceManager.GetString("ConfiguredOnMediaEngineHostParenthesesText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ConnectedBackToCallerAppVersionText() As String
            Get
                Return ResourceManager.GetString("ConnectedBackToCallerAppVersionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ConnectingBackToCallerValueText() As String
            Get
                Return ResourceManager.GetString("ConnectingBackToCallerValueText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ConnectingBackToMyriadPlayoutInstanceText() As String
            Get
                Return ResourceManager.GetString("ConnectingBackToMyriadPlayoutInstanceText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ConnectingToRemoteMediaEngineText() As String
            Get
                Return ResourceManager.GetString("ConnectingToRemoteMediaEngineText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CouldNotDetermineConnectingClientsAddressErrorText() As String
            Get
                Return ResourceManager.GetString("CouldNotDetermineConnectingClientsAddressErrorText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CreatingFileText() As String
            Get
                Return ResourceManager.GetString("CreatingFileText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CreatingMediaPlayersMediaEngineNotCreatedErrorText() As String
            Get
                Return ResourceManager.GetString("CreatingMediaPlayersMediaEngineNotCreatedErrorText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CreatingMediaPlayersNoProfileErrorText() As String
            Get
                Return ResourceManager.GetString("CreatingMediaPlayersNoProfileErrorText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CreatingTheFileToMixdownToText() As String
            Get
                Return ResourceManager.GetString("CreatingTheFileToMixdownToText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CropAllBeforeLoopText() As String
            Get
                Return ResourceManager.GetString("CropAllBeforeLoopText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CueInFirstAvailablePlayerText() As String
            Get
                Return ResourceManager.GetString("CueInFirstAvailablePlayerText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CueItemWithCtrlShiftPText() As String
            Get
                Return ResourceManager.GetString("CueItemWithCtrlShiftPText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CueText() As String
            Get
                Return ResourceManager.GetString("CueText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CurrentColonText() As String
            Get
                Return ResourceManager.GetString("CurrentColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CurrentPositionColonText() As String
            Get
                Return ResourceManager.GetString("CurrentPositionColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DatabaseColonText() As String
            Get
                Return ResourceManager.GetString("DatabaseColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DeletingTheExistingFileValueText() As String
            Get
                Return ResourceManager.GetString("DeletingTheExistingFileValueText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DeviceText() As String
            Get
                Return ResourceManager.GetString("DeviceText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DiagnosticLoggingLevelColonText() As String
            Get
                Return ResourceManager.GetString("DiagnosticLoggingLevelColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DisplayOnlyShowingConfigFromRemoteHostText() As String
            Get
                Return ResourceManager.GetString("DisplayOnlyShowingConfigFromRemoteHostText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DragMediaItemHereCaptionText() As String
            Get
                Return ResourceManager.GetString("DragMediaItemHereCaptionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property EdirolUA101NotSetToUseSeparatedPortsRestartThisApplicationText() As String
            Get
                Return ResourceManager.GetString("EdirolUA101NotSetToUseSeparatedPortsRestartThisApplicationText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property EditAutohookText() As String
            Get
                Return ResourceManager.GetString("EditAutohookText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property EditMediaSyncMenuText() As String
            Get
                Return ResourceManager.GetString("EditMediaSyncMenuText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property EffectiveTimeRemainingShortText() As String
            Get
                Return ResourceManager.GetString("EffectiveTimeRemainingShortText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property EndMediaIdColonText() As String
            Get
                Return ResourceManager.GetString("EndMediaIdColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property EnergyColonText() As String
            Get
                Return ResourceManager.GetString("EnergyColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property EnergyLightText() As String
            Get
                Return ResourceManager.GetString("EnergyLightText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property EnergyModerateText() As String
            Get
                Return ResourceManager.GetString("EnergyModerateText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property EnergyNameText() As String
            Get
                Return ResourceManager.GetString("EnergyNameText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property EnergyStrongText() As String
            Get
                Return ResourceManager.GetString("EnergyStrongText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property EnergyText() As String
            Get
                Return ResourceManager.GetString("EnergyText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property EngineTypeColonText() As String
            Get
                Return ResourceManager.GetString("EngineTypeColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property EnsureMyriadHaveAccessToAtLeast2PlayersText() As String
            Get
                Return ResourceManager.GetString("EnsureMyriadHaveAccessToAtLeast2PlayersText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property EnterTheScriptForYourAutoVoiceLinkWatermarkText() As String
            Get
                Return ResourceManager.GetString("EnterTheScriptForYourAutoVoiceLinkWatermarkText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property EraColonText() As String
            Get
                Return ResourceManager.GetString("EraColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property EraText() As String
            Get
                Return ResourceManager.GetString("EraText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ExtroExplanationToolTip() As String
            Get
                Return ResourceManager.GetString("ExtroExplanationToolTip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ExtroLengthDurationText() As String
            Get
                Return ResourceManager.GetString("ExtroLengthDurationText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ExtroText() As String
            Get
                Return ResourceManager.GetString("ExtroText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property FailedToDeleteExistingMediaItemText() As String
            Get
                Return ResourceManager.GetString("FailedToDeleteExistingMediaItemText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property FailedToLoadMediaengineSettingsFromColon0Text() As String
            Get
                Return ResourceManager.GetString("FailedToLoadMediaengineSettingsFromColon0Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property FallbackListText() As String
            Get
                Return ResourceManager.GetString("FallbackListText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property FallbackMediaListClearedText() As String
            Get
                Return ResourceManager.GetString("FallbackMediaListClearedText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property FallbackMediaListSuppliedItemsText() As String
            Get
                Return ResourceManager.GetString("FallbackMediaListSuppliedItemsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property FallbackMediaListText() As String
            Get
                Return ResourceManager.GetString("FallbackMediaListText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property FallbackMediaListTriggeredItemsText() As String
            Get
                Return ResourceManager.GetString("FallbackMediaListTriggeredItemsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property FastForwardText() As String
            Get
                Return ResourceManager.GetString("FastForwardText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property FavouriteItemText() As String
            Get
                Return ResourceManager.GetString("FavouriteItemText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property FirstPlayerText() As String
            Get
                Return ResourceManager.GetString("FirstPlayerText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property GenderColon0Text() As String
            Get
                Return ResourceManager.GetString("GenderColon0Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property GenderColonText() As String
            Get
                Return ResourceManager.GetString("GenderColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property GenderText() As String
            Get
                Return ResourceManager.GetString("GenderText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property HookDurationStringFormatText() As String
            Get
                Return ResourceManager.GetString("HookDurationStringFormatText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property HookEndExplanationToolTip() As String
            Get
                Return ResourceManager.GetString("HookEndExplanationToolTip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property HookEndText() As String
            Get
                Return ResourceManager.GetString("HookEndText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property HookLengthColonText() As String
            Get
                Return ResourceManager.GetString("HookLengthColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property HookListText() As String
            Get
                Return ResourceManager.GetString("HookListText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property HookStartExplanationToolTip() As String
            Get
                Return ResourceManager.GetString("HookStartExplanationToolTip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property HookStartText() As String
            Get
                Return ResourceManager.GetString("HookStartText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property HookText() As String
            Get
                Return ResourceManager.GetString("HookText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property IfLogIsRunningJumpsToCurrentlyPlayingItemText() As String
            Get
                Return ResourceManager.GetString("IfLogIsRunningJumpsToCurrentlyPlayingItemText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property IntroEndExplanationToolTip() As String
            Get
                Return ResourceManager.GetString("IntroEndExplanationToolTip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property IntroEndText() As String
            Get
                Return ResourceManager.GetString("IntroEndText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property IntroMidExplanationToolTip() As String
            Get
                Return ResourceManager.GetString("IntroMidExplanationToolTip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property IntroStartExplanationToolTip() As String
            Get
                Return ResourceManager.GetString("IntroStartExplanationToolTip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property IntroStartText() As String
            Get
                Return ResourceManager.GetString("IntroStartText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property InvalidMediaIdText() As String
            Get
                Return ResourceManager.GetString("InvalidMediaIdText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ItemProgressText() As String
            Get
                Return ResourceManager.GetString("ItemProgressText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ItemTitlesColonText() As String
            Get
                Return ResourceManager.GetString("ItemTitlesColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ItemType0NotFoundDefaultingToSongText() As String
            Get
                Return ResourceManager.GetString("ItemType0NotFoundDefaultingToSongText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ItemTypeColonText() As String
            Get
                Return ResourceManager.GetString("ItemTypeColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ItemTypesText() As String
            Get
                Return ResourceManager.GetString("ItemTypesText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ItemTypeText() As String
            Get
                Return ResourceManager.GetString("ItemTypeText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property JumpBack24HoursCtrlShiftPageupText() As String
            Get
                Return ResourceManager.GetString("JumpBack24HoursCtrlShiftPageupText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property JumpForward24HoursCtrlShiftPagedownText() As String
            Get
                Return ResourceManager.GetString("JumpForward24HoursCtrlShiftPagedownText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property JumpToLoopEndToolTip() As String
            Get
                Return ResourceManager.GetString("JumpToLoopEndToolTip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property JumpToNowCtrlHomeTooltip() As String
            Get
                Return ResourceManager.GetString("JumpToNowCtrlHomeTooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property KeepLocalCachedCopyForDisasterRecoveryPurposesText() As String
            Get
                Return ResourceManager.GetString("KeepLocalCachedCopyForDisasterRecoveryPurposesText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property LastPlayerText() As String
            Get
                Return ResourceManager.GetString("LastPlayerText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property LastSyncedMediaIdColonText() As String
            Get
                Return ResourceManager.GetString("LastSyncedMediaIdColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property LastSyncedTimeColonText() As String
            Get
                Return ResourceManager.GetString("LastSyncedTimeColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property LessThanOneSecondText() As String
            Get
                Return ResourceManager.GetString("LessThanOneSecondText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property LinkCharacteristicsText() As String
            Get
                Return ResourceManager.GetString("LinkCharacteristicsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property LinkErasText() As String
            Get
                Return ResourceManager.GetString("LinkErasText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property LinkGendersText() As String
            Get
                Return ResourceManager.GetString("LinkGendersText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property LinkTagsText() As String
            Get
                Return ResourceManager.GetString("LinkTagsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property LinkTypesText() As String
            Get
                Return ResourceManager.GetString("LinkTypesText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ListItem0Of1Text() As String
            Get
                Return ResourceManager.GetString("ListItem0Of1Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property LoadedMediaengineSettingsFromColon0Text() As String
            Get
                Return ResourceManager.GetString("LoadedMediaengineSettingsFromColon0Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property LoadingMediaEngineEllipsisText() As String
            Get
                Return ResourceManager.GetString("LoadingMediaEngineEllipsisText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property LoadingMediaEngineHostSettingsEllipsisText() As String
            Get
                Return ResourceManager.GetString("LoadingMediaEngineHostSettingsEllipsisText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property LoadingMediaEngineProfileBecauseNoProfilenameWasSuppliedText() As String
            Get
                Return ResourceManager.GetString("LoadingMediaEngineProfileBecauseNoProfilenameWasSuppliedText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property LoadingMediaEngineText() As String
            Get
                Return ResourceManager.GetString("LoadingMediaEngineText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property LoadingTheMediaEngineBecauseNoProfileWasSuppliedErrorText() As String
            Get
                Return ResourceManager.GetString("LoadingTheMediaEngineBecauseNoProfileWasSuppliedErrorText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property LocalPlayersText() As String
            Get
                Return ResourceManager.GetString("LocalPlayersText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MainFunctionIsRequiredText() As String
            Get
                Return ResourceManager.GetString("MainFunctionIsRequiredText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ManuallyAssignEachPlayerASuitableDeviceText() As String
            Get
                Return ResourceManager.GetString("ManuallyAssignEachPlayerASuitableDeviceText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MarkLocalCachedCopyToBeDeletedAfter4DaysText() As String
            Get
                Return ResourceManager.GetString("MarkLocalCachedCopyToBeDeletedAfter4DaysText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MaxLoopCountToolTip() As String
            Get
                Return ResourceManager.GetString("MaxLoopCountToolTip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MaxLoopsColonText() As String
            Get
                Return ResourceManager.GetString("MaxLoopsColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MediaDevicesCaption() As String
            Get
                Return ResourceManager.GetString("MediaDevicesCaption", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MediaEndText() As String
            Get
                Return ResourceManager.GetString("MediaEndText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MediaEngineSettingsMenuText() As String
            Get
                Return ResourceManager.GetString("MediaEngineSettingsMenuText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MediaEngineStatusText() As String
            Get
                Return ResourceManager.GetString("MediaEngineStatusText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MediaHasNoExtroSetTooltip() As String
            Get
                Return ResourceManager.GetString("MediaHasNoExtroSetTooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MediaIdColonText() As String
            Get
                Return ResourceManager.GetString("MediaIdColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MediaIdText() As String
            Get
                Return ResourceManager.GetString("MediaIdText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MediaIdValueNotValidText() As String
            Get
                Return ResourceManager.GetString("MediaIdValueNotValidText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MediaIDValueParenthesesValueText() As String
            Get
                Return ResourceManager.GetString("MediaIDValueParenthesesValueText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MediaItemFromMediaGridMediaLibraryText() As String
            Get
                Return ResourceManager.GetString("MediaItemFromMediaGridMediaLibraryText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MediaItemNotFoundWithBracketsText() As String
            Get
                Return ResourceManager.GetString("MediaItemNotFoundWithBracketsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MediaItemsColonText() As String
            Get
                Return ResourceManager.GetString("MediaItemsColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MediaItemsText() As String
            Get
                Return ResourceManager.GetString("MediaItemsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MediaItemText() As String
            Get
                Return ResourceManager.GetString("MediaItemText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MediaListIsNotValidText() As String
            Get
                Return ResourceManager.GetString("MediaListIsNotValidText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MediaListMissingMediaItemText() As String
            Get
                Return ResourceManager.GetString("MediaListMissingMediaItemText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MediaListText() As String
            Get
                Return ResourceManager.GetString("MediaListText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MediaMissingTooltip() As String
            Get
                Return ResourceManager.GetString("MediaMissingTooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MediaOkTooltip() As String
            Get
                Return ResourceManager.GetString("MediaOkTooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MediaPlayersTabCaptionText() As String
            Get
                Return ResourceManager.GetString("MediaPlayersTabCaptionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MediaStartText() As String
            Get
                Return ResourceManager.GetString("MediaStartText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MediaStatusText() As String
            Get
                Return ResourceManager.GetString("MediaStatusText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MediaSyncHistoryText() As String
            Get
                Return ResourceManager.GetString("MediaSyncHistoryText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MediaSyncMenuText() As String
            Get
                Return ResourceManager.GetString("MediaSyncMenuText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MediaSyncSettingsText() As String
            Get
                Return ResourceManager.GetString("MediaSyncSettingsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MediaSyncStatusText() As String
            Get
                Return ResourceManager.GetString("MediaSyncStatusText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MediaSyncText() As String
            Get
                Return ResourceManager.GetString("MediaSyncText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MediaToSyncColonText() As String
            Get
                Return ResourceManager.GetString("MediaToSyncColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MediaWallBrowserMenuText() As String
            Get
                Return ResourceManager.GetString("MediaWallBrowserMenuText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MediaWallBrowserText() As String
            Get
                Return ResourceManager.GetString("MediaWallBrowserText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MissingOrInvalidMediaIdText() As String
            Get
                Return ResourceManager.GetString("MissingOrInvalidMediaIdText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MoodColonText() As String
            Get
                Return ResourceManager.GetString("MoodColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MoodNameText() As String
            Get
                Return ResourceManager.GetString("MoodNameText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MoodText() As String
            Get
                Return ResourceManager.GetString("MoodText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MovesDisplayDownToSameHourOnNextDayText() As String
            Get
                Return ResourceManager.GetString("MovesDisplayDownToSameHourOnNextDayText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MovesDisplayUpToSameHourOnPreviousDayText() As String
            Get
                Return ResourceManager.GetString("MovesDisplayUpToSameHourOnPreviousDayText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MyriadMediaEngineHostStatusMenuText() As String
            Get
                Return ResourceManager.GetString("MyriadMediaEngineHostStatusMenuText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NextHourStartCtrlPageDownTooltip() As String
            Get
                Return ResourceManager.GetString("NextHourStartCtrlPageDownTooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NextHourStartTooltip() As String
            Get
                Return ResourceManager.GetString("NextHourStartTooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NoMediaEngineFoundText() As String
            Get
                Return ResourceManager.GetString("NoMediaEngineFoundText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NoMediaIdSpecifiedText() As String
            Get
                Return ResourceManager.GetString("NoMediaIdSpecifiedText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NudgeTimingPointEarlierToolTip() As String
            Get
                Return ResourceManager.GetString("NudgeTimingPointEarlierToolTip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NudgeTimingPointLaterToolTip() As String
            Get
                Return ResourceManager.GetString("NudgeTimingPointLaterToolTip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NumberHooksToPlayColonText() As String
            Get
                Return ResourceManager.GetString("NumberHooksToPlayColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NumberOfPlayersColonText() As String
            Get
                Return ResourceManager.GetString("NumberOfPlayersColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NumberOfRecordersColonText() As String
            Get
                Return ResourceManager.GetString("NumberOfRecordersColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NumMediaPlayersColonText() As String
            Get
                Return ResourceManager.GetString("NumMediaPlayersColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OffRecommendedText() As String
            Get
                Return ResourceManager.GetString("OffRecommendedText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OncePressedViewWillFollowLogPlaybackText() As String
            Get
                Return ResourceManager.GetString("OncePressedViewWillFollowLogPlaybackText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OnlyPlayListIfAllPlayableText() As String
            Get
                Return ResourceManager.GetString("OnlyPlayListIfAllPlayableText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OpeningMediaItemIntoPlayer0Text() As String
            Get
                Return ResourceManager.GetString("OpeningMediaItemIntoPlayer0Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OpenMediaInPreviewViewText() As String
            Get
                Return ResourceManager.GetString("OpenMediaInPreviewViewText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OverallEndExplanationToolTip() As String
            Get
                Return ResourceManager.GetString("OverallEndExplanationToolTip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OverallLengthExplanationToolTip() As String
            Get
                Return ResourceManager.GetString("OverallLengthExplanationToolTip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OverallStartExplanationToolTip() As String
            Get
                Return ResourceManager.GetString("OverallStartExplanationToolTip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PauseText() As String
            Get
                Return ResourceManager.GetString("PauseText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PlayedSectionText() As String
            Get
                Return ResourceManager.GetString("PlayedSectionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PlayedText() As String
            Get
                Return ResourceManager.GetString("PlayedText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PlayerBreakIndexText() As String
            Get
                Return ResourceManager.GetString("PlayerBreakIndexText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PlayerGroupIndexText() As String
            Get
                Return ResourceManager.GetString("PlayerGroupIndexText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PlayerPreviewText() As String
            Get
                Return ResourceManager.GetString("PlayerPreviewText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PlayersMenuText() As String
            Get
                Return ResourceManager.GetString("PlayersMenuText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PlayerUsageOrderText() As String
            Get
                Return ResourceManager.GetString("PlayerUsageOrderText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PlayerValueText() As String
            Get
                Return ResourceManager.GetString("PlayerValueText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PlayFromTimingPointToolTip() As String
            Get
                Return ResourceManager.GetString("PlayFromTimingPointToolTip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PlayHookText() As String
            Get
                Return ResourceManager.GetString("PlayHookText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PlayHookToolTip() As String
            Get
                Return ResourceManager.GetString("PlayHookToolTip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PlayInFirstAvailablePlayerText() As String
            Get
                Return ResourceManager.GetString("PlayInFirstAvailablePlayerText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PlayIntroText() As String
            Get
                Return ResourceManager.GetString("PlayIntroText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PlayIntroToolTip() As String
            Get
                Return ResourceManager.GetString("PlayIntroToolTip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PlayItemWithCtrlPText() As String
            Get
                Return ResourceManager.GetString("PlayItemWithCtrlPText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PlayLogItemStartedAtTimeText() As String
            Get
                Return ResourceManager.GetString("PlayLogItemStartedAtTimeText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PlayLogsPendingColonText() As String
            Get
                Return ResourceManager.GetString("PlayLogsPendingColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PlayText() As String
            Get
                Return ResourceManager.GetString("PlayText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PleaseSelectTheArtistFromTheFollowingListColonText() As String
            Get
                Return ResourceManager.GetString("PleaseSelectTheArtistFromTheFollowingListColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PleaseSelectTheArtistGroupColonText() As String
            Get
                Return ResourceManager.GetString("PleaseSelectTheArtistGroupColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PleaseSelectTheItemTitleFromTheFollowingListColonText() As String
            Get
                Return ResourceManager.GetString("PleaseSelectTheItemTitleFromTheFollowingListColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PrearingPlayersBasedOnStateInformationFromMediaEngineHostText() As String
            Get
                Return ResourceManager.GetString("PrearingPlayersBasedOnStateInformationFromMediaEngineHostText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PreviewHookText() As String
            Get
                Return ResourceManager.GetString("PreviewHookText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PreviewIntroText() As String
            Get
                Return ResourceManager.GetString("PreviewIntroText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PreviewItemText() As String
            Get
                Return ResourceManager.GetString("PreviewItemText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PreviousHourStartCtrlPageUpTooltip() As String
            Get
                Return ResourceManager.GetString("PreviousHourStartCtrlPageUpTooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PreviousHourStartTooltip() As String
            Get
                Return ResourceManager.GetString("PreviousHourStartTooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PrimaryAndSecondaryCategoryText() As String
            Get
                Return ResourceManager.GetString("PrimaryAndSecondaryCategoryText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PrimaryCategoryColonText() As String
            Get
                Return ResourceManager.GetString("PrimaryCategoryColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PrimaryCategoryText() As String
            Get
                Return ResourceManager.GetString("PrimaryCategoryText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PrimaryColonText() As String
            Get
                Return ResourceManager.GetString("PrimaryColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ProcessingTheAddPositionNotificationRequestText() As String
            Get
                Return ResourceManager.GetString("ProcessingTheAddPositionNotificationRequestText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ProcessingTheClearFallbackListRequestText() As String
            Get
                Return ResourceManager.GetString("ProcessingTheClearFallbackListRequestText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ProcessingTheCompleteActiveLoopRequestText() As String
            Get
                Return ResourceManager.GetString("ProcessingTheCompleteActiveLoopRequestText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ProcessingTheCueItemRequestText() As String
            Get
                Return ResourceManager.GetString("ProcessingTheCueItemRequestText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ProcessingTheCueItemSegmentRequestText() As String
            Get
                Return ResourceManager.GetString("ProcessingTheCueItemSegmentRequestText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ProcessingTheCueListRequestText() As String
            Get
                Return ResourceManager.GetString("ProcessingTheCueListRequestText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ProcessingTheListClearItemsRequestText() As String
            Get
                Return ResourceManager.GetString("ProcessingTheListClearItemsRequestText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ProcessingThePlayItemRequestText() As String
            Get
                Return ResourceManager.GetString("ProcessingThePlayItemRequestText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ProcessingThePlayItemSegmentRequestText() As String
            Get
                Return ResourceManager.GetString("ProcessingThePlayItemSegmentRequestText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ProcessingThePlayNextListItemRequestText() As String
            Get
                Return ResourceManager.GetString("ProcessingThePlayNextListItemRequestText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ProcessingTheRemovePositionNotificationRequestText() As String
            Get
                Return ResourceManager.GetString("ProcessingTheRemovePositionNotificationRequestText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ProcessingTheRemoveVolumeChangeRequestText() As String
            Get
                Return ResourceManager.GetString("ProcessingTheRemoveVolumeChangeRequestText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ProcessingTheSeekActualPercentRequestText() As String
            Get
                Return ResourceManager.GetString("ProcessingTheSeekActualPercentRequestText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ProcessingTheSeekActualPositionRequestText() As String
            Get
                Return ResourceManager.GetString("ProcessingTheSeekActualPositionRequestText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ProcessingTheSeekItemRequestText() As String
            Get
                Return ResourceManager.GetString("ProcessingTheSeekItemRequestText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ProcessingTheSeekPercentRequestText() As String
            Get
                Return ResourceManager.GetString("ProcessingTheSeekPercentRequestText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ProcessingTheSeekPositionRequestText() As String
            Get
                Return ResourceManager.GetString("ProcessingTheSeekPositionRequestText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ProcessingTheSetFallbackMediaRequestText() As String
            Get
                Return ResourceManager.GetString("ProcessingTheSetFallbackMediaRequestText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ProcessingTheVolumeChangeRequestText() As String
            Get
                Return ResourceManager.GetString("ProcessingTheVolumeChangeRequestText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ReadingDrivesToDetermineBestLocationForMyriadsFilesText() As String
            Get
                Return ResourceManager.GetString("ReadingDrivesToDetermineBestLocationForMyriadsFilesText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ReadingListMediaItemsThatAreConnectedWithMediaId0Text() As String
            Get
                Return ResourceManager.GetString("ReadingListMediaItemsThatAreConnectedWithMediaId0Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ReadingListMediaItemsThatHave0AsListMemberText() As String
            Get
                Return ResourceManager.GetString("ReadingListMediaItemsThatHave0AsListMemberText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ReadingMediaRangesFromTheMyriadDatabaseErrorText() As String
            Get
                Return ResourceManager.GetString("ReadingMediaRangesFromTheMyriadDatabaseErrorText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ReadingPlayersStatesFromMediaEngineHostText() As String
            Get
                Return ResourceManager.GetString("ReadingPlayersStatesFromMediaEngineHostText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property RecordNewFilesDirectlyToTheMediaWallText() As String
            Get
                Return ResourceManager.GetString("RecordNewFilesDirectlyToTheMediaWallText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property RecordNewFilesToATempFileText() As String
            Get
                Return ResourceManager.GetString("RecordNewFilesToATempFileText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property RefreshWaveformText() As String
            Get
                Return ResourceManager.GetString("RefreshWaveformText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property RemainingExtroText() As String
            Get
                Return ResourceManager.GetString("RemainingExtroText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property RemainingText() As String
            Get
                Return ResourceManager.GetString("RemainingText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property RemoteEngineAddressColonText() As String
            Get
                Return ResourceManager.GetString("RemoteEngineAddressColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property RemoteEngineStatusColonText() As String
            Get
                Return ResourceManager.GetString("RemoteEngineStatusColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property RemoteMediaEngineStatusCaption() As String
            Get
                Return ResourceManager.GetString("RemoteMediaEngineStatusCaption", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property RequestingMediaPlayerEventsFromEngineHostText() As String
            Get
                Return ResourceManager.GetString("RequestingMediaPlayerEventsFromEngineHostText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property RequestingStateFallbackListFromEngineHostText() As String
            Get
                Return ResourceManager.GetString("RequestingStateFallbackListFromEngineHostText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ResetFilterText() As String
            Get
                Return ResourceManager.GetString("ResetFilterText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ResetItemToOriginalTimingsToolTip() As String
            Get
                Return ResourceManager.GetString("ResetItemToOriginalTimingsToolTip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property RestoringMediaEllipsisText() As String
            Get
                Return ResourceManager.GetString("RestoringMediaEllipsisText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property RewindText() As String
            Get
                Return ResourceManager.GetString("RewindText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SavingTheEngineHostSettingsToValueErrorText() As String
            Get
                Return ResourceManager.GetString("SavingTheEngineHostSettingsToValueErrorText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ScanMediaPreviewToolTip() As String
            Get
                Return ResourceManager.GetString("ScanMediaPreviewToolTip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ScanTheWaveformText() As String
            Get
                Return ResourceManager.GetString("ScanTheWaveformText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SecondaryCategoryColonText() As String
            Get
                Return ResourceManager.GetString("SecondaryCategoryColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SecondaryCategoryText() As String
            Get
                Return ResourceManager.GetString("SecondaryCategoryText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SecondaryColonText() As String
            Get
                Return ResourceManager.GetString("SecondaryColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SeekBackwardsToolTip() As String
            Get
                Return ResourceManager.GetString("SeekBackwardsToolTip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SeekForwardsToolTip() As String
            Get
                Return ResourceManager.GetString("SeekForwardsToolTip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SeekToOverallEndToolTip() As String
            Get
                Return ResourceManager.GetString("SeekToOverallEndToolTip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SeekToOverallStartToolTip() As String
            Get
                Return ResourceManager.GetString("SeekToOverallStartToolTip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SegEditPlaybackDeviceText() As String
            Get
                Return ResourceManager.GetString("SegEditPlaybackDeviceText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SegEditRecordingDeviceText() As String
            Get
                Return ResourceManager.GetString("SegEditRecordingDeviceText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SelectionColonText() As String
            Get
                Return ResourceManager.GetString("SelectionColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SendItemHookToFirstPlayerToolTip() As String
            Get
                Return ResourceManager.GetString("SendItemHookToFirstPlayerToolTip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SendItemToFirstPlayerToolTip() As String
            Get
                Return ResourceManager.GetString("SendItemToFirstPlayerToolTip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ServiceShutdownText() As String
            Get
                Return ResourceManager.GetString("ServiceShutdownText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SetLoopEndPositionToolTipText() As String
            Get
                Return ResourceManager.GetString("SetLoopEndPositionToolTipText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SetLoopStartPositionToolTipText() As String
            Get
                Return ResourceManager.GetString("SetLoopStartPositionToolTipText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SetNumberOfMediaPlayersText() As String
            Get
                Return ResourceManager.GetString("SetNumberOfMediaPlayersText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SetPlayersToGaldeLioSRMColoursText() As String
            Get
                Return ResourceManager.GetString("SetPlayersToGaldeLioSRMColoursText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SetPlayersToDefaultColoursText() As String
            Get
                Return ResourceManager.GetString("SetPlayersToDefaultColoursText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ShuttingDownMediaEngineServerText() As String
            Get
                Return ResourceManager.GetString("ShuttingDownMediaEngineServerText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SmoothStreamWillCreateDiagnosticLogFilesThatContainMostTopLevelActionsText() As String
            Get
                Return ResourceManager.GetString("SmoothStreamWillCreateDiagnosticLogFilesThatContainMostTopLevelActionsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SmoothStreamWillCreateVeryLargeDiagnosticLogFilesText() As String
            Get
                Return ResourceManager.GetString("SmoothStreamWillCreateVeryLargeDiagnosticLogFilesText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SmoothStreamWillNotCreateAnyDiagnosticLogFilesText() As String
            Get
                Return ResourceManager.GetString("SmoothStreamWillNotCreateAnyDiagnosticLogFilesText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SmoothStreamWillUse8x1000MsBuffersText() As String
            Get
                Return ResourceManager.GetString("SmoothStreamWillUse8x1000MsBuffersText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SmoothStreamWillUseStandardSettings16x250MsBuffersText() As String
            Get
                Return ResourceManager.GetString("SmoothStreamWillUseStandardSettings16x250MsBuffersText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SmxV5V6ModeOnlyDesignedToWorkOnWindows10WindowsServer2016OrNewerText() As String
            Get
                Return ResourceManager.GetString("SmxV5V6ModeOnlyDesignedToWorkOnWindows10WindowsServer2016OrNewerText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SMXVersionColonText() As String
            Get
                Return ResourceManager.GetString("SMXVersionColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SongCharacteristicsText() As String
            Get
                Return ResourceManager.GetString("SongCharacteristicsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SongErasText() As String
            Get
                Return ResourceManager.GetString("SongErasText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SongGendersText() As String
            Get
                Return ResourceManager.GetString("SongGendersText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SongTagsText() As String
            Get
                Return ResourceManager.GetString("SongTagsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SongTypesText() As String
            Get
                Return ResourceManager.GetString("SongTypesText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SpacebarTogglesPlayPauseInsteadPlayStopText() As String
            Get
                Return ResourceManager.GetString("SpacebarTogglesPlayPauseInsteadPlayStopText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SpecificMediaItemColonText() As String
            Get
                Return ResourceManager.GetString("SpecificMediaItemColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StartEndText() As String
            Get
                Return ResourceManager.GetString("StartEndText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StartingNewRecordingText() As String
            Get
                Return ResourceManager.GetString("StartingNewRecordingText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StartingTheGRPCListenerErrorText() As String
            Get
                Return ResourceManager.GetString("StartingTheGRPCListenerErrorText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StartMediaIdColonText() As String
            Get
                Return ResourceManager.GetString("StartMediaIdColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StartMediaSyncMenuText() As String
            Get
                Return ResourceManager.GetString("StartMediaSyncMenuText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StopMediaSyncMenuText() As String
            Get
                Return ResourceManager.GetString("StopMediaSyncMenuText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StopPlaybackExplanationToolTip() As String
            Get
                Return ResourceManager.GetString("StopPlaybackExplanationToolTip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StopText() As String
            Get
                Return ResourceManager.GetString("StopText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SyncItemsText() As String
            Get
                Return ResourceManager.GetString("SyncItemsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SyncMediaTypeText() As String
            Get
                Return ResourceManager.GetString("SyncMediaTypeText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SyncProgressText() As String
            Get
                Return ResourceManager.GetString("SyncProgressText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SyncProviderSettingsText() As String
            Get
                Return ResourceManager.GetString("SyncProviderSettingsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SyncProviderText() As String
            Get
                Return ResourceManager.GetString("SyncProviderText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SyncReportEllipsisMenuText() As String
            Get
                Return ResourceManager.GetString("SyncReportEllipsisMenuText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SyncSettingsText() As String
            Get
                Return ResourceManager.GetString("SyncSettingsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Tag0NotFoundText() As String
            Get
                Return ResourceManager.GetString("Tag0NotFoundText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TagsText() As String
            Get
                Return ResourceManager.GetString("TagsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TagText() As String
            Get
                Return ResourceManager.GetString("TagText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TempoColonText() As String
            Get
                Return ResourceManager.GetString("TempoColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TempoFastText() As String
            Get
                Return ResourceManager.GetString("TempoFastText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TempoMediumText() As String
            Get
                Return ResourceManager.GetString("TempoMediumText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TempoNameText() As String
            Get
                Return ResourceManager.GetString("TempoNameText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TempoSlowText() As String
            Get
                Return ResourceManager.GetString("TempoSlowText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TempoText() As String
            Get
                Return ResourceManager.GetString("TempoText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TextDarkText() As String
            Get
                Return ResourceManager.GetString("TextDarkText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TextLightText() As String
            Get
                Return ResourceManager.GetString("TextLightText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TextureColonText() As String
            Get
                Return ResourceManager.GetString("TextureColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TextureNameText() As String
            Get
                Return ResourceManager.GetString("TextureNameText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TextureText() As String
            Get
                Return ResourceManager.GetString("TextureText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TheFallbackMediaListIsPlayingText() As String
            Get
                Return ResourceManager.GetString("TheFallbackMediaListIsPlayingText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TheLastPlayerText() As String
            Get
                Return ResourceManager.GetString("TheLastPlayerText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TheNextItemWillStartPlayingHereIfTheFollowingItemHasASuitableIntroText() As String
            Get
                Return ResourceManager.GetString("TheNextItemWillStartPlayingHereIfTheFollowingItemHasASuitableIntroText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ThereAreNoItemsInTheListToMixdownText() As String
            Get
                Return ResourceManager.GetString("ThereAreNoItemsInTheListToMixdownText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ThisApplicationWasCreatedUsingAnUnlicensedVersionGaldeLioMediaEngineText() As String
            Get
                Return ResourceManager.GetString("ThisApplicationWasCreatedUsingAnUnlicensedVersionGaldeLioMediaEngineText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ThisConstantSpecifiesScriptVersionText() As String
            Get
                Return ResourceManager.GetString("ThisConstantSpecifiesScriptVersionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ThisItemIsMutedText() As String
            Get
                Return ResourceManager.GetString("ThisItemIsMutedText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ThisProviderEnablesOneWaySyncFromServerOntoLocalComputerText() As String
            Get
                Return ResourceManager.GetString("ThisProviderEnablesOneWaySyncFromServerOntoLocalComputerText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TimeRemainingColonText() As String
            Get
                Return ResourceManager.GetString("TimeRemainingColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ToggleDisplayLoopingInformationText() As String
            Get
                Return ResourceManager.GetString("ToggleDisplayLoopingInformationText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ToggleDisplayNowPlayingInformationText() As String
            Get
                Return ResourceManager.GetString("ToggleDisplayNowPlayingInformationText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ToggleDisplayStartEndInformationText() As String
            Get
                Return ResourceManager.GetString("ToggleDisplayStartEndInformationText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ToggleDisplayTimingInformationText() As String
            Get
                Return ResourceManager.GetString("ToggleDisplayTimingInformationText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ToggleDisplayTitlingInformationText() As String
            Get
                Return ResourceManager.GetString("ToggleDisplayTitlingInformationText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TogglePlayPauseToolTip() As String
            Get
                Return ResourceManager.GetString("TogglePlayPauseToolTip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TotalDurationAllMediaItemsColonText() As String
            Get
                Return ResourceManager.GetString("TotalDurationAllMediaItemsColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TotalMediaItemCountByItemTypeColonText() As String
            Get
                Return ResourceManager.GetString("TotalMediaItemCountByItemTypeColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TotalNumberMediaItemsColonText() As String
            Get
                Return ResourceManager.GetString("TotalNumberMediaItemsColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TriggeredAtExtroPositionText() As String
            Get
                Return ResourceManager.GetString("TriggeredAtExtroPositionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TriggeredAtHookEndPositionText() As String
            Get
                Return ResourceManager.GetString("TriggeredAtHookEndPositionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TriggeredAtHookStartPositionText() As String
            Get
                Return ResourceManager.GetString("TriggeredAtHookStartPositionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TriggeredAtIntroEndPositionText() As String
            Get
                Return ResourceManager.GetString("TriggeredAtIntroEndPositionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TriggeredAtIntroMidPositionText() As String
            Get
                Return ResourceManager.GetString("TriggeredAtIntroMidPositionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TriggeredAtIntroStartPositionText() As String
            Get
                Return ResourceManager.GetString("TriggeredAtIntroStartPositionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TriggeredAtOverallEndPositionText() As String
            Get
                Return ResourceManager.GetString("TriggeredAtOverallEndPositionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TriggeredAtOverallStartPositionText() As String
            Get
                Return ResourceManager.GetString("TriggeredAtOverallStartPositionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TriggeredByBeingItsBoundItemText() As String
            Get
                Return ResourceManager.GetString("TriggeredByBeingItsBoundItemText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TriggeredItemText() As String
            Get
                Return ResourceManager.GetString("TriggeredItemText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TriggerMediaIdExplanationToolTip() As String
            Get
                Return ResourceManager.GetString("TriggerMediaIdExplanationToolTip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TurningThisOptionOnChangesPressingSpaceBarToPlayPauseInsteadPlayStopText() As String
            Get
                Return ResourceManager.GetString("TurningThisOptionOnChangesPressingSpaceBarToPlayPauseInsteadPlayStopText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TypeColonText() As String
            Get
                Return ResourceManager.GetString("TypeColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TypeText() As String
            Get
                Return ResourceManager.GetString("TypeText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UnlicensedMediaengine6LicensingControlText() As String
            Get
                Return ResourceManager.GetString("UnlicensedMediaengine6LicensingControlText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UseText() As String
            Get
                Return ResourceManager.GetString("UseText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property VersionHistoryMenuText() As String
            Get
                Return ResourceManager.GetString("VersionHistoryMenuText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property VisibilityAlwaysShowThisPlayerEvenWhenEmptyTooltip() As String
            Get
                Return ResourceManager.GetString("VisibilityAlwaysShowThisPlayerEvenWhenEmptyTooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property VisQuestionText() As String
            Get
                Return ResourceManager.GetString("VisQuestionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property WhenMediaItemDeletedFromServerColonText() As String
            Get
                Return ResourceManager.GetString("WhenMediaItemDeletedFromServerColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property WhenRecordingNewMediaItemsText() As String
            Get
                Return ResourceManager.GetString("WhenRecordingNewMediaItemsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property YouAreCurrentlyRecordingText() As String
            Get
                Return ResourceManager.GetString("YouAreCurrentlyRecordingText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property YouMustEnterANumberFrom0ToValueText() As String
            Get
                Return ResourceManager.GetString("YouMustEnterANumberFrom0ToValueText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property YouMustSpecifyTheAudioFormatToMixdownToText() As String
            Get
                Return ResourceManager.GetString("YouMustSpecifyTheAudioFormatToMixdownToText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property YouMustSpecifyTheFilenameToMixdownToText() As String
            Get
                Return ResourceManager.GetString("YouMustSpecifyTheFilenameToMixdownToText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ZoomEntireSelectionToolTip() As String
            Get
                Return ResourceManager.GetString("ZoomEntireSelectionToolTip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ZoomEntireToolTip() As String
            Get
                Return ResourceManager.GetString("ZoomEntireToolTip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ZoomSelectionEndToolTip() As String
            Get
                Return ResourceManager.GetString("ZoomSelectionEndToolTip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ZoomSelectionStartToolTip() As String
            Get
                Return ResourceManager.GetString("ZoomSelectionStartToolTip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AllocateAudioDevicesAutomaticallyBasedOnTheCurrentSkinText() As String
            Get
                Return ResourceManager.GetString("AllocateAudioDevicesAutomaticallyBasedOnTheCurrentSkinText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AutoSetupForThisComputerButtonText() As String
            Get
                Return ResourceManager.GetString("AutoSetupForThisComputerButtonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NumberPlayersText() As String
            Get
                Return ResourceManager.GetString("NumberPlayersText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PlaybackDeviceAssignmentsText() As String
            Get
                Return ResourceManager.GetString("PlaybackDeviceAssignmentsText", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
