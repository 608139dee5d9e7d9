Namespace My.Resources
    
    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    Partial Public Class DatabaseResources
        
        '''<summary>
        '''  Looks up a localized string similar to There were no Clock rules to import….
        '''</summary>
        Public Shared ReadOnly Property ThereWereNoClockRulesToImportText() As String
            Get
                Return ResourceManager.GetString("ThereWereNoClockRulesToImportText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to There were no files to import….
        '''</summary>
        Public Shared ReadOnly Property ThereWereNoFilesToImportText() As String
            Get
                Return ResourceManager.GetString("ThereWereNoFilesToImportText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to There were no global rules sets found in myriad V4SE database..
        '''</summary>
        Public Shared ReadOnly Property ThereWereNoGlobalRulesSetsFoundInMyriadV4SeDatabaseText() As String
            Get
                Return ResourceManager.GetString("ThereWereNoGlobalRulesSetsFoundInMyriadV4SeDatabaseText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to There were no Global rules to import….
        '''</summary>
        Public Shared ReadOnly Property ThereWereNoGlobalRulesToImportText() As String
            Get
                Return ResourceManager.GetString("ThereWereNoGlobalRulesToImportText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to These settings have been set as defaults….
        '''</summary>
        Public Shared ReadOnly Property TheseSettingsHaveBeenSetAsDefaultsText() As String
            Get
                Return ResourceManager.GetString("TheseSettingsHaveBeenSetAsDefaultsText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to The source attribute {0} is a %format% that cannot be mapped to the selected destination media attribute (233). Please either change the mapping or correct the data in the MAirList database..
        '''</summary>
        Public Shared ReadOnly Property TheSourceAttribute01IsAFormatThatCannotBeMappedToTheSelectedDestinationMediaAttribute233PleaseEitherChangeTheMappingOrCorrectTheDataInTheMAirListDatabaseText() As String
            Get
                Return ResourceManager.GetString("TheSourceAttribute01IsAFormatThatCannotBeMappedToTheSelectedDestinationMediaAttribute23" & _ 
                        "3PleaseEitherChangeTheMappingOrCorrectTheDataInTheMAirListDatabaseText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to The source attribute {0} is of a %format% that cannot be mapped to the selected destination media field (23). Please either change the mapping or correct the data in the MAirList database..
        '''</summary>
        Public Shared ReadOnly Property TheSourceAttribute01IsOfAFormatThatCannotBeMappedToTheSelectedDestinationMediaField2344PleaseEitherChangeTheMappingOrCorrectTheDataInTheMAirListDatabaseText() As String
            Get
                Return ResourceManager.GetString("TheSourceAttribute01IsOfAFormatThatCannotBeMappedToTheSelectedDestinationMediaField2344P" & _ 
                        "leaseEitherChangeTheMappingOrCorrectTheDataInTheMAirListDatabaseText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to The Station Enabler defines the advanced features of your Myriad setup..
        '''</summary>
        Public Shared ReadOnly Property TheStationEnablerDefinesTheAdvancedFeaturesOfYourMyriadSetupText() As String
            Get
                Return ResourceManager.GetString("TheStationEnablerDefinesTheAdvancedFeaturesOfYourMyriadSetupText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Third Party Import.
        '''</summary>
        Public Shared ReadOnly Property ThirdPartyImportText() As String
            Get
                Return ResourceManager.GetString("ThirdPartyImportText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to This computer is always on air..
        '''</summary>
        Public Shared ReadOnly Property ThisComputerIsAlwaysOnAirText() As String
            Get
                Return ResourceManager.GetString("ThisComputerIsAlwaysOnAirText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to This computer is never on air..
        '''</summary>
        Public Shared ReadOnly Property ThisComputerIsNeverOnAirText() As String
            Get
                Return ResourceManager.GetString("ThisComputerIsNeverOnAirText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to This connection has not been fully configured..
        '''</summary>
        Public Shared ReadOnly Property ThisConnectionHasNotBeenFullyConfiguredErrorText() As String
            Get
                Return ResourceManager.GetString("ThisConnectionHasNotBeenFullyConfiguredErrorText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to This export has not been fully configured so cannot handle errors….
        '''</summary>
        Public Shared ReadOnly Property ThisExportHasNotBeenFullyConfiguredErrorsText() As String
            Get
                Return ResourceManager.GetString("ThisExportHasNotBeenFullyConfiguredErrorsText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to This feature is only available to Myriad Schedule Pro enabled stations..
        '''</summary>
        Public Shared ReadOnly Property ThisFeatureOnlyAvailableToMyriadScheduleProEnabledStationsTooltip() As String
            Get
                Return ResourceManager.GetString("ThisFeatureOnlyAvailableToMyriadScheduleProEnabledStationsTooltip", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to This hour contains one or more media files in Opus format which cannot be exported to Audacity..
        '''</summary>
        Public Shared ReadOnly Property ThisHourContainsOneOrMoreMediaFileInOpusFormatWhichCannotBeExportedToAudacityText() As String
            Get
                Return ResourceManager.GetString("ThisHourContainsOneOrMoreMediaFileInOpusFormatWhichCannotBeExportedToAudacityText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to This is a test notification from Myriad….
        '''</summary>
        Public Shared ReadOnly Property ThisIsATestNotificationFromMyriadText() As String
            Get
                Return ResourceManager.GetString("ThisIsATestNotificationFromMyriadText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to this item is currently outside its allowed date range, so should not be played.
        '''</summary>
        Public Shared ReadOnly Property ThisItemCurrentlyOutsideItsAllowedDateRangeSoShouldNotBePlayedTooltip() As String
            Get
                Return ResourceManager.GetString("ThisItemCurrentlyOutsideItsAllowedDateRangeSoShouldNotBePlayedTooltip", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to This item contained in one or more advert debuts, packets or templates in this category..
        '''</summary>
        Public Shared ReadOnly Property ThisItemInOneOrMorePacketsInThisCategoryText() As String
            Get
                Return ResourceManager.GetString("ThisItemInOneOrMorePacketsInThisCategoryText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to This item is from the scheduled log.
        '''</summary>
        Public Shared ReadOnly Property ThisItemIsFromTheScheduledLogTooltip() As String
            Get
                Return ResourceManager.GetString("ThisItemIsFromTheScheduledLogTooltip", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to This method does not allow access via User Token..
        '''</summary>
        Public Shared ReadOnly Property ThisMethodDoesNotAllowAccessViaUserTokenText() As String
            Get
                Return ResourceManager.GetString("ThisMethodDoesNotAllowAccessViaUserTokenText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to This not valid transport file..
        '''</summary>
        Public Shared ReadOnly Property ThisNotValidTransportFileText() As String
            Get
                Return ResourceManager.GetString("ThisNotValidTransportFileText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to This rule conflicting with one or more rules in this set. All conflicting rules have been highlit with same colour..
        '''</summary>
        Public Shared ReadOnly Property ThisRuleConflictingWithOneOrMoreRulesInThisSetAllConflictingRulesHaveBeenHighlitWithSameColourTooltip() As String
            Get
                Return ResourceManager.GetString("ThisRuleConflictingWithOneOrMoreRulesInThisSetAllConflictingRulesHaveBeenHighlitWithSame" & _ 
                        "ColourTooltip", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to This rule does not have any configurable settings..
        '''</summary>
        Public Shared ReadOnly Property ThisRuleDoesNotHaveAnyConfigurableSettingsText() As String
            Get
                Return ResourceManager.GetString("ThisRuleDoesNotHaveAnyConfigurableSettingsText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to This rule only available for stations that have Schedule Pro feature enabled..
        '''</summary>
        Public Shared ReadOnly Property ThisRuleOnlyAvailableForStationsThatHaveScheduleProFeatureEnabledText() As String
            Get
                Return ResourceManager.GetString("ThisRuleOnlyAvailableForStationsThatHaveScheduleProFeatureEnabledText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to This rule only available for stations with Schedule Pro feature enabled..
        '''</summary>
        Public Shared ReadOnly Property ThisRuleOnlyAvailableForStationsWithScheduleProFeatureText() As String
            Get
                Return ResourceManager.GetString("ThisRuleOnlyAvailableForStationsWithScheduleProFeatureText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to This station does not have Station Enabler code, so cannot be opened in Myriad Schedule..
        '''</summary>
        Public Shared ReadOnly Property ThisStationDoesNotHaveStationEnablerCodeSoCannotBeOpenedInMyriadScheduleText() As String
            Get
                Return ResourceManager.GetString("ThisStationDoesNotHaveStationEnablerCodeSoCannotBeOpenedInMyriadScheduleText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to This task cannot be cancelled..
        '''</summary>
        Public Shared ReadOnly Property ThisTaskCannotBeCancelledText() As String
            Get
                Return ResourceManager.GetString("ThisTaskCannotBeCancelledText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to This timing for segue can only be adjusted there only one voice track you have selected that station..
        '''</summary>
        Public Shared ReadOnly Property ThisTimingForSegueCanOnlyBeAdjustedThereOnlyOneVoiceTrackYouHaveSelectedThatStationText() As String
            Get
                Return ResourceManager.GetString("ThisTimingForSegueCanOnlyBeAdjustedThereOnlyOneVoiceTrackYouHaveSelectedThatStationText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to This timing for segue locked cannot be adjusted….
        '''</summary>
        Public Shared ReadOnly Property ThisTimingForSegueLockedCannotBeAdjustedText() As String
            Get
                Return ResourceManager.GetString("ThisTimingForSegueLockedCannotBeAdjustedText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to This voice service does not support voice models..
        '''</summary>
        Public Shared ReadOnly Property ThisVoiceServiceDoesNotSupportVoiceModelsText() As String
            Get
                Return ResourceManager.GetString("ThisVoiceServiceDoesNotSupportVoiceModelsText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to This will download Teamviewer client to allow support engineers to assist you… ({link}).
        '''</summary>
        Public Shared ReadOnly Property ThisWillDownloadTeamviewerClientToAllowGaldeLioSupportEngineersToAssistYouText() As String
            Get
                Return ResourceManager.GetString("ThisWillDownloadTeamviewerClientToAllowGaldeLioSupportEngineersToAssistYouText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to This will import from Excel… ({link}).
        '''</summary>
        Public Shared ReadOnly Property ThisWillImportFromExcelTooltip() As String
            Get
                Return ResourceManager.GetString("ThisWillImportFromExcelTooltip", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to This will import from myriadv4SE ({link}).
        '''</summary>
        Public Shared ReadOnly Property ThisWillImportFromMyriadv4SEText() As String
            Get
                Return ResourceManager.GetString("ThisWillImportFromMyriadv4SEText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to This will import names in the first column in a CSV or text file into the current selected item type… ({link}).
        '''</summary>
        Public Shared ReadOnly Property ThisWillImportNamesInFirstColumnInCsvOrTextFileIntoCurrentSelectedItemTypeText() As String
            Get
                Return ResourceManager.GetString("ThisWillImportNamesInFirstColumnInCsvOrTextFileIntoCurrentSelectedItemTypeText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to This will import names in the first column on the first sheet in an Excel spreadsheet into the current selected item type… ({link}).
        '''</summary>
        Public Shared ReadOnly Property ThisWillImportNamesInFirstColumnInFirstSheetInAnExcelSpreadsheetIntoCurrentSelectedItemTypeText() As String
            Get
                Return ResourceManager.GetString("ThisWillImportNamesInFirstColumnInFirstSheetInAnExcelSpreadsheetIntoCurrentSelectedItemT" & _ 
                        "ypeText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to This will remove all items from clock. Are you sure you want to continue?.
        '''</summary>
        Public Shared ReadOnly Property ThisWillRemoveAllItemsFromClockAreYouSureYouWantToContinueQuestionText() As String
            Get
                Return ResourceManager.GetString("ThisWillRemoveAllItemsFromClockAreYouSureYouWantToContinueQuestionText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to This will remove all Settings, Attributes, all scheduling information for this station. This cannot be undone..
        '''</summary>
        Public Shared ReadOnly Property ThisWillRemoveAllSettingsAttributesAllSchedulingInformationForThisStationCannotBeUndoneText() As String
            Get
                Return ResourceManager.GetString("ThisWillRemoveAllSettingsAttributesAllSchedulingInformationForThisStationCannotBeUndoneT" & _ 
                        "ext", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to This wizard will assist you in importing media into Myriad….
        '''</summary>
        Public Shared ReadOnly Property ThisWizardWillAssistYouInImportingMediaIntoMyriadText() As String
            Get
                Return ResourceManager.GetString("ThisWizardWillAssistYouInImportingMediaIntoMyriadText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to This wizard will assist you in updating your existing media with new Title, Timing, Copyright, etc….
        '''</summary>
        Public Shared ReadOnly Property ThisWizardWillAssistYouInUpdatingYourExistingMediaWithNewTitleTimingCopyrightEtcText() As String
            Get
                Return ResourceManager.GetString("ThisWizardWillAssistYouInUpdatingYourExistingMediaWithNewTitleTimingCopyrightEtcText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to This your last chance to click Cancel below to prevent this station from being deleted….
        '''</summary>
        Public Shared ReadOnly Property ThisYourLastChanceToClickCancelBelowToPreventThisStationFromBeingDeletedText() As String
            Get
                Return ResourceManager.GetString("ThisYourLastChanceToClickCancelBelowToPreventThisStationFromBeingDeletedText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to :.
        '''</summary>
        Public Shared ReadOnly Property ThrowPercentColonText() As String
            Get
                Return ResourceManager.GetString("ThrowPercentColonText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Timed out waiting for station information….
        '''</summary>
        Public Shared ReadOnly Property TimedOutWaitingForStationInformationText() As String
            Get
                Return ResourceManager.GetString("TimedOutWaitingForStationInformationText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Time instruction value was not valid time in format mm:ss.hhh / mm:ss:hh, or mm:ss..
        '''</summary>
        Public Shared ReadOnly Property TimeInstructionValueWasNotValidTimeInFormatMmSsHhhMmSsHhOrMmSsText() As String
            Get
                Return ResourceManager.GetString("TimeInstructionValueWasNotValidTimeInFormatMmSsHhhMmSsHhOrMmSsText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Time stretching ....
        '''</summary>
        Public Shared ReadOnly Property TimeStretchingText() As String
            Get
                Return ResourceManager.GetString("TimeStretchingText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to TIME VIEW.
        '''</summary>
        Public Shared ReadOnly Property TimeViewText() As String
            Get
                Return ResourceManager.GetString("TimeViewText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to _Title [Artists].
        '''</summary>
        Public Shared ReadOnly Property TitleArtistsText() As String
            Get
                Return ResourceManager.GetString("TitleArtistsText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Title for column definition {0} undefined!.
        '''</summary>
        Public Shared ReadOnly Property TitleForColumnDefinition0UndefinedText() As String
            Get
                Return ResourceManager.GetString("TitleForColumnDefinition0UndefinedText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to _Title [Presenters].
        '''</summary>
        Public Shared ReadOnly Property TitlePresentersWithBracketsText() As String
            Get
                Return ResourceManager.GetString("TitlePresentersWithBracketsText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Tools Shared Settings Cannot Save….
        '''</summary>
        Public Shared ReadOnly Property ToolsSharedSettingsCouldNotBeSavedText() As String
            Get
                Return ResourceManager.GetString("ToolsSharedSettingsCouldNotBeSavedText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Top {0} most played items report: .
        '''</summary>
        Public Shared ReadOnly Property TopValueMostPlayedItemsReportColonText() As String
            Get
                Return ResourceManager.GetString("TopValueMostPlayedItemsReportColonText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Top {0} rule fails per hour for: {1}.
        '''</summary>
        Public Shared ReadOnly Property TopValueRuleFailsPerHourForValueText() As String
            Get
                Return ResourceManager.GetString("TopValueRuleFailsPerHourForValueText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to To see list of items that were considered, need to turn on “keep a list of rejected” for each position..
        '''</summary>
        Public Shared ReadOnly Property ToSeeListOfItemsThatWereConsideredNeedToTurnOneKeepAListRejectedForEachPositionText() As String
            Get
                Return ResourceManager.GetString("ToSeeListOfItemsThatWereConsideredNeedToTurnOneKeepAListRejectedForEachPositionText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Track :{0}.
        '''</summary>
        Public Shared ReadOnly Property TrackColon0Text() As String
            Get
                Return ResourceManager.GetString("TrackColon0Text", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Traffic and Travel.
        '''</summary>
        Public Shared ReadOnly Property TrafficAndTravelText() As String
            Get
                Return ResourceManager.GetString("TrafficAndTravelText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Training stations can&apos;t send information to OCP, and will step over any Split commands or Hardware items in scheduled log. That means there will be mismatches between the times shown in MAS, MyriadScheduler, and any log elsewhere..
        '''</summary>
        Public Shared ReadOnly Property TrainingStationsCannotSendInformationToOcpWillStepOverAnySplitCommandsOrHardwareItemsInScheduledLogText() As String
            Get
                Return ResourceManager.GetString("TrainingStationsCannotSendInformationToOcpWillStepOverAnySplitCommandsOrHardwareItemsIn" & _ 
                        "ScheduledLogText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to [Training station].
        '''</summary>
        Public Shared ReadOnly Property TrainingStationWithBracketsText() As String
            Get
                Return ResourceManager.GetString("TrainingStationWithBracketsText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Training.
        '''</summary>
        Public Shared ReadOnly Property TrainingText() As String
            Get
                Return ResourceManager.GetString("TrainingText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Transaction Log.
        '''</summary>
        Public Shared ReadOnly Property TransactionLogText() As String
            Get
                Return ResourceManager.GetString("TransactionLogText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Trigger items are other media items that will automatically play when this item reaches its intro, hook, extro, etc..
        '''</summary>
        Public Shared ReadOnly Property TriggerItemsAreOtherMediaItemsThatWillAutomaticallyPlayWhenThisItemReachesItsIntroHookExtroEtcText() As String
            Get
                Return ResourceManager.GetString("TriggerItemsAreOtherMediaItemsThatWillAutomaticallyPlayWhenThisItemReachesItsIntroHookEx" & _ 
                        "troEtcText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Type :{0}.
        '''</summary>
        Public Shared ReadOnly Property TypeColon0Text() As String
            Get
                Return ResourceManager.GetString("TypeColon0Text", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Type:.
        '''</summary>
        Public Shared ReadOnly Property TypeColonText() As String
            Get
                Return ResourceManager.GetString("TypeColonText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Understanding date in music log: {0}.
        '''</summary>
        Public Shared ReadOnly Property UnderstandingDateInMusicLogValueText() As String
            Get
                Return ResourceManager.GetString("UnderstandingDateInMusicLogValueText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Unlicensed Myriad Database Component Error.
        '''</summary>
        Public Shared ReadOnly Property UnlicensedMyriadDatabaseComponentErrorText() As String
            Get
                Return ResourceManager.GetString("UnlicensedMyriadDatabaseComponentErrorText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Unnamed clock.
        '''</summary>
        Public Shared ReadOnly Property UnnamedClockText() As String
            Get
                Return ResourceManager.GetString("UnnamedClockText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Unpacking media pack {0} into folder: {1}.
        '''</summary>
        Public Shared ReadOnly Property UnpackingMediaPack0IntoFolder1Text() As String
            Get
                Return ResourceManager.GetString("UnpackingMediaPack0IntoFolder1Text", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Unpacking transport file {0} into folder: {1}.
        '''</summary>
        Public Shared ReadOnly Property UnpackingTransportFile0IntoFolder1Text() As String
            Get
                Return ResourceManager.GetString("UnpackingTransportFile0IntoFolder1Text", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Unscheduled break. 
        '''</summary>
        Public Shared ReadOnly Property UnscheduledBreakText() As String
            Get
                Return ResourceManager.GetString("UnscheduledBreakText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Unscheduled link. 
        '''</summary>
        Public Shared ReadOnly Property UnscheduledLinkText() As String
            Get
                Return ResourceManager.GetString("UnscheduledLinkText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Unscheduled song. 
        '''</summary>
        Public Shared ReadOnly Property UnscheduledSongText() As String
            Get
                Return ResourceManager.GetString("UnscheduledSongText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Unschedule links from these categories:.
        '''</summary>
        Public Shared ReadOnly Property UnscheduleLinksFromTheseCategoriesColonText() As String
            Get
                Return ResourceManager.GetString("UnscheduleLinksFromTheseCategoriesColonText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Unschedule Log.
        '''</summary>
        Public Shared ReadOnly Property UnScheduleLogText() As String
            Get
                Return ResourceManager.GetString("UnScheduleLogText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Unschedule: Remove content from the main log.
        '''</summary>
        Public Shared ReadOnly Property UnScheduleRemoveContentFromTheMainLogText() As String
            Get
                Return ResourceManager.GetString("UnScheduleRemoveContentFromTheMainLogText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Unschedule songs from these categories:.
        '''</summary>
        Public Shared ReadOnly Property UnscheduleSongsFromTheseCategoriesColonText() As String
            Get
                Return ResourceManager.GetString("UnscheduleSongsFromTheseCategoriesColonText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Unschedule.
        '''</summary>
        Public Shared ReadOnly Property UnscheduleText() As String
            Get
                Return ResourceManager.GetString("UnscheduleText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Unscheduling from log….
        '''</summary>
        Public Shared ReadOnly Property UnschedulingFromLogText() As String
            Get
                Return ResourceManager.GetString("UnschedulingFromLogText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Un-Scheduling.
        '''</summary>
        Public Shared ReadOnly Property UnSchedulingText() As String
            Get
                Return ResourceManager.GetString("UnSchedulingText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Unsupported Audio format: {0}.
        '''</summary>
        Public Shared ReadOnly Property UnsupportedAudioFormatValueText() As String
            Get
                Return ResourceManager.GetString("UnsupportedAudioFormatValueText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Unsupported export type.
        '''</summary>
        Public Shared ReadOnly Property UnsupportedExportTypeText() As String
            Get
                Return ResourceManager.GetString("UnsupportedExportTypeText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Unsupported log file location type: {0}.
        '''</summary>
        Public Shared ReadOnly Property UnsupportedLogFileLocationTypeColon0Text() As String
            Get
                Return ResourceManager.GetString("UnsupportedLogFileLocationTypeColon0Text", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Untitled bulletin.
        '''</summary>
        Public Shared ReadOnly Property UntitledBulletinText() As String
            Get
                Return ResourceManager.GetString("UntitledBulletinText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Untitled your sendto location.
        '''</summary>
        Public Shared ReadOnly Property UntitledSendToLocationText() As String
            Get
                Return ResourceManager.GetString("UntitledSendToLocationText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Untitled set.
        '''</summary>
        Public Shared ReadOnly Property UntitledSetText() As String
            Get
                Return ResourceManager.GetString("UntitledSetText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Untitled.
        '''</summary>
        Public Shared ReadOnly Property UntitledText() As String
            Get
                Return ResourceManager.GetString("UntitledText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Update from….
        '''</summary>
        Public Shared ReadOnly Property UpdateFromEllipsisText() As String
            Get
                Return ResourceManager.GetString("UpdateFromEllipsisText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Update Future Move status for media item %0.
        '''</summary>
        Public Shared ReadOnly Property UpdateFutureMoveStatusForMediaItemText() As String
            Get
                Return ResourceManager.GetString("UpdateFutureMoveStatusForMediaItemText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Update Media Information Wizard.
        '''</summary>
        Public Shared ReadOnly Property UpdateMediaInformationWizardText() As String
            Get
                Return ResourceManager.GetString("UpdateMediaInformationWizardText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Update Media Summary.
        '''</summary>
        Public Shared ReadOnly Property UpdateMediaSummaryText() As String
            Get
                Return ResourceManager.GetString("UpdateMediaSummaryText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Update_Report_.
        '''</summary>
        Public Shared ReadOnly Property UpdateReportFilenamePrefixText() As String
            Get
                Return ResourceManager.GetString("UpdateReportFilenamePrefixText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Update Report has been saved to {0}. Do you want to see in Explorer?.
        '''</summary>
        Public Shared ReadOnly Property UpdateReportHasBeenSavedToValueDoYouWantToSeeInExplorerQuestionText() As String
            Get
                Return ResourceManager.GetString("UpdateReportHasBeenSavedToValueDoYouWantToSeeInExplorerQuestionText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Update Results.
        '''</summary>
        Public Shared ReadOnly Property UpdateResultsText() As String
            Get
                Return ResourceManager.GetString("UpdateResultsText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to updates existing media items with information from file database ({0})….
        '''</summary>
        Public Shared ReadOnly Property UpdatesExistingMediaItemsWithInformationFromFileDatabaseText() As String
            Get
                Return ResourceManager.GetString("UpdatesExistingMediaItemsWithInformationFromFileDatabaseText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Updating artist group: {0}.
        '''</summary>
        Public Shared ReadOnly Property UpdatingArtistGroup0Text() As String
            Get
                Return ResourceManager.GetString("UpdatingArtistGroup0Text", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Updating Attribute type {0} in database.
        '''</summary>
        Public Shared ReadOnly Property UpdatingAttributeType0InDatabaseText() As String
            Get
                Return ResourceManager.GetString("UpdatingAttributeType0InDatabaseText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Updating ExternalInfo Type {0} in database.
        '''</summary>
        Public Shared ReadOnly Property UpdatingExternalinfoType0InDatabaseText() As String
            Get
                Return ResourceManager.GetString("UpdatingExternalinfoType0InDatabaseText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Updating files….
        '''</summary>
        Public Shared ReadOnly Property UpdatingFilesEllipsisText() As String
            Get
                Return ResourceManager.GetString("UpdatingFilesEllipsisText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Updating hour flags for {0}.
        '''</summary>
        Public Shared ReadOnly Property UpdatingHourFlagsFor0Text() As String
            Get
                Return ResourceManager.GetString("UpdatingHourFlagsFor0Text", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Updating items in {0} deck for category: {1}.
        '''</summary>
        Public Shared ReadOnly Property UpdatingItemsIn0DeckForCategory1Text() As String
            Get
                Return ResourceManager.GetString("UpdatingItemsIn0DeckForCategory1Text", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Updating last updated information for media item {0}.
        '''</summary>
        Public Shared ReadOnly Property UpdatingLastUpdatedInformationForMediaItem0Text() As String
            Get
                Return ResourceManager.GetString("UpdatingLastUpdatedInformationForMediaItem0Text", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Updating Location Info in database for LocationId.
        '''</summary>
        Public Shared ReadOnly Property UpdatingLocationInfoInDatabaseForLocationIdText() As String
            Get
                Return ResourceManager.GetString("UpdatingLocationInfoInDatabaseForLocationIdText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Updating Location information in database for LocationId.
        '''</summary>
        Public Shared ReadOnly Property UpdatingLocationInformationInDatabaseForLocationIdText() As String
            Get
                Return ResourceManager.GetString("UpdatingLocationInformationInDatabaseForLocationIdText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Updating Log Timing.
        '''</summary>
        Public Shared ReadOnly Property UpdatingLogTimingText() As String
            Get
                Return ResourceManager.GetString("UpdatingLogTimingText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Updating media attributes in packet values….
        '''</summary>
        Public Shared ReadOnly Property UpdatingMediaAttributesInPacketValuesText() As String
            Get
                Return ResourceManager.GetString("UpdatingMediaAttributesInPacketValuesText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Updating media item {0}….
        '''</summary>
        Public Shared ReadOnly Property UpdatingMediaItem0EllipsisText() As String
            Get
                Return ResourceManager.GetString("UpdatingMediaItem0EllipsisText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Updating media item (0) in changedMedia list.
        '''</summary>
        Public Shared ReadOnly Property UpdatingMediaItem0InChangedmediaListText() As String
            Get
                Return ResourceManager.GetString("UpdatingMediaItem0InChangedmediaListText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Updating media items copyright details in database {0}.
        '''</summary>
        Public Shared ReadOnly Property UpdatingMediaItemsCopyrightDetailsInDatabase0Text() As String
            Get
                Return ResourceManager.GetString("UpdatingMediaItemsCopyrightDetailsInDatabase0Text", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Updating media items….
        '''</summary>
        Public Shared ReadOnly Property UpdatingMediaItemsText() As String
            Get
                Return ResourceManager.GetString("UpdatingMediaItemsText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Updating media table in database with updated GUID info for mediaId.
        '''</summary>
        Public Shared ReadOnly Property UpdatingMediaTableInDatabaseWithUpdatedGuidInfoForMediaidText() As String
            Get
                Return ResourceManager.GetString("UpdatingMediaTableInDatabaseWithUpdatedGuidInfoForMediaidText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Updating media table in database with updated GUID information for mediaId.
        '''</summary>
        Public Shared ReadOnly Property UpdatingMediaTableInDatabaseWithUpdatedGuidInformationForMediaidText() As String
            Get
                Return ResourceManager.GetString("UpdatingMediaTableInDatabaseWithUpdatedGuidInformationForMediaidText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Updating multiple data fields {0} for media item {1}.
        '''</summary>
        Public Shared ReadOnly Property UpdatingMultipleDataFields0ForMediaItem1Text() As String
            Get
                Return ResourceManager.GetString("UpdatingMultipleDataFields0ForMediaItem1Text", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Updating Myriad Schedule clocks to set them all as using per clock rules, goals, decay, etc. ….
        '''</summary>
        Public Shared ReadOnly Property UpdatingMyriadScheduleClocksToSetThemAllAsUsingPerClockRulesGoalsText() As String
            Get
                Return ResourceManager.GetString("UpdatingMyriadScheduleClocksToSetThemAllAsUsingPerClockRulesGoalsText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Updating next to play info for rotating media item {0}.
        '''</summary>
        Public Shared ReadOnly Property UpdatingNextToPlayInfoForRotatingMediaItem0Text() As String
            Get
                Return ResourceManager.GetString("UpdatingNextToPlayInfoForRotatingMediaItem0Text", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Updating NoteType {0} in database.
        '''</summary>
        Public Shared ReadOnly Property UpdatingNoteType0InDatabaseText() As String
            Get
                Return ResourceManager.GetString("UpdatingNoteType0InDatabaseText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Updating OnAir Controller info in database for StationId.
        '''</summary>
        Public Shared ReadOnly Property UpdatingOnAirControllerInfoInDatabaseForStationIdText() As String
            Get
                Return ResourceManager.GetString("UpdatingOnAirControllerInfoInDatabaseForStationIdText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Updating playtarget for media : {0}, in Packet : {1}.
        '''</summary>
        Public Shared ReadOnly Property UpdatingPlaytargetForMediaValueInPacketValueText() As String
            Get
                Return ResourceManager.GetString("UpdatingPlaytargetForMediaValueInPacketValueText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Updating registration for application area: {0} with directory: {1}.
        '''</summary>
        Public Shared ReadOnly Property UpdatingRegistrationForApplicationAreaValueWithDirectoryText() As String
            Get
                Return ResourceManager.GetString("UpdatingRegistrationForApplicationAreaValueWithDirectoryText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Updating registration for application permissions with directory .
        '''</summary>
        Public Shared ReadOnly Property UpdatingRegistrationForApplicationPermissionsWithDirectoryText() As String
            Get
                Return ResourceManager.GetString("UpdatingRegistrationForApplicationPermissionsWithDirectoryText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Updating table in database with updated GUID info for id.
        '''</summary>
        Public Shared ReadOnly Property UpdatingTableInDatabaseWithUpdatedGuidInfoForText() As String
            Get
                Return ResourceManager.GetString("UpdatingTableInDatabaseWithUpdatedGuidInfoForText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Updating this computers Api key info in database ({0})….
        '''</summary>
        Public Shared ReadOnly Property UpdatingThisComputersApiKeyInfoInDatabaseText() As String
            Get
                Return ResourceManager.GetString("UpdatingThisComputersApiKeyInfoInDatabaseText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Updating value for station setting: {0}.
        '''</summary>
        Public Shared ReadOnly Property UpdatingValueForStationSetting0Text() As String
            Get
                Return ResourceManager.GetString("UpdatingValueForStationSetting0Text", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Upload only.
        '''</summary>
        Public Shared ReadOnly Property UploadOnlyText() As String
            Get
                Return ResourceManager.GetString("UploadOnlyText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Use a 30 day evaluation license….
        '''</summary>
        Public Shared ReadOnly Property UseA30DayEvaluationLicenseText() As String
            Get
                Return ResourceManager.GetString("UseA30DayEvaluationLicenseText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Use an existing clock.
        '''</summary>
        Public Shared ReadOnly Property UseAnExistingClockText() As String
            Get
                Return ResourceManager.GetString("UseAnExistingClockText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Use a specific media ID:.
        '''</summary>
        Public Shared ReadOnly Property UseASpecificMediaIDColonText() As String
            Get
                Return ResourceManager.GetString("UseASpecificMediaIDColonText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Use a specific media range….
        '''</summary>
        Public Shared ReadOnly Property UseASpecificMediaRangeText() As String
            Get
                Return ResourceManager.GetString("UseASpecificMediaRangeText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Use Autocomplete to help when editing Titles/Artists.
        '''</summary>
        Public Shared ReadOnly Property UseAutocompleteToHelpWhenEditingTitlesArtistsText() As String
            Get
                Return ResourceManager.GetString("UseAutocompleteToHelpWhenEditingTitlesArtistsText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Use Credentials.
        '''</summary>
        Public Shared ReadOnly Property UseCredentialsColonText() As String
            Get
                Return ResourceManager.GetString("UseCredentialsColonText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Use custom simulcast log file location for this clock:.
        '''</summary>
        Public Shared ReadOnly Property UseCustomSimulcastLogFileLocationForThisClockColonText() As String
            Get
                Return ResourceManager.GetString("UseCustomSimulcastLogFileLocationForThisClockColonText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Use external reference from source file.
        '''</summary>
        Public Shared ReadOnly Property UseExternalReferenceFromSourceFileText() As String
            Get
                Return ResourceManager.GetString("UseExternalReferenceFromSourceFileText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to use mediaId / cutId information from files as destination mediaId.
        '''</summary>
        Public Shared ReadOnly Property UseMediaIdCutIdInformationFromFilesAsDestinationMediaIdText() As String
            Get
                Return ResourceManager.GetString("UseMediaIdCutIdInformationFromFilesAsDestinationMediaIdText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Use mediaId from source file.
        '''</summary>
        Public Shared ReadOnly Property UseMediaIdFromSourceFileText() As String
            Get
                Return ResourceManager.GetString("UseMediaIdFromSourceFileText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Use Media Range Setting.
        '''</summary>
        Public Shared ReadOnly Property UseMediaRangeSettingText() As String
            Get
                Return ResourceManager.GetString("UseMediaRangeSettingText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to use Myriad settings application or full Myriad Playout application to install valid license ({0})….
        '''</summary>
        Public Shared ReadOnly Property UseMyriadSettingsApplicationOrFullMyriadPlayoutApplicationToInstallValidLicenseText() As String
            Get
                Return ResourceManager.GetString("UseMyriadSettingsApplicationOrFullMyriadPlayoutApplicationToInstallValidLicenseText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Use own dedicated settings.
        '''</summary>
        Public Shared ReadOnly Property UseOwnDedicatedSettingsText() As String
            Get
                Return ResourceManager.GetString("UseOwnDedicatedSettingsText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Use parent station&apos;s settings.
        '''</summary>
        Public Shared ReadOnly Property UseParentStationsSettingsText() As String
            Get
                Return ResourceManager.GetString("UseParentStationsSettingsText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to User account does not have permission to synchronise data. Does not have Read permission  ({0})….
        '''</summary>
        Public Shared ReadOnly Property UserAccountNoPermissionToSynchroniseDataDoesNotHaveReadPermissionText() As String
            Get
                Return ResourceManager.GetString("UserAccountNoPermissionToSynchroniseDataDoesNotHaveReadPermissionText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to User Cancelled when {0}-UTC hour was not found in log….
        '''</summary>
        Public Shared ReadOnly Property UserCancelledWhen0UtcHourWasNotFoundInLogText() As String
            Get
                Return ResourceManager.GetString("UserCancelledWhen0UtcHourWasNotFoundInLogText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to User can create / edit / delete media items in these ranges:.
        '''</summary>
        Public Shared ReadOnly Property UserCanCreateEditDeleteMediaItemsInTheseRangesColonText() As String
            Get
                Return ResourceManager.GetString("UserCanCreateEditDeleteMediaItemsInTheseRangesColonText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to User database:.
        '''</summary>
        Public Shared ReadOnly Property UserDatabaseColonText() As String
            Get
                Return ResourceManager.GetString("UserDatabaseColonText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to User didn&apos;t choose file to import….
        '''</summary>
        Public Shared ReadOnly Property UserDidntChooseFileToImportText() As String
            Get
                Return ResourceManager.GetString("UserDidntChooseFileToImportText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to User does not have permission to access this database.
        '''</summary>
        Public Shared ReadOnly Property UserDoesNotHavePermissionToAccessThisDatabaseErrorText() As String
            Get
                Return ResourceManager.GetString("UserDoesNotHavePermissionToAccessThisDatabaseErrorText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to User does not have permission to edit users, so cannot read security groups….
        '''</summary>
        Public Shared ReadOnly Property UserDoesNotHavePermissionToEditUsersSoCannotReadSecurityGroupsText() As String
            Get
                Return ResourceManager.GetString("UserDoesNotHavePermissionToEditUsersSoCannotReadSecurityGroupsText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to User does not have permission to either change database settings OR application settings so cannot request an application to shutdown.
        '''</summary>
        Public Shared ReadOnly Property UserDoesNotHavePermissionToEitherChangeDatabaseSettingsOrApplicationSettingsSoCannotRequestAnApplicationToShutdownText() As String
            Get
                Return ResourceManager.GetString("UserDoesNotHavePermissionToEitherChangeDatabaseSettingsOrApplicationSettingsSoCannotReque" & _ 
                        "stAnApplicationToShutdownText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to User does not have permission to open the database: {0}.
        '''</summary>
        Public Shared ReadOnly Property UserDoesNotHavePermissionToOpenTheDatabaseValueText() As String
            Get
                Return ResourceManager.GetString("UserDoesNotHavePermissionToOpenTheDatabaseValueText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Userid not set.
        '''</summary>
        Public Shared ReadOnly Property UseridNotSetText() As String
            Get
                Return ResourceManager.GetString("UseridNotSetText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to User Name:.
        '''</summary>
        Public Shared ReadOnly Property UserNameColonText() As String
            Get
                Return ResourceManager.GetString("UserNameColonText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to User not authorised to add new media item to range.
        '''</summary>
        Public Shared ReadOnly Property UserNotAuthorisedToAddNewMediaItemToRangeErrorText() As String
            Get
                Return ResourceManager.GetString("UserNotAuthorisedToAddNewMediaItemToRangeErrorText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to User not authorised to delete credentials.
        '''</summary>
        Public Shared ReadOnly Property UserNotAuthorisedToDeleteCredentialsErrorText() As String
            Get
                Return ResourceManager.GetString("UserNotAuthorisedToDeleteCredentialsErrorText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to User not authorised to read credentials.
        '''</summary>
        Public Shared ReadOnly Property UserNotAuthorisedToReadCredentialsErrorText() As String
            Get
                Return ResourceManager.GetString("UserNotAuthorisedToReadCredentialsErrorText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to User not authorised to write credentials.
        '''</summary>
        Public Shared ReadOnly Property UserNotAuthorisedToWriteCredentialsErrorText() As String
            Get
                Return ResourceManager.GetString("UserNotAuthorisedToWriteCredentialsErrorText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to User query to Dropbox ({0}) did not respond in the expected way.
        '''</summary>
        Public Shared ReadOnly Property UserQueryToDropboxValueDidNotRespondInExpectedWayText() As String
            Get
                Return ResourceManager.GetString("UserQueryToDropboxValueDidNotRespondInExpectedWayText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to User Role:.
        '''</summary>
        Public Shared ReadOnly Property UserRoleColonText() As String
            Get
                Return ResourceManager.GetString("UserRoleColonText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Users, Contacts and Categories - Security Groups.
        '''</summary>
        Public Shared ReadOnly Property UsersContactsAndCategoriesSecurityGroupsText() As String
            Get
                Return ResourceManager.GetString("UsersContactsAndCategoriesSecurityGroupsText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Use specific Burnout.
        '''</summary>
        Public Shared ReadOnly Property UseSpecificBurnoutTooltip() As String
            Get
                Return ResourceManager.GetString("UseSpecificBurnoutTooltip", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Use specific Energy.
        '''</summary>
        Public Shared ReadOnly Property UseSpecificEnergyTooltip() As String
            Get
                Return ResourceManager.GetString("UseSpecificEnergyTooltip", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Use specific Era.
        '''</summary>
        Public Shared ReadOnly Property UseSpecificEraTooltip() As String
            Get
                Return ResourceManager.GetString("UseSpecificEraTooltip", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Use specific Gender.
        '''</summary>
        Public Shared ReadOnly Property UseSpecificGenderTooltip() As String
            Get
                Return ResourceManager.GetString("UseSpecificGenderTooltip", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Use specific Mood.
        '''</summary>
        Public Shared ReadOnly Property UseSpecificMoodTooltip() As String
            Get
                Return ResourceManager.GetString("UseSpecificMoodTooltip", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
