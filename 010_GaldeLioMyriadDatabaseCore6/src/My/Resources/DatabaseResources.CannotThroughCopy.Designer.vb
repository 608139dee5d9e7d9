Namespace My.Resources
    
    Partial Public Class DatabaseResources
        
        Public Shared ReadOnly Property CannotScheduleAdvertsAsNoAdvertsCouldBeFoundThatCanBeScheduledForThisTimeText() As String
            Get
                Return ResourceManager.GetString("CannotScheduleAdvertsAsNoAdvertsCouldBeFoundThatCanBeScheduledForThisTimeText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CannotShutdownAsThereAre0TasksCurrentlyRunningText() As String
            Get
                Return ResourceManager.GetString("CannotShutdownAsThereAre0TasksCurrentlyRunningText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CannotShutdownAsThereTaskRunning0Text() As String
            Get
                Return ResourceManager.GetString("CannotShutdownAsThereTaskRunning0Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CanOpenCloseTheStationThatMyriadIsUsingText() As String
            Get
                Return ResourceManager.GetString("CanOpenCloseTheStationThatMyriadIsUsingText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CanPublishMediaItemsEGToMixcloudWithBracketsText() As String
            Get
                Return ResourceManager.GetString("CanPublishMediaItemsEGToMixcloudWithBracketsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CanRecordNewVoiceLinksIntoTheScheduledLogText() As String
            Get
                Return ResourceManager.GetString("CanRecordNewVoiceLinksIntoTheScheduledLogText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CanRemotelyStartStopConnectedGaldeLioEncodersText() As String
            Get
                Return ResourceManager.GetString("CanRemotelyStartStopConnectedGaldeLioEncodersText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CanRunPlayLogAndCopyrightReportsText() As String
            Get
                Return ResourceManager.GetString("CanRunPlayLogAndCopyrightReportsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CanSetMediaItemSSchedulingOptionsEGCategoriesAttributesRestrictionsEtcText() As String
            Get
                Return ResourceManager.GetString("CanSetMediaItemSSchedulingOptionsEGCategoriesAttributesRestrictionsEtcText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CanSynchroniseDataReadDataFromTheDatabaseText() As String
            Get
                Return ResourceManager.GetString("CanSynchroniseDataReadDataFromTheDatabaseText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CanSynchroniseDataWriteDataToTheDatabaseText() As String
            Get
                Return ResourceManager.GetString("CanSynchroniseDataWriteDataToTheDatabaseText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CanUseMyriadNewsText() As String
            Get
                Return ResourceManager.GetString("CanUseMyriadNewsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CanUseMyriadScheduleText() As String
            Get
                Return ResourceManager.GetString("CanUseMyriadScheduleText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CategoriesAndAttributesMenuText() As String
            Get
                Return ResourceManager.GetString("CategoriesAndAttributesMenuText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CategoriesAndAttributesText() As String
            Get
                Return ResourceManager.GetString("CategoriesAndAttributesText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CategoriesAttributesUpperText() As String
            Get
                Return ResourceManager.GetString("CategoriesAttributesUpperText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CategoriesAttributesWereImportedFromIxdeLinDatabaseText() As String
            Get
                Return ResourceManager.GetString("CategoriesAttributesWereImportedFromIxdeLinDatabaseText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CategoriesColonText() As String
            Get
                Return ResourceManager.GetString("CategoriesColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CategorisationModesNotSetToSameValueNeedToSetToSameModeBeforeYouCanSynchroniseContentText() As String
            Get
                Return ResourceManager.GetString("CategorisationModesNotSetToSameValueNeedToSetToSameModeBeforeYouCanSynchroniseContentText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Category0NotFoundText() As String
            Get
                Return ResourceManager.GetString("Category0NotFoundText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CategoryGoalsText() As String
            Get
                Return ResourceManager.GetString("CategoryGoalsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CategoryNotSetText() As String
            Get
                Return ResourceManager.GetString("CategoryNotSetText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CategoryTypeEtcAlreadyExistsInMyriadPlayoutThenMyriadV4NameWillBeAppendedToItsNameTooltip() As String
            Get
                Return ResourceManager.GetString("CategoryTypeEtcAlreadyExistsInMyriadPlayoutThenMyriadV4NameWillBeAppendedToItsNam" & _
                        "eTooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CategoryWeightingsText() As String
            Get
                Return ResourceManager.GetString("CategoryWeightingsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CentreTimeViewOnCurrentTimeTooltip() As String
            Get
                Return ResourceManager.GetString("CentreTimeViewOnCurrentTimeTooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ChainTypeAbbrText() As String
            Get
                Return ResourceManager.GetString("ChainTypeAbbrText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ChangeArtistCouldNotBeWrittenToText() As String
            Get
                Return ResourceManager.GetString("ChangeArtistCouldNotBeWrittenToText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ChangeAudioFormatTooltip() As String
            Get
                Return ResourceManager.GetString("ChangeAudioFormatTooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ChangeDatesText() As String
            Get
                Return ResourceManager.GetString("ChangeDatesText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ChangeExportLocationTooltip() As String
            Get
                Return ResourceManager.GetString("ChangeExportLocationTooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ChangeItemtitleCouldNotBeWrittenTo0Text() As String
            Get
                Return ResourceManager.GetString("ChangeItemtitleCouldNotBeWrittenTo0Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ChangeLogPlaybackToAutofadeText() As String
            Get
                Return ResourceManager.GetString("ChangeLogPlaybackToAutofadeText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ChangeLogPlaybackToLiveModeText() As String
            Get
                Return ResourceManager.GetString("ChangeLogPlaybackToLiveModeText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ChangeLogPlaybackToStandbyText() As String
            Get
                Return ResourceManager.GetString("ChangeLogPlaybackToStandbyText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ChangeStationLogoText() As String
            Get
                Return ResourceManager.GetString("ChangeStationLogoText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ChangeThisClockItemsChainTypeEndingTooltip() As String
            Get
                Return ResourceManager.GetString("ChangeThisClockItemsChainTypeEndingTooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ChangeToCategorisationRestartPlayoutText() As String
            Get
                Return ResourceManager.GetString("ChangeToCategorisationRestartPlayoutText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ChangingThePasswordForTheAdministratorAccountErrorText() As String
            Get
                Return ResourceManager.GetString("ChangingThePasswordForTheAdministratorAccountErrorText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ChangingTheseAddressesCouldSeriouslyAffectTheStabilityOfYourMyriadSystemText() As String
            Get
                Return ResourceManager.GetString("ChangingTheseAddressesCouldSeriouslyAffectTheStabilityOfYourMyriadSystemText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CharCountText() As String
            Get
                Return ResourceManager.GetString("CharCountText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CheckForDuplicatesText() As String
            Get
                Return ResourceManager.GetString("CheckForDuplicatesText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CheckForNewFilesAtASpecificTimeEveryHourColonText() As String
            Get
                Return ResourceManager.GetString("CheckForNewFilesAtASpecificTimeEveryHourColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CheckForSoftwareUpdatesText() As String
            Get
                Return ResourceManager.GetString("CheckForSoftwareUpdatesText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Checking0DecksText() As String
            Get
                Return ResourceManager.GetString("Checking0DecksText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Checking0Text() As String
            Get
                Return ResourceManager.GetString("Checking0Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CheckingCommandLineDatabaseExistsEllipsisText() As String
            Get
                Return ResourceManager.GetString("CheckingCommandLineDatabaseExistsEllipsisText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CheckingCopyrightReportTemplatesIn0Text() As String
            Get
                Return ResourceManager.GetString("CheckingCopyrightReportTemplatesIn0Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CheckingCreatingArtist0InDatabaseText() As String
            Get
                Return ResourceManager.GetString("CheckingCreatingArtist0InDatabaseText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CheckingCreatingForAlbum0InDatabaseText() As String
            Get
                Return ResourceManager.GetString("CheckingCreatingForAlbum0InDatabaseText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CheckingCreatingTitle0InDatabaseText() As String
            Get
                Return ResourceManager.GetString("CheckingCreatingTitle0InDatabaseText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CheckingDatabase0ExistsText() As String
            Get
                Return ResourceManager.GetString("CheckingDatabase0ExistsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CheckingDatabaseInSettingsExistsEllipsisText() As String
            Get
                Return ResourceManager.GetString("CheckingDatabaseInSettingsExistsEllipsisText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CheckingDatabaseMasterKeyText() As String
            Get
                Return ResourceManager.GetString("CheckingDatabaseMasterKeyText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CheckingDefaultSecurityGroupInformationInDirectoryDatabaseText() As String
            Get
                Return ResourceManager.GetString("CheckingDefaultSecurityGroupInformationInDirectoryDatabaseText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CheckingFolder0ForMediaItemsThatHaveBeenRecycledNeedToBeDeletedText() As String
            Get
                Return ResourceManager.GetString("CheckingFolder0ForMediaItemsThatHaveBeenRecycledNeedToBeDeletedText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CheckingFolder0ForRecycledMediaItemsThatNeedToBeDeletedText() As String
            Get
                Return ResourceManager.GetString("CheckingFolder0ForRecycledMediaItemsThatNeedToBeDeletedText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CheckingForAnyMissingItemsIn0DeckText() As String
            Get
                Return ResourceManager.GetString("CheckingForAnyMissingItemsIn0DeckText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CheckingForDatabaseEllipsisText() As String
            Get
                Return ResourceManager.GetString("CheckingForDatabaseEllipsisText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CheckingForExistingDatabasesEllipsisText() As String
            Get
                Return ResourceManager.GetString("CheckingForExistingDatabasesEllipsisText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CheckingForFilesRelatedToThisMediaFileAlthoughMediaFileImportingCorrectlyApartFromThisText() As String
            Get
                Return ResourceManager.GetString("CheckingForFilesRelatedToThisMediaFileAlthoughMediaFileImportingCorrectlyApartFro" & _
                        "mThisText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CheckingForHardwareConnectionsEllipsisText() As String
            Get
                Return ResourceManager.GetString("CheckingForHardwareConnectionsEllipsisText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CheckingForMyriadDatabaseEllipsisText() As String
            Get
                Return ResourceManager.GetString("CheckingForMyriadDatabaseEllipsisText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CheckingItemValueInPacketsForStationValueText() As String
            Get
                Return ResourceManager.GetString("CheckingItemValueInPacketsForStationValueText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CheckingItemValueInPacketsText() As String
            Get
                Return ResourceManager.GetString("CheckingItemValueInPacketsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CheckingMediaId0EllipsisText() As String
            Get
                Return ResourceManager.GetString("CheckingMediaId0EllipsisText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CheckingScheduledAdvertsFor0EllipsisText() As String
            Get
                Return ResourceManager.GetString("CheckingScheduledAdvertsFor0EllipsisText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CheckingSettingsCustomUserSecurityDatabaseNotSetText() As String
            Get
                Return ResourceManager.GetString("CheckingSettingsCustomUserSecurityDatabaseNotSetText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CheckingSettingsDataFilelocationNotSetText() As String
            Get
                Return ResourceManager.GetString("CheckingSettingsDataFilelocationNotSetText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CheckingSettingsFailedToGetConnectionToSqlServerConnectionText() As String
            Get
                Return ResourceManager.GetString("CheckingSettingsFailedToGetConnectionToSqlServerConnectionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CheckingSettingsSqlServerConnectionNotSetText() As String
            Get
                Return ResourceManager.GetString("CheckingSettingsSqlServerConnectionNotSetText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CheckingSettingsText() As String
            Get
                Return ResourceManager.GetString("CheckingSettingsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CheckingSongsLinksText() As String
            Get
                Return ResourceManager.GetString("CheckingSongsLinksText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CheckingThisDatabaseAlreadyConnectedToMPDServiceText() As String
            Get
                Return ResourceManager.GetString("CheckingThisDatabaseAlreadyConnectedToMPDServiceText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CheckingToSeeDatabaseHasBeenFullyInitialisedText() As String
            Get
                Return ResourceManager.GetString("CheckingToSeeDatabaseHasBeenFullyInitialisedText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CheckingUnpackingTransportFileText() As String
            Get
                Return ResourceManager.GetString("CheckingUnpackingTransportFileText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CheckingVersionEllipsisText() As String
            Get
                Return ResourceManager.GetString("CheckingVersionEllipsisText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CheckThatItemsToImportDoNotAlreadyExistInMyriadPlayoutText() As String
            Get
                Return ResourceManager.GetString("CheckThatItemsToImportDoNotAlreadyExistInMyriadPlayoutText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CheckThatSqlServerHasValidDatabaseMasterKeyText() As String
            Get
                Return ResourceManager.GetString("CheckThatSqlServerHasValidDatabaseMasterKeyText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CheckUnpackMediaPackText() As String
            Get
                Return ResourceManager.GetString("CheckUnpackMediaPackText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ChildText() As String
            Get
                Return ResourceManager.GetString("ChildText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ChooseCustomColoursForThisMediaItemText() As String
            Get
                Return ResourceManager.GetString("ChooseCustomColoursForThisMediaItemText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Choosing0ItemEllipsisText() As String
            Get
                Return ResourceManager.GetString("Choosing0ItemEllipsisText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ChoosingClockForColonText() As String
            Get
                Return ResourceManager.GetString("ChoosingClockForColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ChoosingItemsText() As String
            Get
                Return ResourceManager.GetString("ChoosingItemsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ClearAllAssignmentsTooltip() As String
            Get
                Return ResourceManager.GetString("ClearAllAssignmentsTooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ClearAllText() As String
            Get
                Return ResourceManager.GetString("ClearAllText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ClearedArchiveFlagFromFileValueText() As String
            Get
                Return ResourceManager.GetString("ClearedArchiveFlagFromFileValueText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ClearingArchiveFlagFromSourceFileValueText() As String
            Get
                Return ResourceManager.GetString("ClearingArchiveFlagFromSourceFileValueText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ClearingNumberScheduledPlaysForItemValueInDeckForStationValueCategoryText() As String
            Get
                Return ResourceManager.GetString("ClearingNumberScheduledPlaysForItemValueInDeckForStationValueCategoryText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ClearNumberTimesThisItemScheduledInThisCategoryResetToZeroText() As String
            Get
                Return ResourceManager.GetString("ClearNumberTimesThisItemScheduledInThisCategoryResetToZeroText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ClearsTheSearchSettingsTooltip() As String
            Get
                Return ResourceManager.GetString("ClearsTheSearchSettingsTooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ClickCancelButtonNowToPreventThisStationBeingDeletedText() As String
            Get
                Return ResourceManager.GetString("ClickCancelButtonNowToPreventThisStationBeingDeletedText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ClickHereForMoreInformationAboutMyriadTasksTooltip() As String
            Get
                Return ResourceManager.GetString("ClickHereForMoreInformationAboutMyriadTasksTooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ClickToSeeOptionsToEnableThisItemToBeScheduledText() As String
            Get
                Return ResourceManager.GetString("ClickToSeeOptionsToEnableThisItemToBeScheduledText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Clock0NotFoundInDatabaseText() As String
            Get
                Return ResourceManager.GetString("Clock0NotFoundInDatabaseText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Clock0NotFoundText() As String
            Get
                Return ResourceManager.GetString("Clock0NotFoundText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ClockAssignmentSetCouldNotBeFoundInDatabaseText() As String
            Get
                Return ResourceManager.GetString("ClockAssignmentSetCouldNotBeFoundInDatabaseText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ClockAssignmentSetCouldNotBeFoundSoSchedulingCouldNotContinueText() As String
            Get
                Return ResourceManager.GetString("ClockAssignmentSetCouldNotBeFoundSoSchedulingCouldNotContinueText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ClockAssignmentSetCouldNotBeFoundText() As String
            Get
                Return ResourceManager.GetString("ClockAssignmentSetCouldNotBeFoundText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ClockAssignmentSetReferenceColon0Text() As String
            Get
                Return ResourceManager.GetString("ClockAssignmentSetReferenceColon0Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ClockAssignmentSetsCouldNotBeReadFromDatabaseText() As String
            Get
                Return ResourceManager.GetString("ClockAssignmentSetsCouldNotBeReadFromDatabaseText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ClockAssignmentsForColonValueText() As String
            Get
                Return ResourceManager.GetString("ClockAssignmentsForColonValueText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ClockAssignmentsText() As String
            Get
                Return ResourceManager.GetString("ClockAssignmentsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ClockAssignmentsTooltip() As String
            Get
                Return ResourceManager.GetString("ClockAssignmentsTooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ClockAssignmentsWillOnlyBeImportedIntoHoursThatCurrentlyDontHaveAnAssignmentAreYouSureYouWantToContinueQuestionText() As String
            Get
                Return ResourceManager.GetString("ClockAssignmentsWillOnlyBeImportedIntoHoursThatCurrentlyDontHaveAnAssignmentAreYou" & _
                        "SureYouWantToContinueQuestionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ClockColonText() As String
            Get
                Return ResourceManager.GetString("ClockColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ClockCouldNotBeFoundText() As String
            Get
                Return ResourceManager.GetString("ClockCouldNotBeFoundText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ClockCouldNotBeReadFromDatabaseText() As String
            Get
                Return ResourceManager.GetString("ClockCouldNotBeReadFromDatabaseText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ClockHasNoNameSpecifiedText() As String
            Get
                Return ResourceManager.GetString("ClockHasNoNameSpecifiedText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ClockItemsText() As String
            Get
                Return ResourceManager.GetString("ClockItemsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ClockLineHasOneOrMoreSameItemsSpecifiedForMustHaveAsWellAsMustNotHaveText() As String
            Get
                Return ResourceManager.GetString("ClockLineHasOneOrMoreSameItemsSpecifiedForMustHaveAsWellAsMustNotHaveText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ClockName0Text() As String
            Get
                Return ResourceManager.GetString("ClockName0Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ClockNameColonText() As String
            Get
                Return ResourceManager.GetString("ClockNameColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ClockReferenceColon0Text() As String
            Get
                Return ResourceManager.GetString("ClockReferenceColon0Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ClocksColonText() As String
            Get
                Return ResourceManager.GetString("ClocksColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ClockSelectionColonText() As String
            Get
                Return ResourceManager.GetString("ClockSelectionColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ClocksText() As String
            Get
                Return ResourceManager.GetString("ClocksText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ClockTypeColonText() As String
            Get
                Return ResourceManager.GetString("ClockTypeColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ClockValueWasImportedFromPlayitLiveDatabaseText() As String
            Get
                Return ResourceManager.GetString("ClockValueWasImportedFromPlayitLiveDatabaseText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CloseEjectThisItemTooltip() As String
            Get
                Return ResourceManager.GetString("CloseEjectThisItemTooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CloseStationColonValueText() As String
            Get
                Return ResourceManager.GetString("CloseStationColonValueText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ClosingDatabaseText() As String
            Get
                Return ResourceManager.GetString("ClosingDatabaseText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ClosingDatabaseValueText() As String
            Get
                Return ResourceManager.GetString("ClosingDatabaseValueText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ClosingDirectoryDatabaseText() As String
            Get
                Return ResourceManager.GetString("ClosingDirectoryDatabaseText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ClosingMyriadDatabaseText() As String
            Get
                Return ResourceManager.GetString("ClosingMyriadDatabaseText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ClosingStationText() As String
            Get
                Return ResourceManager.GetString("ClosingStationText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CollisionTagColon0Text() As String
            Get
                Return ResourceManager.GetString("CollisionTagColon0Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CollisionTagsColonText() As String
            Get
                Return ResourceManager.GetString("CollisionTagsColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Column0CouldNotFindFieldname1OnMediaitemCopyrightOrInaccessibleText() As String
            Get
                Return ResourceManager.GetString("Column0CouldNotFindFieldname1OnMediaitemCopyrightOrInaccessibleText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Column0CouldNotFindFieldname1OnMediaitemOrInaccessibleText() As String
            Get
                Return ResourceManager.GetString("Column0CouldNotFindFieldname1OnMediaitemOrInaccessibleText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Column0CouldNotFindFieldname1OnPlaylogOrInaccessibleText() As String
            Get
                Return ResourceManager.GetString("Column0CouldNotFindFieldname1OnPlaylogOrInaccessibleText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ColumnText() As String
            Get
                Return ResourceManager.GetString("ColumnText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ColumnValueText() As String
            Get
                Return ResourceManager.GetString("ColumnValueText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CommaLeavingValueEmptyText() As String
            Get
                Return ResourceManager.GetString("CommaLeavingValueEmptyText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CommandLineColon0Text() As String
            Get
                Return ResourceManager.GetString("CommandLineColon0Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CommandLineOverrideDataLocationValueText() As String
            Get
                Return ResourceManager.GetString("CommandLineOverrideDataLocationValueText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CommandLineOverrideSqlDatabaseValueText() As String
            Get
                Return ResourceManager.GetString("CommandLineOverrideSqlDatabaseValueText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CommandLineOverrideSqlLocationValueText() As String
            Get
                Return ResourceManager.GetString("CommandLineOverrideSqlLocationValueText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CommandLineOverrideUserDatabaseValueText() As String
            Get
                Return ResourceManager.GetString("CommandLineOverrideUserDatabaseValueText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CommaOriginalAudioFormatColonText() As String
            Get
                Return ResourceManager.GetString("CommaOriginalAudioFormatColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CommaOriginalDurationColonText() As String
            Get
                Return ResourceManager.GetString("CommaOriginalDurationColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CommaOriginalLocationColonText() As String
            Get
                Return ResourceManager.GetString("CommaOriginalLocationColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CommittingChangesToStationDatabaseLogText() As String
            Get
                Return ResourceManager.GetString("CommittingChangesToStationDatabaseLogText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CommunicatingWithTheRemoteStationErrorText() As String
            Get
                Return ResourceManager.GetString("CommunicatingWithTheRemoteStationErrorText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CompletingDeletingStationAttribute0Text() As String
            Get
                Return ResourceManager.GetString("CompletingDeletingStationAttribute0Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ConfigureDestinationMediaItemsForImportText() As String
            Get
                Return ResourceManager.GetString("ConfigureDestinationMediaItemsForImportText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ConnectedLocalSplitsColonText() As String
            Get
                Return ResourceManager.GetString("ConnectedLocalSplitsColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ConnectingToAzureVaultAzureRequestFailedText() As String
            Get
                Return ResourceManager.GetString("ConnectingToAzureVaultAzureRequestFailedText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ConnectingToAzureVaultText() As String
            Get
                Return ResourceManager.GetString("ConnectingToAzureVaultText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ConnectingToDatabase0Text() As String
            Get
                Return ResourceManager.GetString("ConnectingToDatabase0Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ConnectingToDatabaseValueEllipsisText() As String
            Get
                Return ResourceManager.GetString("ConnectingToDatabaseValueEllipsisText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ConnectingToHardwareServerToGetDevicesErrorText() As String
            Get
                Return ResourceManager.GetString("ConnectingToHardwareServerToGetDevicesErrorText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ConnectingToMPDServiceText() As String
            Get
                Return ResourceManager.GetString("ConnectingToMPDServiceText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ConnectingToMyriadAnywhereCloudPleaseCheckThatYouHaveEnteredValidMyriadanywhereComUrl0Text() As String
            Get
                Return ResourceManager.GetString("ConnectingToMyriadAnywhereCloudPleaseCheckThatYouHaveEnteredValidMyriadanywhereComU" & _
                        "rl0Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ConnectingToMyriadAnywhereCloudPleaseCheckThatYouHaveEnteredValidMyriadanywhereComUrlText() As String
            Get
                Return ResourceManager.GetString("ConnectingToMyriadAnywhereCloudPleaseCheckThatYouHaveEnteredValidMyriadanywhereComU" & _
                        "rlText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ConnectingToMyriadDatabaseEllipsisText() As String
            Get
                Return ResourceManager.GetString("ConnectingToMyriadDatabaseEllipsisText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ConnectingToRemoteStationEllipsisText() As String
            Get
                Return ResourceManager.GetString("ConnectingToRemoteStationEllipsisText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ConnectingToTheMyriadPlayoutText() As String
            Get
                Return ResourceManager.GetString("ConnectingToTheMyriadPlayoutText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ConnectionEnabledText() As String
            Get
                Return ResourceManager.GetString("ConnectionEnabledText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ConnectionNowPlayingPermissionsColonText() As String
            Get
                Return ResourceManager.GetString("ConnectionNowPlayingPermissionsColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ConnectionOptionsText() As String
            Get
                Return ResourceManager.GetString("ConnectionOptionsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ConnectionSettingsText() As String
            Get
                Return ResourceManager.GetString("ConnectionSettingsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ConnectionToSqlServerWasTestedSuccessfullyText() As String
            Get
                Return ResourceManager.GetString("ConnectionToSqlServerWasTestedSuccessfullyText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ConnectToRemoteDatabaseViaItsRemoteEditServerText() As String
            Get
                Return ResourceManager.GetString("ConnectToRemoteDatabaseViaItsRemoteEditServerText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ConnectToTheMyriadMediaEngineHostApplicationText() As String
            Get
                Return ResourceManager.GetString("ConnectToTheMyriadMediaEngineHostApplicationText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ConnectToThisSoftwareTooltip() As String
            Get
                Return ResourceManager.GetString("ConnectToThisSoftwareTooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CopiedFromParentLogReasonColon0Text() As String
            Get
                Return ResourceManager.GetString("CopiedFromParentLogReasonColon0Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CopiedFromParentLogText() As String
            Get
                Return ResourceManager.GetString("CopiedFromParentLogText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CopyAllCategoriesAndOtherAttributesRestrictionsFromAnotherStationText() As String
            Get
                Return ResourceManager.GetString("CopyAllCategoriesAndOtherAttributesRestrictionsFromAnotherStationText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CopyAllThisAttributeCharacteristicFromAnotherStationIntoThisStationText() As String
            Get
                Return ResourceManager.GetString("CopyAllThisAttributeCharacteristicFromAnotherStationIntoThisStationText", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
